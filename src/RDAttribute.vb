' Holds one report attribute (position, visibility, display text, technical name) and its
' presentations, and reads and writes it as XML. The XML format depends on the global
' RDReportCommon.Version, which must be set before construction or serialization. Below 24,
' presentations are a single byte code that the two private converters map to and from a
' collection of RDPresentation. Versions 24 and 25 store only the active presentations. From 26
' on, a full choice collection is stored and the active set is derived from it. GetSerializedNode
' builds elements on RDReportCommon.SerializeXMLDocument, so that shared document must exist
' before it is read.
#Region "Imports"
Option Explicit On
Option Strict On

Imports System.Xml
Imports com.sap.bi.et.common.appl

#End Region

Public Class RDAttribute

    ''' <summary>
    ''' Active presentations: RDPresentation items in a 1-based VB Collection, in display order.
    ''' Order matters for the byte conversion, where key-then-text gives 0 and text-then-key gives
    ''' 3.
    ''' </summary>
    Private pPresentations As New Collection
    ''' <summary>
    ''' Filled from XML only for version 26 and above, otherwise it stays empty unless set through
    ''' PresentationsChoice. When empty, GetSerializedNode writes no PresentationsChoice element.
    ''' </summary>
    Private pPresentationsChoice As New Collection
    Private pVisible As Boolean
    Private pPosit As Integer
    Private pAttributeName As String
    Private pText As String

    Sub New()
    End Sub

    ''' <summary>
    ''' Requires Position, Visible, Text and TechName child elements, with Position convertible by
    ''' CInt and Visible by CBool. These are the names GetSerializedNode writes, so a node it
    ''' produced can be read back here.
    ''' </summary>
    Sub New(ByVal iSerializedNode As System.Xml.XmlNode)
        pPosit = CInt(iSerializedNode.SelectSingleNode("Position").InnerText)
        pVisible = CBool(iSerializedNode.SelectSingleNode("Visible").InnerText)
        pText = iSerializedNode.SelectSingleNode("Text").InnerText
        pAttributeName = iSerializedNode.SelectSingleNode("TechName").InnerText
        Me.DeserializePresentationsByReportVersion(iSerializedNode)
    End Sub

    ''' <summary>
    ''' Picks one of three layouts by the global version. Version 23 reads a byte, 25 reads the v24
    ''' list, and 26 or above reads choice plus active.
    ''' </summary>
    Private Sub DeserializePresentationsByReportVersion(ByVal iSerializedNode As System.Xml.XmlNode)
        If RDReportCommon.Version < 24 Then
            ' In old files without a Presentation element, pPresentations keeps the empty
            ' collection from its initializer, which serializes back as code 6.
            If iSerializedNode.SelectSingleNode("Presentation") IsNot Nothing Then
                'convert older versions
                Log.Debug.Assert(RDReportCommon.Version < 24, "Version Inconsistency", "unexpected Attribute Presentation")
                ' Example: text "3" becomes a collection of TEXT then DISPLAY_KEY. Text that CByte
                ' cannot convert throws here and aborts the constructor.
                Me.pPresentations = Me.ConvertAttributeToPresentation(CByte(iSerializedNode.SelectSingleNode("Presentation").InnerText))
            End If
        ElseIf RDReportCommon.Version >= 24 And _
                RDReportCommon.Version < 26 Then

            Dim pressNode As System.Xml.XmlNode = iSerializedNode.SelectSingleNode("Presentations")
            ' Versions 24 and 25 carry no choice data, so pPresentationsChoice stays empty.
            Me.pPresentations = RDReportCommon.DeserializePresentations_v24(pressNode)
        Else
            ' The choice must be read first because ExtractActivePresentations takes it as input
            ' to select the active subset.
            Me.pPresentationsChoice = RDReportCommon.DeserializePresentationsChoice(iSerializedNode)
            Me.pPresentations = RDReportCommon.ExtractActivePresentations(iSerializedNode, Me.pPresentationsChoice, False)
        End If
    End Sub

