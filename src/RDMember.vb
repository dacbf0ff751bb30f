' Represents one member of a dimension: its position, display text and technical value. It can be
' built from a BEx API member, an RZX0 RRX_MEM row, plain text plus value, or a serialized XML
' node. GetSerializedNode writes Position, Text and TechName, which the XML constructor reads
' back, so a member round-trips through XML. The dimension is held only as a reference, and the
' XML constructor leaves it Nothing when none is given.
Imports System.Xml

Public Class RDMember
   Private pDimension As RDDimension
   Private pPosit As Integer
   Private pText As String
   Private pChavl As String

   Public Sub New(ByVal iDimension As RDDimension, ByVal iMember As com.sap.bi.et.analyzer.api.BExMember)
      pDimension = iDimension
      pPosit = iMember.Position
      pText = iMember.Text
      pChavl = iMember.Member
   End Sub
   Public Sub New(ByVal iDimension As RDDimension, ByVal iSerializedNode As XmlNode)
      ' With no dimension, pDimension stays Nothing and the Dimension property returns Nothing.
      If iDimension Is Nothing Then
         ' dimension does not exist yet ...
      Else
         pDimension = iDimension
      End If
      ' InnerText converts implicitly to Integer here, so a non-numeric Position makes
      ' construction fail.
      pPosit = iSerializedNode.SelectSingleNode("Position").InnerText
      pText = iSerializedNode.SelectSingleNode("Text").InnerText
      pChavl = iSerializedNode.SelectSingleNode("TechName").InnerText
   End Sub
   Public Sub New(ByVal iDimension As RDDimension, ByVal iText As String, ByVal iChavl As String)
      pDimension = iDimension
      pText = iText
      pChavl = iChavl
      ' The position is the next one-based slot. With 3 members already present it becomes 4. The
      ' constructor does not add itself to Members, so two members created before either is added
      ' get the same position.
      pPosit = pDimension.Members.Count + 1
   End Sub

   ''' <summary>
   ''' create new member of type RRX_MEM
   ''' </summary>
   Public Sub New(ByVal iDimension As RDDimension, ByVal iMem As Communication.RZX0.RRX_MEM)
      pDimension = iDimension
      pPosit = iMem.POSIT
      pText = iMem.CHAVLTXT
      pChavl = iMem.CHAVL
   End Sub

   Public ReadOnly Property Dimension() As RDDimension
      Get
         Return pDimension
      End Get
   End Property

   Public ReadOnly Property Position() As Integer
      Get
         Return pPosit
      End Get
   End Property

   Public ReadOnly Property Text() As String
      Get
         Return pText
      End Get
   End Property

   ''' <summary>
   ''' return the technical name of the member as used in BEx-intercomponent communication
   ''' </summary>
   Public ReadOnly Property Member() As String
      Get
         Return pChavl
      End Get
   End Property

   ''' <summary>
   ''' iContext prefixes the element name, for example "Filter" gives "FilterMember". The child
   ''' names match those the XML constructor reads.
   ''' </summary>
   Public ReadOnly Property GetSerializedNode(Optional ByVal iContext As String = "") As XmlElement
      Get
         Dim lNode As XmlElement
         Dim lSubelement As XmlElement

         lNode = RDReportCommon.SerializeXMLDocument.CreateElement(iContext & "Member")

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("Position")
         lSubelement.InnerText = pPosit.ToString
         lNode.AppendChild(lSubelement)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("Text")
         lSubelement.InnerText = pText
         lNode.AppendChild(lSubelement)

         lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("TechName")
         lSubelement.InnerText = pChavl
         lNode.AppendChild(lSubelement)

         Return lNode
      End Get
   End Property
End Class
