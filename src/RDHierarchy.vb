' Describes a hierarchy on a dimension and loads its nodes from the backend through the RZX0
' rszxHierlevelGet call. LoadHierachyDefinition fetches the top level and hands that list to the
' dimension. Each RDHierNode it creates calls ReadNodes for the next level down, until Startlevel
' is passed. TechName, InfoObjectName and the query's InfoCube must be set before loading, since
' every request is built from them. Name, levels, node types and display options round-trip
' through XML via GetSerializedNode and Deserialize, using the shared document in RDReportCommon.
Imports System.Xml

Public Class RDHierarchy
   Private pName As String
   Private pTechname As String
   Private pIObjName As String
   ''' <summary>
   ''' Node type name to display text. Filled by ReadNodeTypes and written by WriteNodeTypes.
   ''' </summary>
   Private pNodeTypes As New SortedList
   ''' <summary>
   ''' Top-level nodes keyed by node key. LoadHierachyDefinition fills it and shares the same list
   ''' with the dimension.
   ''' </summary>
   Private pNodes As New SortedList
   ''' <summary>
   ''' Level key to text. Keys are strings, so they sort as text: "10" comes before "2".
   ''' </summary>
   Private pLevels As New SortedList
   Private pDimension As RDDimension

   Private pQuery As RDQuery
   ''' <summary>
   ''' Deepest level ReadNodes will fetch. Requests for a higher level return an empty list.
   ''' </summary>
   Private pStartlevel As Integer
   Private pNodeAlignmentTop As Boolean
   Private pUserHierOption As Boolean = False


   ''' <summary>
   ''' get/set if useroption is level1 of #
   ''' </summary>
   Public Property UserOptionIsLevel() As Boolean
      Get
         Return pUserHierOption
      End Get
      Set(ByVal value As Boolean)
         pUserHierOption = value
      End Set
   End Property

   Public Property NodeAlignmentTop() As Boolean
      Get
         Return pNodeAlignmentTop
      End Get
      Set(ByVal value As Boolean)
         pNodeAlignmentTop = value
      End Set
   End Property

   Public Property Startlevel() As Integer
      Get
         Return pStartlevel
      End Get
      Set(ByVal value As Integer)
         pStartlevel = value
      End Set
   End Property
   Public ReadOnly Property NodeTypes() As SortedList
      Get
         Return pNodeTypes
      End Get
   End Property
   Public ReadOnly Property Nodes() As SortedList
      Get
         Return pNodes
      End Get
   End Property
   Public ReadOnly Property Levels() As SortedList
      Get
         Return pLevels
      End Get
   End Property
   Public Property Name() As String
      Get
         Return pName
      End Get
      Set(ByVal value As String)
         pName = value
      End Set
   End Property
   Public Property TechName() As String
      Get
         Return pTechname
      End Get
      Set(ByVal value As String)
         pTechname = value
      End Set
   End Property
   Public Property InfoObjectName() As String
      Get
         Return pIObjName
      End Get
      Set(ByVal value As String)
         pIObjName = value
      End Set
   End Property

   Public Sub New(ByVal iDim As RDDimension, ByVal iQuery As RDQuery)
      pDimension = iDim
      pQuery = iQuery
   End Sub

   ''' <summary>
   ''' Requests the top level of the hierarchy, with no node key set, and builds level-1 nodes from
   ''' the returned rows. Each node loads its own descendants in its constructor, so the whole tree
   ''' down to Startlevel is fetched here. Keys already in pNodes, for example from a repeated call,
   ''' make SortedList.Add throw.
   ''' </summary>
   Public Sub LoadHierachyDefinition()
      Dim iipar_hlvl_getTable As New Communication.RZX0.RSZX_IPAR_HLVL_GETTable
      Dim eiparhlvlget As New Communication.RZX0.RSZX_EPAR_HLVL_GETTable
      Dim ihValueTable As New Communication.RZX0.RSZX_HVALUESTable
      Dim iiparhlvlget As Communication.RZX0.RSZX_IPAR_HLVL_GET
      Dim errhandle As Integer
      Dim lNode As RDHierNode
      Dim hasChildren As Boolean

      iiparhlvlget = New Communication.RZX0.RSZX_IPAR_HLVL_GET()
      iiparhlvlget.HIENM = Me.pTechname
      iiparhlvlget.INFOCUBE = Me.pQuery.InfoCube
      iiparhlvlget.CHANM = Me.pIObjName
      iiparhlvlget.CONTEXT = "00" 'not correct in detail
      iiparhlvlget.HANDLE = "0000" ' X'00' -> NAV_HIER -> NAV_HIER_OBJ (X'0000')

      iipar_hlvl_getTable.Add(iiparhlvlget)

      ' Logs on first when no connection is open, so the backend call below can run.
      If Not Communication.CommunicationFactory.Connected Then
         Communication.CommunicationFactory.LogOn(Nothing, False, CType(-1, Communication.BExSAPConnection.BExDebugLevel))
      End If
      Communication.CommunicationFactory.RZX0.rszxHierlevelGet(iipar_hlvl_getTable, eiparhlvlget, ihValueTable, errhandle)
      For Each lNH As Communication.RZX0.RSZX_HVALUES In ihValueTable
         ' The backend marks folders with "X". Any other value is treated as a leaf.
         If lNH.IS_FOLDER = "X" Then
            hasChildren = True
         Else
            hasChildren = False
         End If
         lNode = New RDHierNode(Me, lNH.NODEKEY, lNH.RELATKEY, lNH.CHAVL, lNH.CHAVL_EXT, lNH.TXTLG, lNH.NIOBJNM, hasChildren, 1)
         Me.pNodes.Add(lNH.NODEKEY, lNode)
         ' The count is checked after adding, so the loop stops once four nodes are stored. Rows
         ' after the fourth are ignored.
         If Me.pNodes.Count > 3 Then Exit For
      Next

      ' Registers the level-1 list under key 1. The dimension holds the same SortedList instance
      ' as pNodes.
      Me.pDimension.HierNodeLevels.Add(1, Me.pNodes) ' only GUI-representation of Level 1 !!
   End Sub
   ''' <summary>
   ''' Fetches the nodes one level below iNodekey and labels them with ilevel. Called from the
   ''' RDHierNode constructor, which makes this function and that constructor mutually recursive.
   ''' </summary>
   Public Function ReadNodes(ByVal iNodekey As String, ByVal ilevel As Integer) As SortedList
      Dim iipar_hlvl_getTable As New Communication.RZX0.RSZX_IPAR_HLVL_GETTable
      Dim eiparhlvlget As New Communication.RZX0.RSZX_EPAR_HLVL_GETTable
      Dim ihValueTable As New Communication.RZX0.RSZX_HVALUESTable
      Dim iiparhlvlget As New Communication.RZX0.RSZX_IPAR_HLVL_GET
      Dim errhandle As Integer
      Dim lNode As RDHierNode
      Dim hasChildren As Boolean
      Dim lnodes As New SortedList

      'make only one Levelstep after the other ...
      'ignore any other level after reaching startlevel
      If ilevel <= Me.pStartlevel Then

         iiparhlvlget.HIENM = Me.pTechname
         iiparhlvlget.INFOCUBE = Me.pQuery.InfoCube
         ' Unlike the request in LoadHierachyDefinition, this one carries the parent's node key.
         iiparhlvlget.NODEKEY = iNodekey
         iiparhlvlget.CHANM = Me.pIObjName
         iiparhlvlget.CONTEXT = "00" 'not correct in detail
         iiparhlvlget.HANDLE = "0000" ' X'00' -> NAV_HIER -> NAV_HIER_OBJ (X'0000')

         iipar_hlvl_getTable.Add(iiparhlvlget)

         ' No connection check here. When reached through LoadHierachyDefinition, the logon step
         ' there has already run.
         Communication.CommunicationFactory.RZX0.rszxHierlevelGet(iipar_hlvl_getTable, eiparhlvlget, ihValueTable, errhandle)
         For Each lNH As Communication.RZX0.RSZX_HVALUES In ihValueTable
            If lNH.IS_FOLDER = "X" Then
               hasChildren = True
            Else
               hasChildren = False
            End If
            lNode = New RDHierNode(Me, lNH.NODEKEY, lNH.RELATKEY, lNH.CHAVL, lNH.CHAVL_EXT, lNH.TXTLG, lNH.NIOBJNM, hasChildren, ilevel)
            lnodes.Add(lNH.NODEKEY, lNode)
            ' Same four-node cut-off as the top level. It applies to each parent separately.
            If lnodes.Count > 3 Then Exit For
         Next

         Return lnodes
      Else
         ' The empty list ends the recursion started in the RDHierNode constructor.
         Return New SortedList
      End If
   End Function
   ''' <summary>
   ''' Reads NODE_TYPE children. A type with empty text is listed under its name, and a repeated
   ''' name makes SortedList.Add throw.
   ''' </summary>
   Public Sub ReadNodeTypes(ByVal iXMLNodeTypes As XmlNode)
      Dim ixn1 As XmlNode
      Dim nodename As String
      Dim nodetext As String
      For Each ixn1 In iXMLNodeTypes.SelectNodes("NODE_TYPE")
         nodename = ixn1.Attributes("name").InnerText
         nodetext = ixn1.Attributes("text").InnerText
         If nodetext = "" Then nodetext = nodename
         Me.pNodeTypes.Add(nodename, nodetext)
      Next
   End Sub
   Public Sub WriteNodeTypes(ByVal iXMLNodeTypes As XmlNode)
      Dim ltype As XmlElement
      For Each ntype As DictionaryEntry In Me.pNodeTypes
         ltype = RDReportCommon.SerializeXMLDocument.CreateElement("NODE_TYPE")
         ltype.SetAttribute("name", ntype.Key)
         ltype.SetAttribute("text", ntype.Value)
         iXMLNodeTypes.AppendChild(ltype)
      Next
   End Sub
   ''' <summary>
   ''' Accepts either an "index" or a "name" attribute as the key, preferring "index". WriteLevels
   ''' always writes "index", so files written here read back through the first branch.
   ''' </summary>
   Public Sub ReadLevels(ByVal iXMLLevels As XmlNode)
      Dim ixn1 As XmlNode
      For Each ixn1 In iXMLLevels.SelectNodes("LEVEL")
         If ixn1.Attributes("index") IsNot Nothing Then
            Me.pLevels.Add(ixn1.Attributes("index").InnerText, ixn1.Attributes("text").InnerText)
         Else
            Me.pLevels.Add(ixn1.Attributes("name").InnerText, ixn1.Attributes("text").InnerText)
         End If
      Next
   End Sub
   ''' <summary>
   ''' Writes levels in sorted key order, which is string order.
   ''' </summary>
   Public Sub WriteLevels(ByVal iXMLLevels As XmlNode)
      Dim llevel As XmlElement
      For Each nlevel As DictionaryEntry In Me.pLevels
         llevel = RDReportCommon.SerializeXMLDocument.CreateElement("LEVEL")
         llevel.SetAttribute("index", nlevel.Key)
         llevel.SetAttribute("text", nlevel.Value)
         iXMLLevels.AppendChild(llevel)
      Next
   End Sub

   ''' <summary>
   ''' Produces a Hierarchy element whose layout Deserialize reads back: name/text attributes plus
   ''' InfoObjectName, StartLevel, NodeAlignmentTop, NODE_TYPES and LEVELS. Loaded nodes are not
   ''' written.
   ''' </summary>
   Public ReadOnly Property GetSerializedNode() As XmlElement
      Get
         Dim lNode As XmlElement
         Dim lSubelement As XmlElement

         lNode = RDReportCommon.SerializeXMLDocument.CreateElement("Hierarchy")
         lNode.SetAttribute("name", pTechname)
         lNode.SetAttribute("text", pName)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("InfoObjectName")
         lSubelement.InnerText = pIObjName
         lNode.AppendChild(lSubelement)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("StartLevel")
         ' The integer is converted to its decimal string implicitly.
         lSubelement.InnerText = pStartlevel
         lNode.AppendChild(lSubelement)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("NodeAlignmentTop")
         lSubelement.InnerText = pNodeAlignmentTop.ToString
         lNode.AppendChild(lSubelement)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("NODE_TYPES")
         lNode.AppendChild(lSubelement)
         Me.WriteNodeTypes(lSubelement)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("LEVELS")
         lNode.AppendChild(lSubelement)
         Me.WriteLevels(lSubelement)


         Return lNode
      End Get
   End Property

   ''' <summary>
   ''' Restores the settings written by GetSerializedNode. Node types and levels are added to the
   ''' existing lists, so a duplicate key makes the read throw.
   ''' </summary>
   Public Sub Deserialize(ByVal iNode As XmlElement)
      Me.pTechname = iNode.GetAttribute("name")
      Me.pName = iNode.GetAttribute("text")

      Me.pIObjName = iNode.SelectSingleNode("InfoObjectName").InnerText
      ' InnerText converts implicitly to Integer and Boolean. Boolean.ToString writes
      ' "True"/"False", which convert back.
      Me.pStartlevel = iNode.SelectSingleNode("StartLevel").InnerText
      Me.pNodeAlignmentTop = iNode.SelectSingleNode("NodeAlignmentTop").InnerText
      Me.ReadNodeTypes(iNode.SelectSingleNode("NODE_TYPES"))
      Me.ReadLevels(iNode.SelectSingleNode("LEVELS"))
   End Sub
End Class