#Region "Properties"
    Public Property Visible() As Boolean
        Get
            Return pVisible
        End Get
        Set(ByVal Value As Boolean)
            pVisible = Value
        End Set
    End Property

    Public Property Presentations() As Collection
        Get
            Return pPresentations
        End Get
        Set(ByVal Value As Collection)
            pPresentations = Value
        End Set
    End Property

    ''' <summary>
    ''' collection of all presentations; presentations in the choice might be disabled. To test if a presentation
    ''' is available, the Presentations must be tested.
    ''' </summary>
    Public Property PresentationsChoice() As Collection
        Get
            Return Me.pPresentationsChoice
        End Get
        Set(ByVal Value As Collection)
            Me.pPresentationsChoice = Value
        End Set
    End Property

    Public Property Position() As Integer
        Get
            Return pPosit
        End Get
        Set(ByVal Value As Integer)
            pPosit = Value
        End Set
    End Property

    Public Property AttributeName() As String
        Get
            Return pAttributeName
        End Get
        Set(ByVal Value As String)
            pAttributeName = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return pText
        End Get
        Set(ByVal Value As String)
            pText = Value
        End Set
    End Property

    '/// <summary>
    '/// Returns serialized node for this Attribute
    '/// </summary>
    Public ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim lEntry, lElement, lElementAttrPres, lElementPresentation As XmlElement
            Dim pres1, pres As RDPresentation

            lEntry = RDReportCommon.SerializeXMLDocument.CreateElement("Attribute")

            ' Uses the same version test as the reader, so output and input layouts agree for a
            ' given version.
            If RDReportCommon.Version < 24 Then
                lElement = RDReportCommon.SerializeXMLDocument.CreateElement("Presentation")
                lEntry.AppendChild(lElement)
                ' Example: DISPLAY_KEY followed by TEXT is written as "0", and an empty collection
                ' as "6".
                lElement.InnerText = CStr(Me.ConvertToAttributeKeyTextPresentation(Me.pPresentations))

            Else
                lElementAttrPres = RDReportCommon.SerializeXMLDocument.CreateElement("Presentations")
                lEntry.AppendChild(lElementAttrPres)

                'Serialization of PresentationsChoice, irrespective whenever it's needed for the reportversion
                If Me.pPresentationsChoice.Count > 0 Then
                    lElement = RDReportCommon.SerializeXMLDocument.CreateElement("PresentationsChoice")
                    lElementAttrPres.AppendChild(lElement)
                    For Each pres1 In Me.pPresentationsChoice
                        lElement.AppendChild(pres1.GetSerializedNode)
                    Next
                End If

                'Serialization for active presentations
                For Each pres In Me.pPresentations
                    lElementPresentation = RDReportCommon.SerializeXMLDocument.CreateElement("Presentation")
                    lElementPresentation.InnerText = pres.Name
                    lElementAttrPres.AppendChild(lElementPresentation)
                Next


            End If

            lElement = RDReportCommon.SerializeXMLDocument.CreateElement("Visible")
            ' Boolean.ToString gives "True" or "False", which CBool accepts when the constructor
            ' reads it back.
            lElement.InnerText = pVisible.ToString
            lEntry.AppendChild(lElement)

            lElement = RDReportCommon.SerializeXMLDocument.CreateElement("Position")
            lElement.InnerText = CStr(pPosit)
            lEntry.AppendChild(lElement)

            lElement = RDReportCommon.SerializeXMLDocument.CreateElement("TechName")
            lElement.InnerText = pAttributeName
            lEntry.AppendChild(lElement)

            ' The reader looks children up by name, so this element order is not needed for
            ' reading.
            lElement = RDReportCommon.SerializeXMLDocument.CreateElement("Text")
            lElement.InnerText = Me.pText
            lEntry.AppendChild(lElement)

            Return lEntry
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Inverse of ConvertAttributeToPresentation. The codes are 0 key+text, 1 text, 2 key, 3
    ''' text+key, 4 long text, 5 middle text, and 6 none. The result starts at 1, which is kept
    ''' whenever a case logs an inconsistency.
    ''' </summary>
    Private Function ConvertToAttributeKeyTextPresentation(ByVal iPres As Collection) As Byte
        ConvertToAttributeKeyTextPresentation = 1
        If iPres.Count = 0 Then
            ConvertToAttributeKeyTextPresentation = 6
        ElseIf iPres.Count = 1 Then
            ' An unrecognised single type logs through StopHere and leaves the result at 1.
            Select Case RDReportCommon.cRDPresentation(iPres.Item(1)).Type
                Case RDPresentation.ePresentation.TEXT
                    ConvertToAttributeKeyTextPresentation = 1
                Case RDPresentation.ePresentation.DISPLAY_KEY
                    ConvertToAttributeKeyTextPresentation = 2
                Case RDPresentation.ePresentation.LONG_TEXT
                    ConvertToAttributeKeyTextPresentation = 4
                Case RDPresentation.ePresentation.MIDDLE_TEXT
                    ConvertToAttributeKeyTextPresentation = 5
                Case Else
                    Log.Debug.StopHere("Inconsistent Value: Attribute Presentation conversion")
            End Select
        ElseIf iPres.Count = 2 Then
            Dim pres1 As RDPresentation = RDReportCommon.cRDPresentation(iPres.Item(1))
            Dim pres2 As RDPresentation = RDReportCommon.cRDPresentation(iPres.Item(2))
            Select Case pres1.Type
                Case RDPresentation.ePresentation.DISPLAY_KEY
                    If pres2.Type <> RDPresentation.ePresentation.TEXT Then Log.Debug.StopHere("Inconsistent Value: Attribute Presentation conversion")
                    ConvertToAttributeKeyTextPresentation = 0
                Case RDPresentation.ePresentation.TEXT
                    If pres2.Type <> RDPresentation.ePresentation.DISPLAY_KEY Then Log.Debug.StopHere("Inconsistent Value: Attribute Presentation conversion")
                    ConvertToAttributeKeyTextPresentation = 3
                Case Else
                    Log.Debug.StopHere("Inconsistent Value: Attribute Presentation conversion")
            End Select
        Else
            Log.Debug.StopHere("Inconsistent Value: Attribute Presentation conversion")
            ConvertToAttributeKeyTextPresentation = 1
        End If
    End Function

    ''' <summary>
    ''' Convert the presentation setting from ABL format to RD (RDPresentation) format.
    ''' </summary>
    Private Function ConvertAttributeToPresentation(ByVal iPres As Byte) As Collection
        ' Builds a new collection on each call, so the caller owns it.
        ConvertAttributeToPresentation = New Collection

        Select Case iPres
            Case 0
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
            Case 1
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
            Case 2
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 3
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 4
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.LONG_TEXT))
            Case 5
                ConvertAttributeToPresentation.Add(New RDPresentation(RDPresentation.ePresentation.MIDDLE_TEXT))
            ' Code 6 deliberately adds nothing, giving the empty collection that the reverse
            ' conversion maps back to 6. Unknown codes also give an empty collection, after
            ' logging.
            Case 6
            Case Else
                Log.Debug.StopHere("Inconsistent Value: Attribute Presentation conversion")
        End Select
    End Function
End Class
