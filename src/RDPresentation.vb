' Describes how a characteristic is presented, such as key, text variants, internal or
' user-defined. It carries a name, a display text and three flags: key, text and display. Standard
' presentations derive all of these from the enum value in CreateStandardPresentation. Custom ones
' take them from the caller. GetSerializedNode and Deserialize round-trip every field through XML,
' and ToString returns the display text for lists and controls.
Imports System.Xml
Imports com.sap.bi.et.common.appl

Public Class RDPresentation
   Enum ePresentation
      DISPLAY_KEY                      ' text = Key (like described above)
      DISPLAY_KEY_MIXED_COMPOUNDMENT   ' text = Key (like described above)
      DISPLAY_KEY_NOT_COMPOUND         ' text = Key (like described above)
      TEXT                             ' text = Standard (like described above)
      SHORT_TEXT                       ' text = short text
      MIDDLE_TEXT                      ' text = middle text / medium text
      LONG_TEXT                        ' text = long text
      CUSTOM                           ' text = user text
      INTERNAL                         ' internal, non-display presentation like KEY
   End Enum

   Private pName As String
   Private pText As String
   ''' <summary>
   ''' Every flag starts False. CreateStandardPresentation only ever sets flags to True, so the
   ''' flags a type does not set stay False.
   ''' </summary>
   Private pType As ePresentation = ePresentation.TEXT
   Private pIsKey As Boolean = False
   Private pIsText As Boolean = False
   Private pIsDisplay As Boolean = False

   Public ReadOnly Property Name() As String
      Get
         Return pName
      End Get
   End Property

   Public ReadOnly Property Text() As String
      Get
         Return pText
      End Get
   End Property

   Public ReadOnly Property Type() As ePresentation
      Get
         Return pType
      End Get

   End Property
   Public ReadOnly Property IsKey() As Boolean
      Get
         Return pIsKey
      End Get
   End Property
   Public ReadOnly Property IsText() As Boolean
      Get
         Return pIsText
      End Get
   End Property
   Public ReadOnly Property IsDisplay() As Boolean
      Get
         Return pIsDisplay
      End Get

   End Property

   ''' <summary>
   ''' create a standard presentation
   ''' </summary>
   ''' <param name="iType">presentation-type, without CUSTOM</param>
   Public Sub New(ByVal iType As ePresentation)

      ' Passing CUSTOM here only reaches the StopHere branch. The name becomes "CUSTOM" and the
      ' text stays unset.
      CreateStandardPresentation(iType)

   End Sub

   ''' <summary>
   ''' create a custom presentation
   ''' </summary>
   ''' <param name="iName">presentation tech name</param>
   ''' <param name="iText">presentation text</param>
   Public Sub New(ByVal iName As String, _
                  ByVal iText As String, _
                  ByVal iType As ePresentation, _
                  Optional ByVal iIsKey As Boolean = False, _
                  Optional ByVal iIsText As Boolean = False, _
                  Optional ByVal iIsDisplay As Boolean = False)


      ' Only CUSTOM uses the given name, text and flags. For any other type they are ignored:
      ' New("X", "Y", TEXT, True) yields Name "TEXT", IsText True and IsKey False.
      Select Case iType
         Case ePresentation.CUSTOM
            pType = ePresentation.CUSTOM
            pName = iName
            pText = iText
            pIsKey = iIsKey
            pIsText = iIsText
            pIsDisplay = iIsDisplay
         Case Else
            CreateStandardPresentation(iType)
      End Select

   End Sub

   Private Sub CreateStandardPresentation(ByVal iType As ePresentation)
      pType = iType
      ' The name is the enum member name, which is also what GetSerializedNode writes for Type.
      pName = iType.ToString

      Select Case pType
         Case ePresentation.DISPLAY_KEY
            pIsDisplay = True
            pIsKey = True
            ' The text comes from RDCommon.GetTextFromBW, given an id and an English string.
            pText = RDCommon.GetTextFromBW("477", "Key", "", "", "", "")
         Case ePresentation.DISPLAY_KEY_MIXED_COMPOUNDMENT
            pIsDisplay = True
            pIsKey = True
            pText = RDCommon.GetTextFromBW("478", "Partially Compounded Key", "", "", "", "")
         Case ePresentation.DISPLAY_KEY_NOT_COMPOUND
            pIsDisplay = True
            pIsKey = True
            pText = RDCommon.GetTextFromBW("479", "Not Compounded Key", "", "", "", "")
         Case ePresentation.TEXT
            pIsDisplay = True
            pIsText = True
            pText = RDCommon.GetTextFromBW("030", "Standard", "", "", "", "")
         Case ePresentation.SHORT_TEXT
            pIsDisplay = True
            pIsText = True
            pText = RDCommon.GetTextFromBW("474", "Short Text", "", "", "", "")
         Case ePresentation.MIDDLE_TEXT
            pIsDisplay = True
            pIsText = True
            pText = RDCommon.GetTextFromBW("475", "Middle Text", "", "", "", "")
         Case ePresentation.LONG_TEXT
            pIsDisplay = True
            pIsText = True
            pText = RDCommon.GetTextFromBW("476", "Long Text", "", "", "", "")
         ' The only standard type that is not displayed. Its text is fixed rather than fetched.
         Case ePresentation.INTERNAL
            pIsDisplay = False
            pIsKey = True
            pText = "internal, non-display presentation like KEY"
         Case ePresentation.CUSTOM
            Log.Debug.StopHere("do not use this constructor for custom presentation")
         ' Reached only for integer values outside the enum, since every defined member has its
         ' own case.
         Case Else
            Log.Debug.StopHere("unhandled presentation")
      End Select

   End Sub
   ''' <summary>
   ''' Writes all six fields as child elements, with the type and flags as their ToString forms.
   ''' This matches what Deserialize parses.
   ''' </summary>
   Public Function GetSerializedNode() As XmlElement
      Dim lNode As XmlElement
      Dim lSubelement As XmlElement

      lNode = RDReportCommon.SerializeXMLDocument.CreateElement("Presentation")

      lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("Name")
      lSubelement.InnerText = pName.ToString
      lNode.AppendChild(lSubelement)

      lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("Text")
      lSubelement.InnerText = pText.ToString
      lNode.AppendChild(lSubelement)

      lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
      lSubelement.InnerText = pType.ToString
      lNode.AppendChild(lSubelement)

      lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("IsDisplay")
      lSubelement.InnerText = pIsDisplay.ToString
      lNode.AppendChild(lSubelement)

      lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("IsKey")
      lSubelement.InnerText = pIsKey.ToString
      lNode.AppendChild(lSubelement)

      lSubelement = RDReportCommon.SerializeXMLDocument.CreateElement("IsText")
      lSubelement.InnerText = pIsText.ToString
      lNode.AppendChild(lSubelement)

      Return lNode
   End Function

   ''' <summary>
   ''' deserialize XML into RDPresentation
   ''' </summary>
   ''' <param name="iNode">xml node conntaining serialized presentation</param>
   Public Sub Deserialize(ByVal iNode As XmlNode)
      ' The type is read first. The stored name, text and flags then overwrite whatever the
      ' constructor derived.
      Dim lValue As String = iNode.SelectSingleNode("Type").InnerText
      ' IsDefined with a string checks for an exact, case-sensitive member name such as
      ' "LONG_TEXT".
      If [Enum].IsDefined(GetType(RDPresentation.ePresentation), lValue) Then
         pType = [Enum].Parse(GetType(RDPresentation.ePresentation), lValue)
      Else
         ' An unknown type only logs. pType keeps the value set by the constructor.
         Log.Debug.Fail("undefined Presentation Type: " & lValue, "")
      End If

      pName = iNode.SelectSingleNode("Name").InnerText
      pText = iNode.SelectSingleNode("Text").InnerText
      ' "True"/"False" convert implicitly to Boolean. Any other text makes the assignment throw.
      pIsDisplay = iNode.SelectSingleNode("IsDisplay").InnerText
      pIsKey = iNode.SelectSingleNode("IsKey").InnerText
      pIsText = iNode.SelectSingleNode("IsText").InnerText
   End Sub

   ''' <summary>
   ''' display presentation text of this presentation
   ''' </summary>
   Public Overrides Function ToString() As String
      ' Returns the localized or custom text, not the technical name.
      Return Me.pText
   End Function
End Class
