' Holds the context of one result set area of a report: its kind, the query it belongs to, the row
' dimension and structure member, the column dimensions with their members, an optional rule, the
' hierarchy position, the attribute and the presentation. GetSerializedNode writes this state into
' an XML element built on the shared RDReportCommon.SerializeXMLDocument. Deserialize reads the
' same element names back and turns names into dimension, member and attribute objects of the
' query given by QueryID. Deserialize must set QueryID before it resolves anything, and must fill
' ColDimensions before Members, because members are found through that collection. Equals compares
' two contexts by the inner XML of their serialized nodes.
Option Strict Off
Option Explicit On 


Imports Microsoft.VisualBasic.CompilerServices
Imports com.sap.bi.et.common.appl
Public Class RDResultSetContext
#Region "Enum ResultSetType"
    ''' <summary>
    ''' The numeric values are what GetSerializedNode writes as the Type text and what Deserialize
    ''' parses back with CInt, so renumbering a member changes how stored XML is read.
    ''' </summary>
    Public Enum ResultSetType
        ColHeadX = 1
        ColHeadY = 2
        DimensionY = 3
        Data = 4
        Sum = 5

    End Enum
#End Region
#Region "Private Members of ResultSetContext"
    Private pType As ResultSetType
    Private pSectionType As String
    Private pRowDimension As RDDimension
    Private pMemberX As RDMember
    ''' <summary>
    ''' Created empty with each instance; Deserialize adds dimensions keyed by their InfoObject, so
    ''' a second dimension with the same InfoObject makes Collection.Add raise an error.
    ''' </summary>
    Private pColDimensions As New Collection
    ''' <summary>
    ''' Deserialize keys members by their Member text; a duplicate raises an error inside its Try
    ''' block, which is logged and skips that member.
    ''' </summary>
    Private pMembers As New Collection
    Private pRule As String
    Private pHierNode As RDHierNode
    Private pHierLevel As Integer
    Private pIsAttribute As Boolean
    Private pAttribute As RDAttribute
    Private pIsDataCell As Boolean
    ''' <summary>
    ''' Only the id is kept; the Query property looks up the query object from it on every read.
    ''' </summary>
    Private pQueryID As Integer
    Private pPresentation As RDPresentation
#End Region

#Region "Properties of ResultSetContext"

    '-- RDResultSetContext - Type
    Public Property Type() As ResultSetType
        Get
            Type = pType
        End Get
        Set(ByVal Value As ResultSetType)
            pType = Value
        End Set
    End Property

    '-- RDResultSetContext - SectionType
    Public Property SectionType() As String
        Get
            SectionType = pSectionType
        End Get
        Set(ByVal Value As String)
            pSectionType = Value
        End Set
    End Property

    '-- RDResultSetContext - RowDimension
    Public Property RowDimension() As RDDimension
        Get
            RowDimension = pRowDimension
        End Get
        Set(ByVal Value As RDDimension)
            pRowDimension = Value
        End Set
    End Property

    '-- RDResultSetContext - MemberX
    Public Property MemberX() As RDMember
        Get
            MemberX = pMemberX
        End Get
        Set(ByVal Value As RDMember)
            pMemberX = Value
        End Set
    End Property

    '-- RDResultSetContext - ColDimensions
    Public Property ColDimensions() As Collection
        Get
            ColDimensions = pColDimensions
        End Get
        Set(ByVal Value As Collection)
            pColDimensions = Value
        End Set
    End Property

    '-- RDResultSetContext - Members
    Public Property Members() As Collection
        Get
            Members = pMembers
        End Get
        Set(ByVal Value As Collection)
            pMembers = Value
        End Set
    End Property

    '-- RDResultSetContext - Rule
    Public Property Rule() As String
        Get
            Rule = pRule
        End Get
        Set(ByVal Value As String)
            pRule = Value
        End Set
    End Property

    '-- RDResultSetContext - HierNode
    Public Property HierNode() As RDHierNode
        Get
            HierNode = pHierNode
        End Get
        Set(ByVal Value As RDHierNode)
            pHierNode = Value
        End Set
    End Property

    '-- RDResultSetContext - HierLevel
    Public Property HierLevel() As Integer
        Get
            HierLevel = pHierLevel
        End Get
        Set(ByVal Value As Integer)
            pHierLevel = Value
        End Set
    End Property

    '-- RDResultSetContext - IsAttribute
    Public Property IsAttribute() As Boolean
        Get
            IsAttribute = pIsAttribute
        End Get
        Set(ByVal Value As Boolean)
            pIsAttribute = Value
        End Set
    End Property

    '-- RDResultSetContext - Attribute
    Public Property Attribute() As RDAttribute
        Get
            Attribute = pAttribute
        End Get
        Set(ByVal Value As RDAttribute)
            pAttribute = Value
        End Set
    End Property

    '-- RDResultSetContext - IsDataCell
    Public Property IsDataCell() As Boolean
        Get
            IsDataCell = pIsDataCell
        End Get
        Set(ByVal Value As Boolean)
            pIsDataCell = Value
        End Set
    End Property

    '-- RDResultSetContext - QueryID
    Public Property QueryID() As Integer
        Get
            QueryID = pQueryID
        End Get
        Set(ByVal Value As Integer)
            pQueryID = Value
        End Set
    End Property

    '-- RDResultSetContext - Query
    Public ReadOnly Property Query() As RDQuery
        Get
            ' No caching: each access asks RDReportCommon for the query with the current pQueryID,
            ' so changing QueryID changes what this returns.
            Query = RDReportCommon.getFromQueryCollection(pQueryID)
        End Get
    End Property

    '-- RDResultSetContext - Presentation
    Public Property Presentation() As RDPresentation
        Get
            Presentation = pPresentation
        End Get
        Set(ByVal Value As RDPresentation)
            pPresentation = Value
        End Set
    End Property
#End Region

#Region "Methods of RDResultSetContext"

    'Nested function : returns result set content in an XML format.
    Public ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim aNode As System.Xml.XmlElement
            Dim aColCollection As System.Xml.XmlElement
            Dim aColNode As System.Xml.XmlElement

            Dim aMemberCollection As System.Xml.XmlElement
            Dim aMemberNode As System.Xml.XmlElement

            Dim aResultSetNode As System.Xml.XmlElement

            ' Every element comes from the shared RDReportCommon.SerializeXMLDocument, so the
            ' returned element belongs to that document and is meant to be appended within it.
            aResultSetNode = RDReportCommon.SerializeXMLDocument.CreateElement("ResultSetContext")

            aNode = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
            ' Type is stored twice: the number as text for Deserialize to parse, and the enum name
            ' as an attribute, e.g. Data gives text "4" and Name "Data".
            aNode.InnerText = CStr(Type)
            aNode.SetAttribute("Name", CType(Type, RDResultSetContext.ResultSetType).ToString)
            aResultSetNode.AppendChild(aNode)

            aNode = RDReportCommon.SerializeXMLDocument.CreateElement("SectionType")
            aNode.InnerText = SectionType
            aResultSetNode.AppendChild(aNode)

            aNode = RDReportCommon.SerializeXMLDocument.CreateElement("QueryID")
            aNode.InnerText = CStr(QueryID)
            aResultSetNode.AppendChild(aNode)

            ' MemberX is written only when a row dimension exists; Deserialize mirrors this by
            ' reading MemberX only inside its RowDimension branch.
            If Not RowDimension Is Nothing Then
                aNode = RDReportCommon.SerializeXMLDocument.CreateElement("RowDimension")
                aNode.InnerText = RowDimension.InfoObject
                aResultSetNode.AppendChild(aNode)

                If Not MemberX Is Nothing Then
                    ' Holds the InfoObject of MemberX's dimension; Deserialize does not read this
                    ' element and instead finds MemberX in the query's rows structure dimension.
                    aNode = RDReportCommon.SerializeXMLDocument.CreateElement("MemberY.Dimension")
                    aNode.InnerText = MemberX.Dimension.InfoObject
                    aResultSetNode.AppendChild(aNode)

                    aNode = RDReportCommon.SerializeXMLDocument.CreateElement("MemberX")
                    aNode.InnerText = MemberX.Member
                    aResultSetNode.AppendChild(aNode)
                End If
            End If

            'ColDimensions
            aColCollection = RDReportCommon.SerializeXMLDocument.CreateElement("ColDimensions")
            Dim d As RDDimension
            ' A Nothing entry still produces an empty Dimension element, so the number of
            ' Dimension elements matches the number of entries.
            For Each d In ColDimensions
                aColNode = RDReportCommon.SerializeXMLDocument.CreateElement("Dimension")
                If Not d Is Nothing Then
                    aColNode.InnerText = d.InfoObject
                End If
                aColCollection.AppendChild(aColNode)
            Next
            aResultSetNode.AppendChild(aColCollection)

            'Members
            aMemberCollection = RDReportCommon.SerializeXMLDocument.CreateElement("Members")
            Dim m As RDMember
            For Each m In Members
                aMemberNode = RDReportCommon.SerializeXMLDocument.CreateElement("Member")
                ' The Dimension attribute carries the same InfoObject that Deserialize uses as the
                ' key into ColDimensions to find the member again.
                aMemberNode.SetAttribute("Dimension", m.Dimension.InfoObject)
                aMemberNode.InnerText = m.Member

                aMemberCollection.AppendChild(aMemberNode)
            Next
            aResultSetNode.AppendChild(aMemberCollection)


            ' In Visual Basic, Nothing compares equal to "", so both an unset and an empty rule
            ' leave out the Rule element.
            If Rule <> "" Then
                aNode = RDReportCommon.SerializeXMLDocument.CreateElement("Rule")
                aNode.InnerText = Rule
                aResultSetNode.AppendChild(aNode)
            End If

            ' HierLevel is written only together with HierNode, and Deserialize reads it only when
            ' a HierNode element is present.
            If Not HierNode Is Nothing Then
                aNode = RDReportCommon.SerializeXMLDocument.CreateElement("HierNode")
                aNode.InnerText = RowDimension.InfoObject
                aResultSetNode.AppendChild(aNode)

                aNode = RDReportCommon.SerializeXMLDocument.CreateElement("HierLevel")
                aNode.InnerText = HierLevel.ToString
                aResultSetNode.AppendChild(aNode)
            End If

            ' IsAttribute and IsDataCell are always written, as "True" or "False", because
            ' Deserialize reads both without a presence check and parses them with CBool.
            aNode = RDReportCommon.SerializeXMLDocument.CreateElement("IsAttribute")
            aNode.InnerText = IsAttribute.ToString
            aResultSetNode.AppendChild(aNode)

            If Not Attribute Is Nothing Then
                aNode = RDReportCommon.SerializeXMLDocument.CreateElement("Attribute")
                aNode.InnerText = Attribute.AttributeName
                aResultSetNode.AppendChild(aNode)
            End If

            aNode = RDReportCommon.SerializeXMLDocument.CreateElement("IsDataCell")
            aNode.InnerText = IsDataCell.ToString
            aResultSetNode.AppendChild(aNode)

            'While document version < 26 the presentation was serialized in a different 
            'way. From now on, all properties of a presentation are serialized inside of
            'the presentation node
            If RDReportCommon.Version < 26 Then
                ' For documents older than version 26 the presentation is reduced to a single
                ' IsKey flag; when no presentation is set, "True" is written.
                aNode = RDReportCommon.SerializeXMLDocument.CreateElement("IsKey")
                If Not Presentation Is Nothing Then
                    aNode.InnerText = pPresentation.IsKey.ToString
                Else
                    aNode.InnerText = "True"
                End If
                aResultSetNode.AppendChild(aNode)
            Else
                ' From version 26 on, the presentation adds its own nested node, and nothing is
                ' written when Presentation is Nothing.
                If (RDReportCommon.Version >= 26) Then
                    If (Not Presentation Is Nothing) Then
                        aResultSetNode.AppendChild(Presentation.GetSerializedNode)
                    End If
                End If
            End If
            GetSerializedNode = aResultSetNode
        End Get
    End Property

    'Sub used to update the Obj var: tResult with the Collections.
    Public Sub Deserialize(ByVal iNode As Xml.XmlElement)

        Dim iHideKey As Boolean
        Dim l_QFilterAttribute As RDAttribute = Nothing
        Dim l_Dimension As RDDimension

        Dim l_Member As RDMember
        Dim l_DimName As String = Nothing

        Dim l_QFilterAttributeNode As Xml.XmlElement
        Dim l_attrValid As Boolean
        Dim l_ResultSetContextDimensions As Xml.XmlNodeList
        Dim l_refStructureDim As RDDimension

        ' Type, SectionType, QueryID, ColDimensions, Members, IsAttribute and IsDataCell are read
        ' without checking that the element exists, so these elements must be present in the
        ' input.
        Type = CType(CInt(iNode.SelectSingleNode("Type").InnerText), RDResultSetContext.ResultSetType)
        SectionType = iNode.SelectSingleNode("SectionType").InnerText

        ' Set before every lookup below, since each dimension, member and attribute is resolved
        ' against the query with this id.
        pQueryID = CInt(iNode.SelectSingleNode("QueryID").InnerText)
        Log.Trace.Assert(Not RDReportCommon.getFromQueryCollection(QueryID) Is Nothing, "ResultSetContext Deserialization: Query not found. Query ID: " + QueryID.ToString)

        If Not iNode.SelectSingleNode("RowDimension") Is Nothing Then

            RowDimension = RDReportCommon.GetDimensionByName(iNode.SelectSingleNode("RowDimension").InnerText, QueryID)

            If Not iNode.SelectSingleNode("MemberX") Is Nothing Then
                ' MemberX comes from the query's rows structure dimension, not from RowDimension;
                ' if either the structure or the member is missing, the failure is logged and
                ' MemberX stays unset.
                l_refStructureDim = RDReportCommon.getFromQueryCollection(QueryID).RowsStructureDimension
                If l_refStructureDim Is Nothing Then
                    Log.Debug.Fail("Structure on Rows is Nothing", "")
                Else
                    MemberX = l_refStructureDim.GetMemberByName(iNode.SelectSingleNode("MemberX").InnerText)
                    If MemberX Is Nothing Then
                        Log.Push(Log.Level.ERROR, "Deserialize: Struct Member not found: " + iNode.SelectSingleNode("MemberX").InnerText, Nothing)
                    End If
                End If
            End If
        End If


        'Getting the Dimension for ColDimensions.
        l_ResultSetContextDimensions = iNode.SelectSingleNode("ColDimensions").SelectNodes("Dimension")
        ' Both the column dimension loop and the member loop run inside this check, so members are
        ' only read when the dimension list exists.
        If Not l_ResultSetContextDimensions Is Nothing Then
            Dim node As Xml.XmlNode
            For Each node In l_ResultSetContextDimensions
                l_Dimension = RDReportCommon.GetDimensionByName(node.InnerText, QueryID)
                If Not l_Dimension Is Nothing Then
                    ' The InfoObject key lets the member loop below fetch the dimension by the
                    ' Dimension attribute that GetSerializedNode wrote.
                    ColDimensions.Add(l_Dimension, l_Dimension.InfoObject)
                Else
                    Log.Debug.Fail("ResultSetContext Deserialization: Dimension not found: " + node.InnerText, "")
                    ' An unknown dimension is skipped. Members keyed to it are logged and skipped
                    ' below.
                    Continue For
                End If 'Not l_Dimension Is Nothing
            Next 'node

            '-- ResultSetContext - Members
            l_ResultSetContextDimensions = iNode.SelectSingleNode("Members").SelectNodes("Member")
            For Each node In l_ResultSetContextDimensions

                Try
                    l_DimName = CStr(node.Attributes("Dimension").InnerText)
                    ' Collection.Item with an unknown key raises an error that lands in the Catch,
                    ' so a member whose dimension was not resolved is logged and skipped instead
                    ' of stopping the load.
                    l_Dimension = CType(ColDimensions.Item(l_DimName), RDDimension)
                    l_Member = l_Dimension.GetMemberByName(node.InnerText)
                    ' A member name the dimension does not know is skipped without a log entry.
                    If Not l_Member Is Nothing Then
                        Members.Add(l_Member, l_Member.Member)
                    End If
                Catch ex As Exception
                    Log.Trace.Exception(ex, "Dimension: " + l_DimName + " not found for Member: " + node.InnerText)
                End Try


            Next 'node
        End If
     
        

        '-- ResultSetContext - Rule
        If Not iNode.SelectSingleNode("Rule") Is Nothing Then
            ' When no Rule element is present, Rule keeps whatever value it had before Deserialize
            ' was called.
            Rule = iNode.SelectSingleNode("Rule").InnerText
        End If

        '-- ResultSetContext - HierNode
        If Not iNode.SelectSingleNode("HierNode") Is Nothing Then
            ' Only the key text is restored, into a new RDHierNode, and HierLevel is read without
            ' a check, so a HierNode element must come with a HierLevel element.
            HierNode = New RDHierNode
            HierNode.NodeKey = iNode.SelectSingleNode("HierNode").InnerText
            HierLevel = CInt(iNode.SelectSingleNode("HierLevel").InnerText)
        End If

        '-- ResultSetContext - IsAttribute
        IsAttribute = CBool(iNode.SelectSingleNode("IsAttribute").InnerText)

        '-- ResultSetContext - Attribute
        If IsAttribute = True Then
            l_QFilterAttributeNode = (iNode.SelectSingleNode("Attribute"))

            If Not l_QFilterAttributeNode Is Nothing Then
                If Not RowDimension Is Nothing Then
                    l_attrValid = False
                    ' Searches the row dimension's attributes by name. l_attrValid records a match
                    ' because the loop variable still holds the last item visited even when
                    ' nothing matches.
                    For Each l_QFilterAttribute In RowDimension.Attributes.Values
                        If l_QFilterAttribute.AttributeName = l_QFilterAttributeNode.InnerText Then
                            l_attrValid = True
                            Exit For
                        End If
                    Next
                    If l_attrValid = False Then
                        ' An unknown attribute name shows an error and leaves Attribute unset.
                        Message.Error("Attribute is missing", "Attribute '" + l_QFilterAttributeNode.InnerText + "' is not in Attribute List of the RowDimension")
                    Else
                        Attribute = l_QFilterAttribute
                    End If
                Else
                    ' With no row dimension, the attribute cannot be resolved and only a warning
                    ' is shown.
                    Message.Warning("Attribute in column dimension not supported", "Use a query structure on column axis")
                End If
            Else
                If Not Me.RowDimension Is Nothing Then
                    Message.Error("Attribute is missing", "Attribute Name is missing in Report XML for Dimension: " + Me.RowDimension.InfoObject)
                Else
                    ' Collection is one-based, so index 1 is the first column dimension; this
                    ' branch expects at least one column dimension to exist.
                    Message.Error("Attribute is missing", "Attribute Name is missing in Report XML for Dimension: " + CType(ColDimensions.Item(1), RDDimension).InfoObject)
                End If
            End If 'Not l_QFilterAttributeNode Is Nothing
        End If

        '-- ResultSetContext - IsDataCell
        IsDataCell = CBool(iNode.SelectSingleNode("IsDataCell").InnerText)

        ' Before version 24 the presentation is rebuilt from the IsKey flag, "True" giving
        ' DISPLAY_KEY and "False" giving TEXT. Versions 24 and 25 leave the presentation
        ' unchanged.
        If RDReportCommon.Version < 24 Then
            '-- ResultSetContext - IsKey
            iHideKey = CBool(iNode.SelectSingleNode("IsKey").InnerText)
            If iHideKey = True Then
                pPresentation = New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY)
            Else
                pPresentation = New RDPresentation(RDPresentation.ePresentation.TEXT)
            End If
        Else
            If (RDReportCommon.Version >= 26) Then
                If (Not iNode.SelectSingleNode("Presentation") Is Nothing) Then
                    ' Starts from a TEXT presentation and lets the node's own Deserialize fill it
                    ' in; without a Presentation element, pPresentation keeps its prior value.
                    Dim l_Presentation As New RDPresentation(RDPresentation.ePresentation.TEXT)
                    l_Presentation.Deserialize(iNode.SelectSingleNode("Presentation"))
                    pPresentation = l_Presentation
                End If
            End If
        End If

    End Sub

    ' Compares the Serialized Nodes of this with the given object
    Function Equals(ByVal iObject As Object) As Boolean
        ' Returns False for Nothing and for any object that is not an RDResultSetContext.
        If iObject Is Nothing Then Return False

        If TypeOf iObject Is RDResultSetContext Then
            Dim iObj As RDResultSetContext
            iObj = CType(iObject, RDResultSetContext)

            ' Both nodes are built on a fresh document, and that document replaces
            ' RDReportCommon.SerializeXMLDocument for every later caller as well.
            RDReportCommon.SerializeXMLDocument = New Xml.XmlDocument
            ' Only what GetSerializedNode writes takes part, in the same order; for example, two
            ' contexts whose Rule is Nothing in one and "" in the other compare equal, because
            ' neither writes a Rule element.
            If iObj.GetSerializedNode.InnerXml = GetSerializedNode.InnerXml Then
                Return True
            Else : Return False
            End If 'iObj.GetSerializedNode.InnerXml = GetSerializedNode.InnerXml
        Else : Return False
        End If 'TypeOf iObject Is RDResultSetContext

    End Function

#End Region

End Class
