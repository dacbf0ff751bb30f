' Models one piece of content placed inside a report cell: a bound query field, a custom or
' language-dependent text, an image, a chart, a text, filter or variable element, or a page-number
' field. A Create* method fixes the kind in pComponentType, sets the display text and Name, and
' registers the component in the shared RDReportCommon collections. The RDResultSetContext held in
' pCellContext supplies the query, axis and member data that data bindings need. Append_XML turns
' the component into elements of the shared RIXMLDocument and leaves the bindings to
' GenerateFieldXML, GenerateBindXML and GenerateKeyFigureXML. GetSerializedNode and Deserialize
' round-trip the component through SerializeXMLDocument, which Clone and Copy also rely on, while
' the context-menu handlers and image methods edit it in place and can enlarge the parent cell's
' column or row.
Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.Communication

''' <summary>
''' A leaf element whose parent is normally an RDCell: several members cast Parent to RDCell or call
''' through it, so those members need a parent before they are used.
''' </summary>
Public Class RDCellComponent
    Inherits RDbElement '  Implements IRD_Element


#Region "declarations"
    ''' <summary>
    ''' Saved reports store these names as text, and Deserialize accepts only names that
    ''' Enum.IsDefined finds, so renaming a member makes older files load with an undefined type.
    ''' Numbering starts at 1, so a fresh component, whose pComponentType is 0 until a Create*
    ''' method or Deserialize runs, matches none of the type branches.
    ''' </summary>
    Public Enum eComponentType
        BWField = 1
        CustomText = 2
        Image = 3
        ExpanderImage = 4
        BWChart = 5
        TextElement = 6
        FilterElement = 7
        VariableElement = 8
        ReportField = 9
    End Enum

    ''' <summary>
    ''' Decides how GenerateFieldXML emits a custom text and which language-text structure holds its
    ''' key: ReportText uses pLangTextLocal, BExText uses pLangTextCentral and ProgramText uses
    ''' pLangTextABAPReport, while CustomText emits the literal display text. The value is saved by
    ''' name in the CustomTextType node.
    ''' </summary>
    Public Enum eCustomTextType
        CustomText = 0
        ProgramText = 1
        BExText = 2
        ReportText = 3
    End Enum

    ''' <summary>
    ''' GenerateFieldXML writes ToString of this value as the name attribute of the textelement
    ''' output, so the lower-case member spellings are part of the output format as well as of the
    ''' saved TextElementType node.
    ''' </summary>
    Public Enum eTextElementType
        author = 0
        lastchangesby = 1
        infocube = 2
        querytechnicalname = 3
        queryname = 4
        duedatetime = 5
        lastchangesdatetime = 6
        rollupdatetime = 7
        requestby = 8
        requestdatetime = 9
    End Enum

    ''' <summary>
    ''' OBJECT and DOUBLE are bracketed because they are Visual Basic keywords; the value travels
    ''' inside ComponentVariable.Type.
    ''' </summary>
    Public Enum eVariableElementType
        INFO_OBJECT_MEMBER
        TEXT
        [OBJECT]
        [DOUBLE]
    End Enum

    ''' <summary>
    ''' undefined is the starting value and the only value for which ExtractImageTypeFromExtension
    ''' looks at the link's file ending; a type that is already gif or jpg is kept unchanged.
    ''' </summary>
    Public Enum eImageType
        jpg = 0
        gif = 1
        undefined = 2
    End Enum

    ''' <summary>
    ''' CreateReportField uses the member name as the component's Name, and GenerateFieldXML maps
    ''' PageNumber to a pagenumber element and TotalPageCount to a totalpagecount element.
    ''' </summary>
    Public Enum eReportFieldType
        PageNumber
        TotalPageCount
    End Enum

    ''' <summary>
    ''' Key and text of a ReportText custom text; only Key is saved, as the LocalKey attribute, and
    ''' Text is rebuilt from the display text when loading.
    ''' </summary>
    Structure TextLocal
        Dim Key As String
        Dim Text As String
    End Structure

    ''' <summary>
    ''' Program name and key of a ProgramText custom text; GenerateFieldXML inserts both as
    ''' attributes of a text element, so this structure, not the CustomText_Program* strings,
    ''' decides the output.
    ''' </summary>
    Structure TextABAPReport
        Dim ReportName As String
        Dim Key As String
        Dim Text As String
    End Structure

    ''' <summary>
    ''' Key of a BExText custom text, written as the bextextkey attribute of the output and saved as
    ''' BExKey.
    ''' </summary>
    Structure TextCentral
        Dim Key As String
        Dim Text As String
    End Structure

    ''' <summary>
    ''' Input to CreateVariableElement: TechName becomes the component Name and therefore the name
    ''' attribute of the variabletextelement output, and Text is shown between angle brackets. Being
    ''' a structure, it is stored and returned by value.
    ''' </summary>
    Structure ComponentVariable
        Dim Text As String
        Dim TechName As String
        Dim Type As eVariableElementType
        Dim isStateVariable As Boolean
    End Structure

    ''' <summary>
    ''' Query, axis, dimension and member data behind every data binding. Report fields and plain
    ''' images run without it, but the BWField, TextElement, FilterElement and VariableElement
    ''' output reads it directly in GenerateFieldXML and GenerateBindXML, so it must be set before
    ''' Append_XML for those types.
    ''' </summary>
    Private pCellContext As RDResultSetContext
    Private pTextElementType As eTextElementType
    Private pReportFieldType As eReportFieldType
    ''' <summary>
    ''' Selects the branch taken in Append_XML, GetSerializedNode, Deserialize, setCoordinates and
    ''' the context menu.
    ''' </summary>
    Private pComponentType As eComponentType
    'image
    Private pLink As String 'depending on protocol e.g. bwmimerep:////mime/....
    Private pImage As System.Drawing.Image  ' the actual image
    ''' <summary>
    ''' Defaults until a Create* method copies the placeholder icon size or sets the 300 by 300
    ''' chart box, or until Deserialize or an image selection supplies real values; for charts these
    ''' two fields hold the chart size.
    ''' </summary>
    Private pImageWidth As Integer = 200
    Private pImageHeight As Integer = 100
    Private pImageType As eImageType = eImageType.undefined
    ''' <summary>
    ''' Round-tripped through the KeepRatio node for images and charts.
    ''' </summary>
    Private pKeepRatio As Boolean = True

    ' text
    Private pIsCatalogField As Boolean = False
    Private pComponentVariable As ComponentVariable
    Private pCustomTextType As eCustomTextType = eCustomTextType.CustomText
    Private pLangTextLocal As TextLocal
    Private pLangTextCentral As TextCentral
    Private pLangTextABAPReport As TextABAPReport
    ''' <summary>
    ''' These three strings mirror keys held in the language-text structures; Deserialize fills
    ''' both, but GenerateFieldXML and GetSerializedNode read only the structures.
    ''' </summary>
    Private pCustomText_BExKey As String = ""
    Private pCustomText_ProgramName As String = ""
    Private pCustomText_ProgramKey As String = ""

    'Chart
    Private pChartXML As String
    ''' <summary>
    ''' The chart flags below are saved by GetSerializedNode only when its backend check passes, and
    ''' ChartWrapperXml writes four of them into the chart parameter list as "X" for True and an
    ''' empty string for False.
    ''' </summary>
    Private pGrpLvlChart As Boolean = False
    Private pSwapAxes As Boolean = False
    Private pResultVisible As Boolean = False
    Private pShowExceptions As Boolean = True
    Private pShowExpHierNodes As Boolean = True

    ' control variable (because mime repository can't be accessed!)
    Private pValid As Boolean = True

    ''' <summary>
    ''' Shared initializer, evaluated once when the class is first initialized, so every Name built
    ''' by GenerateName uses the text fetched at that moment for the rest of the session.
    ''' </summary>
    Private Shared mNamePrefix As String = RDCommon.GetTextFromBW("918", "Field", "", "", "", "")

#End Region

#Region "construcotors, factories"
    ''' <summary>
    ''' Leaves the parent unset; GetRowPattern, getDetailType, SectionType, the context menu and the
    ''' image resize check all reach the parent and need one assigned before use.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The component takes its cell's Level; a Level above 0 later makes GenerateBindXML bind to
    ''' members of the current row instead of headers or totals. Without a parent, Level is 0.
    ''' </summary>
    Public Sub New(ByVal iParent As RDCell)

        pParent = iParent
        If pParent Is Nothing = False Then
            Me.Level = pParent.Level
        Else
            Me.Level = 0
        End If
    End Sub

    ''' <summary>
    ''' Uses the shared expander icon and its size and is not added to CommonComponents. Append_XML
    ''' only logs a debug failure for this type, and GetSerializedNode saves it under the Image
    ''' name, which Deserialize turns back into ExpanderImage when a ResultSetContext node is
    ''' present.
    ''' </summary>
    Public Sub CreateExpanderImageField(ByVal iCellcontext As RDResultSetContext)

        Me.DisplayString = "Expander"
        Me.pCellContext = iCellcontext
        Me.pComponentType = eComponentType.ExpanderImage
        Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.expander)
        Me.ImageHeight = Me.Image.Height
        Me.ImageWidth = Me.Image.Width
        GenerateName()
    End Sub

    ''' <summary>
    ''' Starts as a placeholder image that the user later replaces through ContextMenuSelectImage
    ''' and SelectImageFromMime; the component is registered in CommonComponents under its Guid.
    ''' </summary>
    Public Sub CreateImageField()

        Me.DisplayString = RDCommon.GetTextFromBW("251", "Image", "", "", "", "")
        Me.pComponentType = eComponentType.Image
        Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.image)
        Me.ImageHeight = Me.Image.Height
        Me.ImageWidth = Me.Image.Width
        ' Assigning Link reruns the display logic and overwrites the display text set above.
        ' Traced: the text after the last slash is "...", it contains a dot so the short name
        ' becomes empty, ImageType is still undefined and "..." has no gif or jpg ending, so the
        ' display becomes the looked-up Image text followed by the looked-up undefined text in
        ' parentheses.
        Me.Link = "bwmimerep:///sap/bw/mime/Customer/Images/..."
        Me.Level = 0
        Me.GenerateName()
        RDReportCommon.CommonComponents_Add(Me.Guid, Me)
    End Sub

    ''' <summary>
    ''' A chart starts with a fixed 300 by 300 box rather than its icon size, and with no cell
    ''' context; until InsertDataProviderForChart or the CellContext property supplies one,
    ''' Append_XML writes an empty dataprovider attribute for it.
    ''' </summary>
    Public Sub CreateChartField()
        Me.pComponentType = eComponentType.BWChart
        Me.DisplayString = "Chart"
        Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.chart)
        Me.ImageHeight = 300
        Me.ImageWidth = 300
        Me.Level = 0
        GenerateName()
        RDReportCommon.CommonComponents_Add(Me.Guid, Me)
    End Sub

    ''' <summary>
    ''' The Name set here is replaced by GenerateName a few steps later; if both lookups return the
    ''' default texts shown, Name ends as "Field: [Custom Text]" and the display text as "[Custom
    ''' Text]".
    ''' </summary>
    Public Sub CreateTextField()
        Me.Name = RDCommon.GetTextFromBW("252", "Custom Text", "", "", "", "")
        Me.pComponentType = eComponentType.CustomText
        Me.DisplayString = "[" & RDCommon.GetTextFromBW("252", "Custom Text", "", "", "", "") & "]"
        ' Text components carry no image.
        Me.Image = Nothing
        Me.Level = 0
        GenerateName()
        RDReportCommon.CommonComponents_Add(Me.Guid, Me)
    End Sub

    ''' <summary>
    ''' No cell context is set here, yet GenerateFieldXML reads CellContext.QueryID for this type,
    ''' so a context must be assigned before output; Deserialize always creates one for text
    ''' elements. The component is tracked in TextElements, which Copy checks for its clone.
    ''' </summary>
    Public Sub CreateTextElement(ByVal iType As eTextElementType)

        Me.pTextElementType = iType
        Me.pComponentType = eComponentType.TextElement
        Select Case iType
            Case eTextElementType.querytechnicalname
                DisplayString = "< " & RDCommon.GetTextFromBW("063", "Technical Name of Query", "", "", "", "") & " >"

            Case eTextElementType.queryname
                DisplayString = "< " & RDCommon.GetTextFromBW("064", "Query Description", "", "", "", "") & " >"

            Case eTextElementType.infocube
                DisplayString = "< " & RDCommon.GetTextFromBW("062", "InfoProvider", "", "", "", "") & " >"

            Case eTextElementType.duedatetime
                DisplayString = "< " & RDCommon.GetTextFromBW("065", "Key Date", "", "", "", "") & " >"

            Case eTextElementType.author
                DisplayString = "< " & RDCommon.GetTextFromBW("060", "Created By", "", "", "", "") & " >"

            Case eTextElementType.lastchangesdatetime
                DisplayString = "< " & RDCommon.GetTextFromBW("066", "Changed On", "", "", "", "") & " >"

            Case eTextElementType.lastchangesby
                DisplayString = "< " & RDCommon.GetTextFromBW("061", "Last Changed By", "", "", "", "") & " >"

            Case eTextElementType.requestby
                DisplayString = "< " & RDCommon.GetTextFromBW("068", "Current User", "", "", "", "") & " >"

            Case eTextElementType.requestdatetime
                DisplayString = "< " & RDCommon.GetTextFromBW("069", "Date of Request", "", "", "", "") & " >"

            Case eTextElementType.rollupdatetime
                DisplayString = "< " & RDCommon.GetTextFromBW("067", "Last Refresh", "", "", "", "") & " >"

            ' Reached only by a value outside the enum; the display text then keeps whatever it
            ' held before, while Name below receives the raw number.
            Case Else

                Log.Debug.Fail("Case Else", "")
        End Select
        ' For example queryname gives the Name "TextElement queryname".
        Me.Name = "TextElement " & pTextElementType.ToString
        RDReportCommon.TextElements_Add(Me)
        ' Refreshes the tree node's text and icon; the coordinates themselves are copied from the
        ' parent cell.
        setCoordinates(0, 0)
    End Sub

    ''' <summary>
    ''' Name must stay the InfoObject, because GenerateFieldXML writes Name as the characname of the
    ''' filter text element; GenerateName is not called here since it would replace Name with the
    ''' prefixed display text.
    ''' </summary>
    Public Sub CreateFilterElement(ByVal iDimension As RDDimension, ByVal iCellContext As RDResultSetContext)
        Me.pCellContext = iCellContext
        Me.pComponentType = eComponentType.FilterElement
        Me.Name = iDimension.InfoObject
        Me.DisplayString = "< " & iDimension.Text & " >"
        setCoordinates(0, 0)
    End Sub

    ''' <summary>
    ''' As with filter elements, Name must remain the technical name, which GenerateFieldXML emits
    ''' as the variable name, so GenerateName is not called.
    ''' </summary>
    Public Sub CreateVariableElement(ByVal iVariable As ComponentVariable, ByVal iCellContext As RDResultSetContext)
        Me.pCellContext = iCellContext
        Me.pComponentType = eComponentType.VariableElement
        Me.Name = iVariable.TechName
        Me.DisplayString = "< " & iVariable.Text & " >"
        setCoordinates(0, 0)
        Me.pComponentVariable = iVariable
    End Sub

    ''' <summary>
    ''' Report fields bind to no query and carry no own format; the component is listed in
    ''' ReportFields by Guid and then taken out of Elements, as the remarks at the end explain.
    ''' </summary>
    Public Sub CreateReportField(ByVal iFieldType As eReportFieldType)

        Me.pComponentType = eComponentType.ReportField
        Me.pReportFieldType = iFieldType
        Dim lFieldText As String
        Select Case iFieldType
            Case eReportFieldType.PageNumber
                lFieldText = RDCommon.GetTextFromBW("485", "Page Number", "", "", "", "")
            Case eReportFieldType.TotalPageCount
                lFieldText = RDCommon.GetTextFromBW("486", "Total Page Count", "", "", "", "")
            Case Else
                lFieldText = "Unknown report field"
                Log.Debug.Fail("unknown report field", "")
        End Select
        ' For example PageNumber gives Name "PageNumber" and, when the lookup returns its default,
        ' the display text "< Page Number >".
        Me.Name = iFieldType.ToString
        Me.DisplayString = "< " & lFieldText & " >"
        Me.pIsCatalogField = True
        Me.pCellContext = Nothing
        ' Clears any own format; the Format setter treats Nothing the same way.
        Me.OwnFormat = Nothing
        Me.setCoordinates(0, 0)
        RDReportCommon.ReportFields.Add(Me.Guid, Me)

        ' when we're not going to remove the detail line, when it is empty
        ' we must be carfull when toggeling report fields several times.
        ' Because when empty line pattern is re-activated the report fields must be
        ' and to be correct they ARE literally reactivated, so we shouldn't show them twice
        ' (we can easily click 'detail line' filter on and off)
        ' so: remove (hide) all report fields consistently when showing them
        RDReportCommon.Elements_Remove(Me.Guid)
    End Sub

    ''' <summary>
    ''' Writes the display field directly, which has the same effect as the DisplayString setter;
    ''' GenerateName then derives Name from that raw text. Unlike the catalog factories, this path
    ''' neither registers the component nor calls setCoordinates.
    ''' </summary>
    Public Sub CreateFromQuery(ByVal iCompType As eComponentType, ByVal iDisplayString As String, ByVal iCellContext As RDResultSetContext)

        Me.pCellContext = iCellContext
        Me.pComponentType = iCompType
        pDisplaystring = iDisplayString
        GenerateName()
    End Sub

    ''' <summary>
    ''' Must run after Deserialize has filled the display text: before that the field is Nothing,
    ''' which concatenates as an empty string, and Name would be just the prefix followed by ": ".
    ''' </summary>
    Public Sub CreateFromXML()
        GenerateName()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Assigning replaces the context without raising any event or redraw;
    ''' InsertDataProviderForChart uses this to attach a query to a chart.
    ''' </summary>
    Public Property CellContext() As RDResultSetContext
        Get
            Return Me.pCellContext
        End Get
        Set(ByVal Value As RDResultSetContext)
            Me.pCellContext = Value
        End Set
    End Property

    ''' <summary>
    ''' -1 stands for no data provider when the component has no context, as with report fields and
    ''' plain images.
    ''' </summary>
    Public Overrides ReadOnly Property DataProviderId() As Integer
        Get
            If Me.pCellContext Is Nothing = False Then
                Return Me.pCellContext.QueryID
            Else
                Return -1
            End If
        End Get

    End Property

    ''' <summary>
    ''' Returns a copy of the structure, so changing its fields does not change the component.
    ''' </summary>
    Public ReadOnly Property Variable() As ComponentVariable
        Get
            Return Me.pComponentVariable
        End Get
    End Property

    ''' <summary>
    ''' The getter first makes sure an own format exists, then clears its element guids and hands
    ''' back that same stored instance rather than a copy. The setter treats Nothing or an empty
    ''' format as no own format and otherwise stores a clone without its CellStyle, so a component
    ''' keeps only text formatting; the context menu takes the cell style from the parent cell.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            Dim lResult As RDFormat = Nothing
            Me.InitializeFormatIfNotYetDone()
            lResult = Me.OwnFormat
            lResult.ClearGuids()
            Return lResult
        End Get
        Set(ByVal Value As RDFormat)
            If Value Is Nothing OrElse Value.IsEmpty Then
                Me.OwnFormat = Nothing
            Else
                OwnFormat = Value.Clone
                OwnFormat.CellStyle = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the same live OwnFormat as the Format getter, so toolbar commands change the
    ''' component's stored format directly.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            ' no deep clone here!!!
            Dim lResult As RDFormat = Nothing

            Me.InitializeFormatIfNotYetDone()
            lResult = Me.OwnFormat
            lResult.ClearGuids()
            Return lResult
        End Get
    End Property

    ''' <summary>
    ''' Components cannot be bordered, as CanBorder reports; calling this only raises a debug
    ''' failure and changes nothing.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        Log.Debug.Fail("NI", "")
        'Padding is not applicable for components
    End Sub

    ''' <summary>
    ''' As with ApplyOuterBorders, nothing happens beyond a debug failure.
    ''' </summary>
    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        Log.Debug.Fail("NI", "")
        'Padding is not applicable for components
    End Sub

    ''' <summary>
    ''' Capability flags read by the designer: a component can be formatted, copied and deleted, but
    ''' not bordered or used as a paste target.
    ''' </summary>
    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanBorder() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanCopy() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' CreateReportField sets this to True. It is not part of the serialized form, so Clone copies
    ''' it across by hand after deserializing.
    ''' </summary>
    Public Property IsCatalogField() As Boolean
        Get
            Return Me.pIsCatalogField
        End Get
        Set(ByVal Value As Boolean)
            Me.pIsCatalogField = Value
        End Set
    End Property

    ''' <summary>
    ''' When False, DisplayString shows a looked-up Invalid prefix, and GetSerializedNode writes
    ''' isValid="false" for field, filter and variable components. Deserialize sets it from that
    ''' attribute or from a display text beginning with DELETE_.
    ''' </summary>
    Public Property isValid() As Boolean
        Get
            Return pValid
        End Get
        Set(ByVal value As Boolean)
            pValid = value
        End Set
    End Property

    ''' <summary>
    ''' A component has no internal grid, so this and the following border and merge queries answer
    ''' False.
    ''' </summary>
    Public Overrides ReadOnly Property HasHorizontalInternalBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasVerticalInternalBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A leaf is not expected to be asked for components; the call raises a debug failure and still
    ''' answers True.
    ''' </summary>
    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            Log.Debug.Fail("not expected here", "")
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Return Me.pTreeNode
        End Get
    End Property

    ''' <summary>
    ''' Leaf element: there is no child collection.
    ''' </summary>
    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return Nothing
        End Get

    End Property

    ''' <summary>
    ''' Delegates to the parent cell, so Parent must be convertible by cRDCell; Append_XML uses it
    ''' to find the row dimension of context-sensitive charts.
    ''' </summary>
    Public ReadOnly Property GetRowPattern() As RDRowpattern
        Get
            Return RDReportCommon.cRDCell(Me.Parent).GetRowPattern
        End Get
    End Property

    ''' <summary>
    ''' Resolved from its full name through Type.GetType, which returns Nothing when no type of that
    ''' name is found, so this string has to follow any rename or namespace change of the class.
    ''' </summary>
    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return System.Type.GetType("com.sap.bi.et.ReportDesigner.RDCellComponent")
        End Get
    End Property

    ''' <summary>
    ''' Components have no cell height: -1 marks the value as not applicable, and the setter ignores
    ''' its value after a debug failure. Image and chart sizes live in ImageHeight and ImageWidth.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Get
            Return -1
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    ''' <summary>
    ''' Same convention as Height, for the width.
    ''' </summary>
    Public Overrides Property Width() As Integer
        Get
            Return -1
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    ''' <summary>
    ''' Builds a pipe-separated description: text style or NO_FORMAT, display text, type name, then
    ''' width and height for charts and images, and a trailing Expander marker when the context's
    ''' hierarchy node has an expander. For a 300 by 300 chart with no own format and no context,
    ''' the result is "NO_FORMAT|Chart|BWChart|300|300".
    ''' </summary>
    Public Function ToVisualizedString() As String

        Dim returnString As String = ""
        ' Format (in future!)
        If Not Me.OwnFormat Is Nothing AndAlso Not Me.OwnFormat.TextStyle Is Nothing Then
            returnString = returnString & Me.OwnFormat.TextStyle.ToString & "|"
        Else
            returnString = returnString & "NO_FORMAT"
        End If

        returnString = returnString & "|" & Me.DisplayString & "|" & Me.Type.ToString

        ' Types other than charts and images add nothing after the type name.
        Select Case Me.Type

            Case eComponentType.BWChart
                returnString = returnString & "|" & Me.ImageWidth & "|" & Me.ImageHeight

            Case eComponentType.BWField


            Case eComponentType.CustomText


            Case eComponentType.ExpanderImage


            Case eComponentType.FilterElement


            Case eComponentType.Image
                returnString = returnString & "|" & Me.ImageWidth & "|" & Me.ImageHeight

            Case eComponentType.ReportField


            Case eComponentType.TextElement


        End Select

        If Not Me.CellContext Is Nothing AndAlso _
            Not Me.CellContext.HierNode Is Nothing AndAlso _
            Me.CellContext.HierNode.HasExpander = True Then
            returnString &= "|Expander"
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Concatenates Guid, visible format, display text and type name with no separators;
    ''' ToStringShort below leaves out the format.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim rtypeString As String
        rtypeString = Me.Guid

        rtypeString = rtypeString & Me.VisibleFormat.ToString & Me.DisplayString & Me.Type.ToString

        Return rtypeString
    End Function

    Public Function ToStringShort() As String

        Dim rtypeString As String

        rtypeString = Me.Guid

        rtypeString = rtypeString & Me.DisplayString & Me.Type.ToString

        Return rtypeString
    End Function

    ''' <summary>
    ''' The getter adds the looked-up Invalid prefix while isValid is False, so it can differ from
    ''' the stored text: an invalid field stored as "0MATERIAL" reads as "Invalid: 0MATERIAL" with
    ''' the default text. GenerateName and GetSerializedNode use the stored field, so the prefix
    ''' never reaches Name or the saved file, but the tree node text set in setCoordinates does show
    ''' it.
    ''' </summary>
    Public Overrides Property DisplayString() As String
        Get
            If Me.isValid Then
                Return Me.pDisplaystring
            Else
                Return RDCommon.GetTextFromBW("773", "Invalid", "", "", "", "") & ": " & Me.pDisplaystring
            End If
        End Get
        Set(ByVal Value As String)
            Me.pDisplaystring = Value
        End Set
    End Property

    ''' <summary>
    ''' Requires a parent; the detail type is always the parent's.
    ''' </summary>
    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Return Me.pParent.getDetailType
        End Get
    End Property

    ''' <summary>
    ''' The section is the parent's, so a parent is required here as well.
    ''' </summary>
    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Me.Parent.SectionType
        End Get
    End Property

    ''' <summary>
    ''' The setter does not write the stored position itself; it asks the parent to move this child
    ''' from its current position to Value.
    ''' </summary>
    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pPositionInCollection
        End Get
        Set(ByVal Value As Integer)
            Me.Parent.MoveChild(Me.PositionInCollection, Value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only: the type changes only inside the Create* methods and Deserialize, including the
    ''' switch from Image to ExpanderImage there.
    ''' </summary>
    Public ReadOnly Property Type() As eComponentType
        Get
            Return pComponentType
        End Get
    End Property

    ''' <summary>
    ''' Name is the shared prefix, a colon and the raw display text: with prefix "Field" and display
    ''' "logo", Name is "Field: logo". Filter and variable elements, whose Name must stay a
    ''' technical name, do not call this.
    ''' </summary>
    Private Sub GenerateName()
        ' no underlines allowed in Name!
        Me.Name = mNamePrefix & ": " & Me.pDisplaystring
    End Sub

    ''' <summary>
    ''' No range check; Append_XML writes the value as the height attribute and
    ''' CheckForCellResizeAfterImageInsertion compares it with the cell height plus padding and
    ''' borders.
    ''' </summary>
    Public Property ImageHeight() As Integer
        Get
            Return Me.pImageHeight
        End Get
        Set(ByVal Value As Integer)
            Me.pImageHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' Same as ImageHeight, for the width and the column check.
    ''' </summary>
    Public Property ImageWidth() As Integer
        Get
            Return Me.pImageWidth
        End Get
        Set(ByVal Value As Integer)
            Me.pImageWidth = Value

        End Set
    End Property

    ''' <summary>
    ''' The font of the component's visible text style.
    ''' </summary>
    Public ReadOnly Property Font() As System.Drawing.Font
        Get
            Return Me.VisibleFormat.TextStyle.Font
        End Get
    End Property

    ''' <summary>
    ''' Events stay suppressed while the display text and Name are rebuilt, so those intermediate
    ''' changes raise nothing.
    ''' </summary>
    Public Property Link() As String
        Get
            Return Me.pLink
        End Get
        Set(ByVal Value As String)


            ' The earlier state is saved and restored instead of resetting to False, which keeps
            ' any suppression already in force around this call.
            Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            Me.pLink = Value
            Me.DisplayString = GetImageName(pLink)
            Me.GenerateName()

            RDCommon.SuppressEvents = lSuppressEvents

        End Set
    End Property

    Public Property ImageType() As eImageType
        Get
            Return pImageType
        End Get
        Set(ByVal Value As eImageType)
            pImageType = Value
        End Set
    End Property

    Public Property KeepRatio() As Boolean
        Get
            Return pKeepRatio
        End Get
        Set(ByVal Value As Boolean)
            pKeepRatio = Value
        End Set
    End Property

    Public Property Image() As System.Drawing.Image
        Get
            Return Me.pImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Me.pImage = Value
        End Set
    End Property

    ''' <summary>
    ''' Works on Me.Link; the Link setter assigns the field before calling, so it equals iLink
    ''' there. The name is the text after the last slash, cut at its first dot: "/Images/logo.gif"
    ''' gives "logo" and "a.b.jpg" gives "a". Known gif or jpg types return that short name, an
    ''' undefined type returns the looked-up Image (undefined) label, and any exception, such as a
    ''' Nothing link, returns the same label.
    ''' </summary>
    Private Function GetImageName(ByVal iLink As String) As String
        Try
            Dim lLink As String = Me.Link.Substring(Me.Link.LastIndexOf("/") + 1)
            Dim lLinkShort As String = lLink
            If lLink.IndexOf(".") > -1 Then
                lLinkShort = lLink.Substring(0, lLink.IndexOf("."))
            End If
            Select Case ExtractImageTypeFromExtension(lLink)
                Case eImageType.gif
                    Return lLinkShort
                Case eImageType.jpg
                    Return lLinkShort
                Case eImageType.undefined
                    Return RDCommon.GetTextFromBW("251", "Image", "", "", "", "") & " (" & RDCommon.GetTextFromBW("M10", "undefined", "", "", "", "") & ")"
            End Select
        Catch ex As Exception
            Return RDCommon.GetTextFromBW("251", "Image", "", "", "", "") & " (" & RDCommon.GetTextFromBW("M10", "undefined", "", "", "", "") & ")"
        End Try
        ' Reached only when the image type matches none of the three cases, which takes a value
        ' outside the enum.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps MIME type strings delivered with a mime file; anything other than the jpeg, jpg and gif
    ''' spellings listed, for example image/png, gives undefined.
    ''' </summary>
    Private Function ExtractImageType(ByVal iMimeType As String) As eImageType
        Select Case iMimeType
            Case "image/jpeg", "image/jpg"
                Return eImageType.jpg
            Case "image/gif"
                Return eImageType.gif
            Case Else
                Return eImageType.undefined
        End Select
    End Function

    ''' <summary>
    ''' A type already known is returned unchanged, so the file ending only decides while ImageType
    ''' is undefined. Then a lower-cased ending of .gif gives gif, .jpg or .jpeg gives jpg, and
    ''' everything else, the "..." placeholder included, gives undefined; "LOGO.JPEG" yields jpg. An
    ''' exception, such as ToLower on a Nothing link, also gives undefined.
    ''' </summary>
    Private Function ExtractImageTypeFromExtension(ByVal iLink As String) As eImageType
        Try
            If Me.ImageType = eImageType.undefined Then
                iLink = iLink.ToLower
                If iLink.EndsWith(".gif") Then
                    Return eImageType.gif
                ElseIf iLink.EndsWith(".jpg") OrElse iLink.EndsWith(".jpeg") Then
                    Return eImageType.jpg
                ElseIf iLink.EndsWith("...") Then
                    Return eImageType.undefined
                Else
                    Return eImageType.undefined
                End If
            Else
                Return Me.ImageType
            End If
        Catch ex As Exception
            Return eImageType.undefined
        End Try
    End Function

    ''' <summary>
    ''' Set this before calling SetLanguageText, which stores key and text in the structure chosen
    ''' by this value.
    ''' </summary>
    Public Property CustomTextType() As eCustomTextType
        Get
            Return Me.pCustomTextType
        End Get
        Set(ByVal Value As eCustomTextType)
            Me.pCustomTextType = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the next two properties return copies of their structures; the stored keys and
    ''' texts change only through SetLanguageText or Deserialize.
    ''' </summary>
    Public ReadOnly Property LangTextLocal() As TextLocal
        Get
            Return Me.pLangTextLocal
        End Get
    End Property

    Public ReadOnly Property LangTextABAPReport() As TextABAPReport
        Get
            Return Me.pLangTextABAPReport
        End Get
    End Property

    Public ReadOnly Property LangTextCentral() As TextCentral
        Get
            Return Me.pLangTextCentral
        End Get
    End Property

    ''' <summary>
    ''' Setting this mirror alone changes neither output nor saving, which read
    ''' pLangTextCentral.Key; SetLanguageText fills the structure but does not update this string.
    ''' </summary>
    Public Property CustomText_BExKey() As String
        Get
            Return pCustomText_BExKey
        End Get
        Set(ByVal Value As String)
            Me.pCustomText_BExKey = Value
        End Set
    End Property

    ''' <summary>
    ''' As with the BEx key, output and saving use pLangTextABAPReport, not this string or
    ''' CustomText_ProgramKey below.
    ''' </summary>
    Public Property CustomText_ProgramName() As String
        Get
            Return pCustomText_ProgramName
        End Get
        Set(ByVal Value As String)
            Me.pCustomText_ProgramName = Value
        End Set
    End Property

    Public Property CustomText_ProgramKey() As String
        Get
            Return pCustomText_ProgramKey
        End Get
        Set(ByVal Value As String)
            Me.pCustomText_ProgramKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Its name is emitted verbatim as the textelement name attribute and saved in the
    ''' TextElementType node.
    ''' </summary>
    Public ReadOnly Property TextElementType() As eTextElementType
        Get
            Return Me.pTextElementType
        End Get
    End Property

    Public ReadOnly Property ReportFieldType() As eReportFieldType
        Get
            Return Me.pReportFieldType
        End Get
    End Property

    ''' <summary>
    ''' Raw chart customizing XML: Append_XML, ChartWrapperXml and GetSerializedNode assign it to
    ''' InnerXml, which throws an XmlException unless it is a well-formed fragment, and Nothing
    ''' means no customizing. LaunchChartEditior stores the dialog's result here only when the
    ''' dialog ends with OK.
    ''' </summary>
    Public Property ChartXML() As String
        Get
            Return Me.pChartXML
        End Get
        Set(ByVal Value As String)
            Me.pChartXML = Value
        End Set
    End Property


    ''' <summary>USER_PEF protection
    ''' Represents the value of the context-sensitive parameter of the charting control 
    ''' in RSR. If it is set to TRUE, only the data provider and key figure that are in the 
    ''' current selection is fetched. If it is FALSE, all data is fetched.
    ''' </summary>
    Public Property GrpLvlChart() As Boolean
        Get
            ' Append_XML passes the row dimension for this flag only when the chart sits at a
            ' Level above 0, so at level 0 it does not change output; it is saved as
            ' ContextsensitiveChart.
            Return Me.pGrpLvlChart
        End Get
        Set(ByVal value As Boolean)
            Me.pGrpLvlChart = value
        End Set
    End Property

    ''' <summary>USER_PEF protection
    ''' Represents the value of the SWAP_AXES parameter of the charting control in RSR. 
    ''' This setting can be saved by the user using the global configuration dialog.
    ''' </summary>
    Public Property SwapAxes() As Boolean
        Get
            ' Written as AXES_SWAPPED in the chart parameter list and saved as SwapAxes.
            Return Me.pSwapAxes
        End Get
        Set(ByVal value As Boolean)
            Me.pSwapAxes = value
        End Set
    End Property

    ''' <summary>USER_PEF protection
    ''' The value of the RESULTS_VISIBLE parameter of the charting control in RSR. 
    ''' Controls whether the charting control shows the result key in the legend. 
    ''' This setting can be saved by the user using the global configuration dialog.
    ''' </summary>
    Public Property ResultVisible() As Boolean
        Get
            ' Written as RESULTS_VISIBLE; the default False produces an empty value.
            Return Me.pResultVisible
        End Get
        Set(ByVal value As Boolean)
            Me.pResultVisible = value
        End Set
    End Property

    ''' <summary>USER_PEF protection
    ''' Represents the value of the EXCEPTIONS_VISIBLE parameter of the charting control. 
    ''' This setting can be saved by the user using the global configuration dialog.
    ''' </summary>
    Public Property ShowExceptions() As Boolean
        Get
            ' Defaults to True, so EXCEPTIONS_VISIBLE is "X" unless switched off; saved as
            ' ShowExceptions.
            Return Me.pShowExceptions
        End Get
        Set(ByVal value As Boolean)
            Me.pShowExceptions = value
        End Set
    End Property

    ''' <summary>USER_PEF protection
    ''' Represents the value of the OPEN_HIERARCHY_NODES_VISIBLE parameter of the charting 
    ''' control. This setting can be saved by the user using the global configuration dialog.
    ''' </summary>
    Public Property ShowExpHierNodes() As Boolean
        Get
            ' Written as OPEN_HIERARCHY_NODES_VISIBLE and saved under the shorter node name
            ' ShowHierNodes.
            Return Me.pShowExpHierNodes
        End Get
        Set(ByVal value As Boolean)
            Me.pShowExpHierNodes = value
        End Set
    End Property

#End Region

#Region "interface members"

    ''' <summary>
    ''' Adds this component's output under iParentNode, in elements created from the shared
    ''' RIXMLDocument. Text-like types produce an optional expander followed by a text element whose
    ''' bind child comes from GenerateFieldXML; images produce an image with a source; charts
    ''' produce a chart with data and either raw customizing or a parameter list.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement)
        Dim lRIElement As XmlElement = Nothing, _
               lRIAttribute As XmlElement

        ' depending on type of component...
        Select Case pComponentType
            ' All six text-like types share one shape, a styled text element with a bind, and
            ' differ only in what GenerateFieldXML writes into the bind.
            Case eComponentType.BWField, _
            eComponentType.CustomText, _
            eComponentType.TextElement, _
            eComponentType.FilterElement, _
            eComponentType.VariableElement, _
            eComponentType.ReportField

                ''''''''''''''''''''''''''''''''''''''''''''''''
                ' create expander
                If Not Me.CellContext Is Nothing AndAlso _
                Not Me.CellContext.HierNode Is Nothing AndAlso _
                Me.CellContext.HierNode.HasExpander = True Then

                    ' The expander comes first and is named after this component's Guid; it binds
                    ' to the row axis of the block's query and to the context's row dimension, so
                    ' RowDimension must be set whenever the hierarchy node reports an expander.
                    Dim lExpander As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("expander")
                    lExpander.SetAttribute("name", "expander_" & Me.pGuid)
                    Dim lExpanderBind As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("expanderbind")

                    lExpanderBind.SetAttribute("dataprovider", Me.GetCorrespondingBlock.Query.QueryID)
                    lExpanderBind.SetAttribute("axis", "row")
                    lExpanderBind.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                    lExpander.AppendChild(lExpanderBind)

                    iParentNode.AppendChild(lExpander)

                End If
                ' end expander
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''

                '' default, any text; including bwmimerep:// representation
                Dim lText As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("text")
                ' Output elements are named by Guid, which ties the rendered element back to this
                ' component; image and chart elements follow the same rule.
                lText.SetAttribute("name", Me.pGuid)
                ' Style attributes come from the visible format and are added before the bind
                ' child.
                GenerateTextStyleXML(lText)

                ' GenerateFieldXML fills the bind according to the component type. Its ByRef
                ' parameter is not reassigned, so lRIAttribute still holds the bind element when
                ' it is appended to the text.
                lRIAttribute = RDReportCommon.RIXMLDocument.CreateElement("bind")
                GenerateFieldXML(Me.pComponentType, lRIAttribute, lVersion)

                lText.AppendChild(lRIAttribute)
                lRIElement = lText

            ' Append_XML has no output for this type; only a debug failure is raised and
            ' lRIElement stays Nothing.
            Case eComponentType.ExpanderImage      '-- REMOVED !!!!!!
                ' the image on the left
                Log.Debug.Fail("component type 'Expander Image' is removed", "")

            ' Images carry their own size and a type attribute; an undefined type writes a
            ' placeholder text and pushes a warning to the log instead of stopping.
            Case eComponentType.Image
                Dim lImage As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("image")
                lImage.SetAttribute("name", Me.pGuid)
                lImage.SetAttribute("width", Me.pImageWidth.ToString)
                lImage.SetAttribute("height", Me.pImageHeight.ToString)

                Select Case Me.ImageType
                    Case eImageType.gif
                        lImage.SetAttribute("type", "gif")
                    Case eImageType.jpg
                        lImage.SetAttribute("type", "jpg")
                    Case eImageType.undefined
                        lImage.SetAttribute("type", "-not supported image type-")
                        Log.Push(Log.Level.warning, "unsupported image type", Nothing)
                End Select
                Dim lSource As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("source")

                lImage.AppendChild(lSource)
                ' The link decides the source type: a link beginning with http, https included,
                ' gives url; a bwmimerep link or any other text gives mime; and an exception, such
                ' as StartsWith on a Nothing link, also falls back to mime.
                Try '' example bwmimerep://mime/Customer/...
                    If Link.StartsWith("http") = True Then
                        lSource.SetAttribute("type", "url")
                    ElseIf Link.StartsWith("bwmimerep") Then
                        lSource.SetAttribute("type", "mime")
                    Else
                        lSource.SetAttribute("type", "mime")
                    End If
                Catch ex As Exception
                    lSource.SetAttribute("type", "mime")
                End Try
                Dim lBind As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("bind")
                lSource.AppendChild(lBind)
                Dim lStaticText As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("statictext")
                lBind.AppendChild(lStaticText)
                ' The link itself is the bound static text; InnerText escapes any markup
                ' characters it contains.
                lStaticText.InnerText = Link
                lRIElement = lImage

            ' A chart outputs a data element naming its provider; without a context the
            ' dataprovider attribute is still written, as an empty string.
            Case eComponentType.BWChart
                Dim lChartXML As XmlElement

                Dim lChart As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("chart")
                lChart.SetAttribute("name", Me.pGuid)
                lChart.SetAttribute("width", Me.pImageWidth.ToString)
                lChart.SetAttribute("height", Me.pImageHeight.ToString)

                Dim lData As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("data")
                If Not Me.CellContext Is Nothing Then
                    lData.SetAttribute("dataprovider", Me.CellContext.QueryID.ToString)
                    'IF USER_PEF protection
                    'pass selection for better performance
                    If Me.Level > 0 AndAlso Me.pGrpLvlChart Then
                        ' Reached only for charts with the context-sensitive flag placed below
                        ' level 0; the row pattern's row dimension then supplies the
                        ' characteristic name and the axis is always row.
                        Log.Debug.Assert(Not GetRowPattern.RowDimension Is Nothing, "No information provided", "")
                        lData.SetAttribute("characname", GetRowPattern.RowDimension.InfoObject)
                        lData.SetAttribute("axis", "row")
                    End If
                Else
                    ' no visible data
                    lData.SetAttribute("dataprovider", "")
                End If
                lChart.AppendChild(lData)

                'begin ChartWrapperXml
                If Not Info.Backend.isEHPMinSP("70118") Then
                    ' The backend check chooses the form: when it fails, the raw customizing XML
                    ' goes into a customxml element; when it passes, a chartxml element wraps the
                    ' parameter list from ChartWrapperXml.
                    lChartXML = RDReportCommon.RIXMLDocument.CreateElement("customxml")
                    If Not Me.pChartXML Is Nothing Then
                        lChartXML.InnerXml = Me.pChartXML
                    End If
                Else
                    lChartXML = RDReportCommon.RIXMLDocument.CreateElement("chartxml")
                    lChartXML.AppendChild(ChartWrapperXml())
                End If
                'end ChartWrapperXml

                lChart.AppendChild(lChartXML)
                ' Each branch that produces output assigns lRIElement; it is appended last, so an
                ' expander written earlier precedes the text element among iParentNode's children.
                lRIElement = lChart
            Case Else
                Log.Debug.Fail("Case Else", "")

        End Select

        iParentNode.AppendChild(lRIElement)


    End Sub

    ''' <summary>
    ''' Builds the chart parameter list: CHART_CUSTOMIZING holding the raw customizing XML, WIDTH
    ''' and HEIGHT from the image size fields, and four visibility and axis flags, each as a param
    ''' element with a name attribute.
    ''' </summary>
    Private Function ChartWrapperXml() As XmlElement
        Dim lRIParameter As XmlElement

        Dim lParameterList As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("parameterList")

        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "CHART_CUSTOMIZING")
        ' Without customizing XML the CHART_CUSTOMIZING parameter is still written, as an empty
        ' element.
        If Not Me.pChartXML Is Nothing Then
            lRIParameter.InnerXml = Me.pChartXML
        End If
        lParameterList.AppendChild(lRIParameter)


        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "WIDTH")
        lRIParameter.SetAttribute("value", Me.pImageWidth.ToString)
        lParameterList.AppendChild(lRIParameter)

        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "HEIGHT")
        lRIParameter.SetAttribute("value", Me.pImageHeight.ToString)
        lParameterList.AppendChild(lRIParameter)

        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "AXES_SWAPPED")
        ' IIf picks "X" for True and an empty string for False: with SwapAxes off and
        ' ShowExceptions at its default True, AXES_SWAPPED is empty and EXCEPTIONS_VISIBLE is "X".
        lRIParameter.SetAttribute("value", IIf(Me.pSwapAxes, "X", ""))
        lParameterList.AppendChild(lRIParameter)

        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "RESULTS_VISIBLE")
        lRIParameter.SetAttribute("value", IIf(Me.pResultVisible, "X", ""))
        lParameterList.AppendChild(lRIParameter)

        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "OPEN_HIERARCHY_NODES_VISIBLE")
        lRIParameter.SetAttribute("value", IIf(Me.pShowExpHierNodes, "X", ""))
        lParameterList.AppendChild(lRIParameter)

        lRIParameter = RDReportCommon.RIXMLDocument.CreateElement("param")
        lRIParameter.SetAttribute("name", "EXCEPTIONS_VISIBLE")
        lRIParameter.SetAttribute("value", IIf(Me.pShowExceptions, "X", ""))
        lParameterList.AppendChild(lRIParameter)

        Return lParameterList

    End Function


    Private Sub GenerateTextStyleXML(ByVal iXMLText As XmlElement)


        ' Text style attributes are written only when the visible format exists and has a text
        ' style; otherwise the element gets no style attributes.
        Dim lFormat As RDFormat = Me.VisibleFormat
        ' format

        If Not lFormat Is Nothing AndAlso lFormat.HasTextStyle Then
            lFormat.TextStyle.appendXML(iXMLText, True)
        End If

    End Sub

    ''' <summary>
    ''' Writes the data binding of a BWField into iXMLBind. Above level 0 the context type decides:
    ''' DimensionY binds a characteristic or attribute member of the current row, Data a key figure,
    ''' and Sum an aggregated key figure or a row aggregate. At level 0 it writes column headers for
    ''' ColHeadY and ColHeadX and grand totals for Sum.
    ''' </summary>
    Private Sub GenerateBindXML(ByVal iXMLBind As XmlElement)

        Dim lRIElement, _
            lRIAttribute, _
            lRIAxisTupleElement, _
            lRIAxisTuple As XmlElement

        Dim lHierDimension As RDDimension = Nothing
        Dim lInfoObject As String = Nothing

        ' lXMLBind works as a cursor: after each element is appended it moves onto that element,
        ' so later children nest, as in bind, characteristicmember, presentation, y, current.
        Dim lXMLBind As XmlElement = iXMLBind

        Dim lRIDoc As XmlDocument = RDReportCommon.RIXMLDocument

        ' ********************************************************************
        ' ********************************************************************
        ' Is attribute!!!
        If Me.Level > 0 Then
            ' Member level, reached when Level is above 0. The Data branch builds a non-aggregated
            ' key figure, and any context type other than DimensionY, Data and Sum raises a debug
            ' failure and leaves the bind empty.
            Select Case Me.CellContext.Type

                Case RDResultSetContext.ResultSetType.DimensionY

                    ' attribute!!
                    If Not Me.CellContext.IsAttribute Then
                        ' A plain characteristic binds through characteristicmember; an attribute
                        ' binds through attributemember, which also names the attribute.
                        lRIAttribute = lRIDoc.CreateElement("characteristicmember")
                    Else
                        ' lbind = attributemember
                        lRIAttribute = lRIDoc.CreateElement("attributemember")
                        lRIAttribute.SetAttribute("attribname", Me.CellContext.Attribute.AttributeName)
                    End If

                    lRIAttribute.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                    lRIAttribute.SetAttribute("dataprovider", Me.CellContext.QueryID)

                    lXMLBind.AppendChild(lRIAttribute)

                    lXMLBind = lRIAttribute

                    ' With the minimum backend level, the full presentation is mapped by
                    ' MapPresentationToRIXML; below it, only a key presentation is written, as
                    ' displaykey, and any text presentation writes nothing.
                    If Info.Backend.isMinimumSP12 Then
                        lXMLBind.AppendChild(Me.MapPresentationToRIXML(Me.CellContext.Presentation))
                    Else
                        If Me.CellContext.Presentation.IsKey = True Then
                            lRIAttribute = lRIDoc.CreateElement("presentation")
                            lRIAttribute.SetAttribute("type", "displaykey")
                            lXMLBind.AppendChild(lRIAttribute)
                        End If
                    End If

                    ' The y element becomes the cursor and receives the row selector chosen below.
                    lRIAttribute = lRIDoc.CreateElement("y")
                    lXMLBind.AppendChild(lRIAttribute)

                    lXMLBind = lRIAttribute

                    ' Three cases: a row dimension without key figures, unless it is the only row
                    ' dimension and a structure, gives current; a key figure dimension with more
                    ' than one row dimension also gives current; every other case gives an
                    ' explicit tuple. For example one structure row dimension with no key figure,
                    ' or one key figure row dimension, fails both tests and takes the tuple.
                    With RDReportCommon.getFromQueryCollection(Me.CellContext.QueryID)

                        ' if needed: add <current> (if this is not the key fig dimension)
                        If Not Me.CellContext.RowDimension.ContainsKeyfigure _
                       And Not (.RowDimensions.Count = 1 And Me.CellContext.RowDimension.IsStructure) Then
                            ' CUSTOMER.ORG_UNIT 
                            ' i.e. TEXT
                            ' not if ROW Axis has just 2 dimension (KF + dimensionname)

                            lRIAttribute = lRIDoc.CreateElement("current")
                            ' Bound to whatever row is current when the output is produced.
                            lXMLBind.AppendChild(lRIAttribute)

                        ElseIf Me.CellContext.RowDimension.ContainsKeyfigure And .RowDimensions.Count > 1 Then
                            ' cKYMA_PD
                            '[0MATERIAL].[0DEBITOR]
                            '[0DEBITOR].[cKYMA_PD]

                            lRIAttribute = lRIDoc.CreateElement("current")
                            lXMLBind.AppendChild(lRIAttribute)

                        Else

                            ' The explicit tuple names the row dimension and one member of it.
                            lRIAxisTuple = lRIDoc.CreateElement("axistuple")
                            lXMLBind.AppendChild(lRIAxisTuple)

                            lRIAxisTupleElement = lRIDoc.CreateElement("axistupleelement")
                            lRIAxisTuple.AppendChild(lRIAxisTupleElement)
                            lRIAxisTupleElement.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                            If Not Me.CellContext.MemberX Is Nothing Then
                                lRIAxisTupleElement.SetAttribute("characmembername", Me.CellContext.MemberX.Member)
                            Else
                                ' Without a MemberX the InfoObject name itself stands in as the
                                ' member name.
                                lRIAxisTupleElement.SetAttribute("characmembername", Me.CellContext.RowDimension.InfoObject)
                            End If

                        End If

                    End With

                    ' same as <aggregate>???

                Case RDResultSetContext.ResultSetType.Data
                    ' DUMMY
                    GenerateKeyFigureXML(iXMLBind, False)


                ' Sum at member level: data cells get an aggregated key figure; any other cell
                ' gets a characteristicmember whose y selector aggregates the current row.
                Case RDResultSetContext.ResultSetType.Sum

                    If Me.CellContext.IsDataCell Then
                        ' DUMMY
                        GenerateKeyFigureXML(iXMLBind, True)

                    Else
                        ' should never happen anymore!
                        lRIAttribute = lRIDoc.CreateElement("characteristicmember")
                        lRIAttribute.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                        lRIAttribute.SetAttribute("dataprovider", Me.CellContext.QueryID)
                        lXMLBind.AppendChild(lRIAttribute)

                        lXMLBind = lRIAttribute

                        lRIAttribute = lRIDoc.CreateElement("y")
                        lXMLBind.AppendChild(lRIAttribute)

                        lXMLBind = lRIAttribute

                        ' A plain row dimension gets currentaggregate; a structure gets
                        ' currentstructaggregate instead, which needs a MemberX.
                        If Not Me.CellContext.RowDimension.IsStructure Then
                            lRIAttribute = lRIDoc.CreateElement("currentaggregate")

                        Else
                            ' The aggregation characteristic is the block query's row dimension
                            ' one position after Level, so a Level of 1 reads item 2.
                            lHierDimension = Me.GetCorrespondingBlock.Query.RowDimensions.Item(Me.Level + 1)
                            lRIAttribute = lRIDoc.CreateElement("currentstructaggregate")
                            lRIAttribute.SetAttribute("aggcharacname", lHierDimension.InfoObject)
                            lRIAttribute.SetAttribute("structcharacname", Me.CellContext.RowDimension.InfoObject)
                            lRIAttribute.SetAttribute("structcharacmembername", Me.CellContext.MemberX.Member)

                        End If
                        lXMLBind.AppendChild(lRIAttribute)

                    End If


                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select

        Else
            ' ********************************************************************
            ' ********************************************************************
            ' three cases:
            ' 1. if level=0;
            ' 2. data cell handling (no sums allowed)
            ' 3. NOT variable cell i.e. sum cell
            If Not (Me.CellContext.Type = RDResultSetContext.ResultSetType.Sum) Then
                ' Level 0: ColHeadY writes a characteristic or attribute header with its
                ' presentation and an empty y axis; ColHeadX writes a column member header; and
                ' any other non-Sum type leaves the bind empty.
                If Me.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadY Then

                    ' attribute!
                    If Not Me.CellContext.IsAttribute Then
                        lRIElement = lRIDoc.CreateElement("characteristic")
                    Else
                        ' lbind = attributemember
                        lRIElement = lRIDoc.CreateElement("attribute")
                        lRIElement.SetAttribute("attribname", Me.CellContext.Attribute.AttributeName)
                    End If

                    ' Level-0 headers name the characteristic by the context's row dimension;
                    ' below the minimum backend level a key presentation is written as key here,
                    ' not displaykey.
                    lInfoObject = Me.CellContext.RowDimension.InfoObject

                    lRIElement.SetAttribute("characname", lInfoObject)
                    lRIElement.SetAttribute("dataprovider", Me.CellContext.QueryID)
                    lXMLBind.AppendChild(lRIElement)

                    lXMLBind = lRIElement
                    If Info.Backend.isMinimumSP12 Then
                        lXMLBind.AppendChild(Me.MapPresentationToRIXML(Me.CellContext.Presentation))
                    Else
                        If Me.CellContext.Presentation.IsKey = True Then
                            lRIElement = lRIDoc.CreateElement("presentation")
                            lRIElement.SetAttribute("type", "key")
                            lXMLBind.AppendChild(lRIElement)
                        End If
                    End If


                    lRIAxisTuple = lRIDoc.CreateElement("y")
                    lXMLBind.AppendChild(lRIAxisTuple)

                ElseIf Me.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadX Then
                    ' Column headers take the characteristic from the first column dimension,
                    ' which may be a dimension or an attribute. With no column dimensions the
                    ' characteristicmember is created but never appended, so the bind stays empty.
                    lRIElement = lRIDoc.CreateElement("characteristicmember")
                    lRIElement.SetAttribute("dataprovider", Me.CellContext.QueryID)
                    If Me.CellContext.ColDimensions.Count > 0 Then

                        If TypeOf Me.CellContext.ColDimensions(1) Is RDDimension Then
                            lInfoObject = CType(Me.CellContext.ColDimensions(1), RDDimension).InfoObject
                        ElseIf TypeOf Me.CellContext.ColDimensions(1) Is RDAttribute Then
                            lInfoObject = CType(Me.CellContext.ColDimensions(1), RDAttribute).AttributeName
                        Else
                            lRIElement.SetAttribute("characname", "ERROR")
                        End If

                        lRIElement.SetAttribute("characname", lInfoObject)
                        lXMLBind.AppendChild(lRIElement)

                        lXMLBind = lRIElement

                        If Info.Backend.isMinimumSP12 Then
                            lXMLBind.AppendChild(Me.MapPresentationToRIXML(Me.CellContext.Presentation))
                        Else
                            If Me.CellContext.Presentation.IsKey = True Then
                                lRIElement = lRIDoc.CreateElement("presentation")
                                lRIElement.SetAttribute("type", "displaykey")
                                lXMLBind.AppendChild(lRIElement)
                            End If
                        End If


                        lRIAxisTuple = lRIDoc.CreateElement("x")
                        lXMLBind.AppendChild(lRIAxisTuple)

                        ' Only the first member of the context is bound, and only when it is an
                        ' RDMember; otherwise the x element stays empty.
                        If Me.CellContext.Members.Count > 0 Then

                            lRIAxisTupleElement = lRIDoc.CreateElement("axistuple")
                            lRIAxisTuple.AppendChild(lRIAxisTupleElement)

                            If TypeOf Me.CellContext.Members(1) Is RDMember Then

                                lRIAttribute = lRIDoc.CreateElement("axistupleelement")
                                lRIAxisTupleElement.AppendChild(lRIAttribute)
                                lRIAttribute.SetAttribute("characname", lInfoObject)
                                lRIAttribute.SetAttribute("characmembername", CType(Me.CellContext.Members(1), RDMember).Member)

                            End If
                        End If
                    End If
                End If

            Else
                ' Level-0 Sum: data cells get an aggregated key figure; other cells get a total
                ' row binding.
                If Me.CellContext.IsDataCell Then
                    GenerateKeyFigureXML(iXMLBind, True)

                Else

                    lRIElement = lRIDoc.CreateElement("characteristicmember")
                    lRIElement.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                    lRIElement.SetAttribute("dataprovider", Me.CellContext.QueryID)
                    lXMLBind.AppendChild(lRIElement)

                    lXMLBind = lRIElement
                    lRIElement = lRIDoc.CreateElement("y")
                    lXMLBind.AppendChild(lRIElement)

                    lXMLBind = lRIElement

                    ' A plain row dimension gets an explicit tuple whose member name is the
                    ' literal SUMME.
                    If Not Me.CellContext.RowDimension.IsStructure Then

                        lRIAxisTuple = lRIDoc.CreateElement("axistuple")
                        lXMLBind.AppendChild(lRIAxisTuple)

                        lRIAxisTupleElement = lRIDoc.CreateElement("axistupleelement")
                        lRIAxisTupleElement.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                        lRIAxisTupleElement.SetAttribute("characmembername", "SUMME")
                        lRIAxisTuple.AppendChild(lRIAxisTupleElement)
                    Else
                        ' A structure aggregates over the block query's first row dimension and
                        ' needs MemberX for the structure member.
                        lHierDimension = Me.GetCorrespondingBlock.Query.RowDimensions.Item(1)
                        lRIElement = lRIDoc.CreateElement("currentstructaggregate")
                        lRIElement.SetAttribute("aggcharacname", lHierDimension.InfoObject)
                        lRIElement.SetAttribute("structcharacname", Me.CellContext.RowDimension.InfoObject)
                        lRIElement.SetAttribute("structcharacmembername", Me.CellContext.MemberX.Member)
                        lXMLBind.AppendChild(lRIElement)
                    End If

                End If
            End If
        End If

        lRIDoc = Nothing

    End Sub

    ''' <summary>
    ''' Writes a keyfigure element with an x tuple for the column key figure and a y selector for
    ''' the row. isAggregate chooses between the current row and an aggregate; GenerateBindXML calls
    ''' it with False for data cells and True for sum cells.
    ''' </summary>
    Private Sub GenerateKeyFigureXML(ByVal iXMLBind As XmlElement, ByVal isAggregate As Boolean)

        Dim lRIDoc As XmlDocument = RDReportCommon.RIXMLDocument
        Dim lRIAxisTupleElement As XmlElement
        Dim lRIAxisTuple As XmlElement
        Dim lKeyFigure As XmlElement

        lKeyFigure = lRIDoc.CreateElement("keyfigure")
        lKeyFigure.SetAttribute("dataprovider", Me.CellContext.QueryID)
        iXMLBind.AppendChild(lKeyFigure)

        lRIAxisTuple = lRIDoc.CreateElement("x")
        lKeyFigure.AppendChild(lRIAxisTuple)

        Dim lRIAxisTupleElement1 As XmlElement = lRIDoc.CreateElement("axistuple")
        lRIAxisTuple.AppendChild(lRIAxisTupleElement1)

        lRIAxisTupleElement = lRIDoc.CreateElement("axistupleelement")
        ' The first column dimension is cast to RDDimension, so ColDimensions must be non-empty
        ' and its first entry a dimension, or an InvalidCastException follows; the member name is
        ' added only when a first RDMember exists.
        lRIAxisTupleElement.SetAttribute("characname", CType(Me.CellContext.ColDimensions(1), RDDimension).InfoObject)
        If Me.CellContext.Members.Count > 0 AndAlso TypeOf Me.CellContext.Members(1) Is RDMember Then
            lRIAxisTupleElement.SetAttribute("characmembername", CType(Me.CellContext.Members(1), RDMember).Member)
        End If
        lRIAxisTupleElement1.AppendChild(lRIAxisTupleElement)

        lRIAxisTuple = lRIDoc.CreateElement("y")
        lKeyFigure.AppendChild(lRIAxisTuple)

        ' Without a row dimension the y element stays empty, leaving the key figure bound by its
        ' column alone.
        If Not Me.CellContext.RowDimension Is Nothing Then

            If Not isAggregate Then

                ' output != current !!!

                Dim lquery As RDQuery = RDReportCommon.QueryCollection.Item(Me.CellContext.QueryID)

                ' Same three-way rule as the DimensionY case of GenerateBindXML, with the query
                ' looked up through QueryCollection.Item: current for a plain dimension or for a
                ' key figure dimension among several row dimensions, an explicit tuple otherwise.
                If Not Me.CellContext.RowDimension.ContainsKeyfigure _
               And Not (lquery.RowDimensions.Count = 1 And Me.CellContext.RowDimension.IsStructure) Then
                    ' of single value only, with CustomerOrg_Unit, CustomerOrg_Unit[TEXT]

                    lRIAxisTupleElement = lRIDoc.CreateElement("current")
                    lRIAxisTuple.AppendChild(lRIAxisTupleElement)

                ElseIf Me.CellContext.RowDimension.ContainsKeyfigure And lquery.RowDimensions.Count > 1 Then
                    'cKYMA_PD
                    '[0MATERIAL].[0DEBITOR]
                    '[0DEBITOR].[cKYMA_PD]

                    lRIAxisTupleElement = lRIDoc.CreateElement("current")
                    lRIAxisTuple.AppendChild(lRIAxisTupleElement)

                Else

                    Dim lRIRowTuple As XmlElement = lRIDoc.CreateElement("axistuple")
                    lRIAxisTuple.AppendChild(lRIRowTuple)

                    lRIAxisTupleElement1 = lRIDoc.CreateElement("axistupleelement")
                    lRIRowTuple.AppendChild(lRIAxisTupleElement1)
                    lRIAxisTupleElement1.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                    If Not Me.CellContext.MemberX Is Nothing Then
                        lRIAxisTupleElement1.SetAttribute("characmembername", Me.CellContext.MemberX.Member)
                    Else
                        lRIAxisTupleElement1.SetAttribute("characmembername", Me.CellContext.RowDimension.InfoObject)
                    End If

                End If

            Else ' is aggregate

                ' Aggregates without MemberX: above level 0 the current row's aggregate, at level
                ' 0 a tuple with the literal member SUMME.
                If Me.CellContext.MemberX Is Nothing Then
                    If Me.Level > 0 Then
                        lRIAxisTupleElement = lRIDoc.CreateElement("currentaggregate")
                        lRIAxisTupleElement.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                        lRIAxisTuple.AppendChild(lRIAxisTupleElement)
                    Else
                        lRIAxisTupleElement = lRIDoc.CreateElement("axistuple")
                        lRIAxisTuple.AppendChild(lRIAxisTupleElement)
                        lRIAxisTupleElement1 = lRIDoc.CreateElement("axistupleelement")
                        lRIAxisTupleElement1.SetAttribute("characname", Me.CellContext.RowDimension.InfoObject)
                        lRIAxisTupleElement1.SetAttribute("characmembername", "SUMME")

                        lRIAxisTupleElement.AppendChild(lRIAxisTupleElement1)

                    End If

                Else
                    ' With MemberX, the row dimension is the aggregation characteristic and
                    ' MemberX's own dimension names the structure.
                    lRIAxisTupleElement = lRIDoc.CreateElement("currentstructaggregate")
                    lRIAxisTupleElement.SetAttribute("aggcharacname", Me.CellContext.RowDimension.InfoObject)
                    lRIAxisTupleElement.SetAttribute("structcharacname", Me.CellContext.MemberX.Dimension.InfoObject)
                    lRIAxisTupleElement.SetAttribute("structcharacmembername", Me.CellContext.MemberX.Member)
                    lRIAxisTuple.AppendChild(lRIAxisTupleElement)
                End If

            End If
        End If

        lRIDoc = Nothing

    End Sub

    ''' <summary>
    ''' Fills the bind element by component type: BWField delegates to GenerateBindXML; CustomText
    ''' writes static text, whitespace runs or a language-text reference; text, filter and variable
    ''' elements write their server-filled elements; report fields write page elements. Image, chart
    ''' and expander types have no case and leave the bind untouched.
    ''' </summary>
    Private Sub GenerateFieldXML(ByVal iFieldType As eComponentType, ByRef eXmlBind As XmlElement, ByVal iVersion As RDReportCommon.RIVersion)

        Dim lRIElement, lRIAttrib As XmlElement

        Select Case iFieldType

            Case eComponentType.BWField
                'make RI_Xml
                Call GenerateBindXML(eXmlBind)

            Case eComponentType.CustomText

                If iVersion = RDReportCommon.RIVersion.V1_0 Then
                    ' obsolete!
                    If Me.DisplayString.Trim = "" Then
                        ' what is a handling for only whitespace?
                        lRIAttrib = RDReportCommon.RIXMLDocument.CreateElement("whitespace")
                        ' Version 1.0 output only: a blank display text becomes one whitespace
                        ' element counting its characters, so "   " gives times="3" and an empty
                        ' text gives times="0".
                        lRIAttrib.SetAttribute("times", "" & Me.DisplayString.Length)
                        eXmlBind.AppendChild(lRIAttrib)
                    Else
                        'RI only accepts only staticfield
                        lRIElement = RDReportCommon.RIXMLDocument.CreateElement("statictext")
                        lRIElement.InnerText = Me.DisplayString
                        eXmlBind.AppendChild(lRIElement)
                    End If
                    ' **************
                Else
                    ' spaces ' HANDLING !

                    Select Case Me.CustomTextType

                        Case eCustomTextType.CustomText

                            ' Later versions split the text into alternating runs: "Total  sum"
                            ' becomes statictext "Total", whitespace times="2" and statictext
                            ' "sum". Only the space character counts as whitespace, so tabs stay
                            ' inside text runs, and an empty display text leaves the bind empty.
                            Dim lDisplaystring As String = Me.DisplayString

                            Dim lSubstring As String
                            Dim lIsWhiteSpace As Boolean
                            Do While Len(lDisplaystring) > 0

                                lSubstring = GetSubStringOfSpacesOrNonSpaces(lDisplaystring, lIsWhiteSpace)

                                If lIsWhiteSpace Then
                                    lRIAttrib = RDReportCommon.RIXMLDocument.CreateElement("whitespace")
                                    lRIAttrib.SetAttribute("times", "" & Len(lSubstring))
                                    eXmlBind.AppendChild(lRIAttrib)

                                Else
                                    lRIElement = RDReportCommon.RIXMLDocument.CreateElement("statictext")
                                    lRIElement.InnerText = lSubstring
                                    eXmlBind.AppendChild(lRIElement)

                                End If
                                ' Drops the run just emitted; each pass removes at least one
                                ' character, so the loop ends.
                                lDisplaystring = Right(lDisplaystring, Len(lDisplaystring) - Len(lSubstring))

                            Loop

                        Case eCustomTextType.ProgramText

                            lRIElement = RDReportCommon.RIXMLDocument.CreateElement("statictext")

                            Dim lCustomXMLDoc As New BExXMLDoc
                            Try
                                ' ReportName and Key are placed between double quotes as they are,
                                ' so they must not contain characters that break the attribute,
                                ' such as a double quote or an ampersand. A parse failure is
                                ' logged.
                                lCustomXMLDoc.LoadXml("<bi:fragment xmlns:bi=" & Chr(34) & "http://xml.sap.com/2005/01/bi/wad/bisp" & Chr(34) & " >" & _
                                                               "<bi:text program=" & Chr(34) & Me.pLangTextABAPReport.ReportName & Chr(34) & _
                                                                " key=" & Chr(34) & Me.pLangTextABAPReport.Key & Chr(34) & " />" & _
                                                               "</bi:fragment>")
                            Catch ex As Exception
                                Log.Trace.Exception(ex, Nothing)
                            End Try

                            ' The first child is the wrapper element; only its inner XML, the
                            ' namespaced text element, is copied into the static text, so the
                            ' wrapper itself never reaches the output.
                            Dim lCustomXMLInnerXml As String = lCustomXMLDoc.FirstChild.InnerXml.ToString
                            lRIElement.InnerXml = lCustomXMLInnerXml

                            eXmlBind.AppendChild(lRIElement)
                        Case eCustomTextType.BExText
                            lRIElement = RDReportCommon.RIXMLDocument.CreateElement("statictext")

                            Dim lCustomXMLDoc As New BExXMLDoc
                            Try
                                ' Same wrapping as for program texts, with the BEx key as the only
                                ' attribute.
                                lCustomXMLDoc.LoadXml("<bi:fragment xmlns:bi=" & Chr(34) & "http://xml.sap.com/2005/01/bi/wad/bisp" & Chr(34) & " ><bi:text bextextkey=" & Chr(34) & Me.pLangTextCentral.Key & Chr(34) & " /></bi:fragment>")
                            Catch ex As Exception
                                Log.Trace.Exception(ex, Nothing)
                            End Try

                            Dim lCustomXMLInnerXml As String = lCustomXMLDoc.FirstChild.InnerXml.ToString
                            lRIElement.InnerXml = lCustomXMLInnerXml

                            eXmlBind.AppendChild(lRIElement)

                        Case eCustomTextType.ReportText
                            lRIElement = RDReportCommon.RIXMLDocument.CreateElement("statictext")
                            lRIElement.InnerText = "not implemented"
                        Case Else
                            Log.Trace.Fail("not supported", "")
                    End Select


                End If
            Case eComponentType.TextElement
                'standard texts which are filled in from server
                Dim lTextElement As XmlElement
                lTextElement = RDReportCommon.RIXMLDocument.CreateElement("textelement")
                '<bi:textelement name="author" dataprovider="1"/>

                If Me.CellContext.QueryID > 0 Then
                    ' A QueryID not above 0 falls back to data provider "1"; the filter and
                    ' variable branches below use the same rule.
                    lTextElement.SetAttribute("dataprovider", Me.CellContext.QueryID)
                Else
                    lTextElement.SetAttribute("dataprovider", "1")
                End If

                lTextElement.SetAttribute("name", Me.TextElementType.ToString)

                eXmlBind.AppendChild(lTextElement)

            Case eComponentType.FilterElement
                Dim lFilterTextElement As XmlElement


                lFilterTextElement = RDReportCommon.RIXMLDocument.CreateElement("filtertextelement")

                If Me.CellContext.QueryID > 0 Then
                    lFilterTextElement.SetAttribute("dataprovider", Me.CellContext.QueryID)
                Else
                    lFilterTextElement.SetAttribute("dataprovider", "1")
                End If

                ' Name holds the InfoObject set by CreateFilterElement; the filter type is always
                ' effectiveselection.
                lFilterTextElement.SetAttribute("characname", Me.Name)
                lFilterTextElement.SetAttribute("filtertype", "effectiveselection")

                eXmlBind.AppendChild(lFilterTextElement)

            Case eComponentType.VariableElement
                Dim lVariableTextElement As XmlElement

                lVariableTextElement = RDReportCommon.RIXMLDocument.CreateElement("variabletextelement")

                If Me.CellContext.QueryID > 0 Then
                    lVariableTextElement.SetAttribute("dataprovider", Me.CellContext.QueryID)
                Else
                    lVariableTextElement.SetAttribute("dataprovider", "1")
                End If

                ' Name holds the variable's technical name set by CreateVariableElement, and the
                ' type requested is always value.
                lVariableTextElement.SetAttribute("name", Me.Name)
                lVariableTextElement.SetAttribute("type", "value")

                eXmlBind.AppendChild(lVariableTextElement)

            Case eComponentType.ReportField
                Dim lReportField As XmlElement
                Select Case ReportFieldType
                    Case eReportFieldType.PageNumber
                        lReportField = RDReportCommon.RIXMLDocument.CreateElement("pagenumber")
                    Case eReportFieldType.TotalPageCount
                        lReportField = RDReportCommon.RIXMLDocument.CreateElement("totalpagecount")
                    Case Else
                        Log.Trace.Fail("unsupported ", "")
                        lReportField = Nothing
                End Select
                ' Report fields are the only elements appended here without any data provider.
                eXmlBind.AppendChild(lReportField)
        End Select

    End Sub

    Private Function MapPresentationToRIXML(ByVal iPresentation As RDPresentation) As XmlElement
        ' The type starts as text, so an unknown presentation, after the debug stop, is written as
        ' text.
        Dim lPresentationName As String = "text"
        Dim lRIPresentation As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("presentation")
        Select Case iPresentation.Type
            Case RDPresentation.ePresentation.DISPLAY_KEY
                lPresentationName = "displaykey"
            Case RDPresentation.ePresentation.DISPLAY_KEY_MIXED_COMPOUNDMENT
                lPresentationName = "displaykeymixedcompoundment"
            Case RDPresentation.ePresentation.DISPLAY_KEY_NOT_COMPOUND
                lPresentationName = "keynotcompound"
            Case RDPresentation.ePresentation.TEXT
                lPresentationName = "text"
            Case RDPresentation.ePresentation.SHORT_TEXT
                lPresentationName = "shorttext"
            Case RDPresentation.ePresentation.MIDDLE_TEXT
                lPresentationName = "middletext"
            Case RDPresentation.ePresentation.LONG_TEXT
                lPresentationName = "longtext"
            Case RDPresentation.ePresentation.CUSTOM
                lPresentationName = "custom"
            Case Else
                Log.Debug.StopHere("unknown Presentation")
        End Select

        lRIPresentation.SetAttribute("type", lPresentationName)
        ' Only CUSTOM carries a value attribute, holding the presentation's Name.
        If iPresentation.Type = RDPresentation.ePresentation.CUSTOM Then
            lRIPresentation.SetAttribute("value", iPresentation.Name)
        End If

        Return lRIPresentation

    End Function


#End Region

#Region "serialization&deserialization"
    ''' <summary>
    ''' Builds the saved form: a Component element with the base data, the raw display text, any
    ''' chart XML and the type name, then type-specific nodes. Deserialize reads exactly these node
    ''' names, and Clone and Copy depend on the round trip.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim lRootNode As XmlElement, _
                lNewNode As XmlElement
            Dim lTChartXML As XmlElement

            lRootNode = RDReportCommon.SerializeXMLDocument.CreateElement("Component")
            SerializeBase(lRootNode)

            ' general properties
            lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("DisplayString")
            ' Whitespace-only text can be dropped when XML is loaded without preserving
            ' whitespace, so a blank display text also records its length: "   " gets spaces="3",
            ' which Deserialize turns back into three spaces.
            If pDisplaystring.Trim = "" Then
                ' what is a handling for only whitespace?
                lNewNode.SetAttribute("spaces", "" & pDisplaystring.Length)
            End If
            lNewNode.InnerText = pDisplaystring
            lRootNode.AppendChild(lNewNode)

            ' Charts store their customizing XML as child markup of a ChartXML node.
            If Not Me.pChartXML Is Nothing Then
                lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("ChartXML")
                lNewNode.InnerXml = Me.pChartXML
                lRootNode.AppendChild(lNewNode)
            End If


            lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("ComponentType")
            lNewNode.SetAttribute("Name", Me.pComponentType.ToString)

            'if there is a context than this type should be the image
            If Me.pComponentType = eComponentType.ExpanderImage Then
                ' The Name attribute keeps the real type, but the inner text, the only part
                ' Deserialize reads, says Image for an expander; Deserialize turns it back into
                ' ExpanderImage because a context node is present.
                lNewNode.InnerText = eComponentType.Image.ToString
            Else
                lNewNode.InnerText = Me.pComponentType.ToString
            End If
            lRootNode.AppendChild(lNewNode)

            ' specific properties 
            Select Case Me.pComponentType

                Case eComponentType.BWField, _
                        eComponentType.FilterElement, _
                        eComponentType.VariableElement

                    ' Field, filter and variable components save their context when they have one.
                    If Not Me.pCellContext Is Nothing Then
                        lRootNode.AppendChild(Me.pCellContext.GetSerializedNode())
                    End If

                    ' Written only for versions 24 and 25; And binds tighter than AndAlso, so
                    ' CellContext is read only inside that range and must then be set.
                    If RDReportCommon.Version >= 24 And RDReportCommon.Version < 26 AndAlso Me.CellContext.Presentation IsNot Nothing Then

                        lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Presentation")
                        lNewNode.InnerText = Me.CellContext.Presentation.Type.ToString
                        lRootNode.AppendChild(lNewNode)
                    End If

                    ' Only the invalid state is written; on load a missing attribute means valid
                    ' unless the display text begins with DELETE_.
                    If Me.isValid = False Then
                        lRootNode.SetAttribute("isValid", "false")
                    End If

                Case eComponentType.TextElement
                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("TextElementType")
                    lNewNode.InnerText = Me.pTextElementType.ToString
                    lRootNode.AppendChild(lNewNode)

                    ' nur als kopie für den filter!

                    If Not Me.pCellContext Is Nothing Then
                        ' Text elements save their context too when one is present.
                        lRootNode.AppendChild(Me.pCellContext.GetSerializedNode())
                    End If

                Case eComponentType.ReportField
                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("ReportFieldType")
                    lNewNode.InnerText = Me.pReportFieldType.ToString
                    lRootNode.AppendChild(lNewNode)
                Case eComponentType.ExpanderImage, _
                     eComponentType.BWChart

                    ' An expander must have a context, which is saved; a chart saves its context
                    ' when present.
                    If Me.Type = eComponentType.ExpanderImage Then
                        'depracted

                        Log.Trace.Assert(Not Me.CellContext Is Nothing, "No information provided")
                        lRootNode.AppendChild(Me.pCellContext.GetSerializedNode())
                    ElseIf Me.Type = eComponentType.BWChart Then
                        'This part is for charts
                        If Not Me.CellContext Is Nothing Then
                            lRootNode.AppendChild(Me.CellContext.GetSerializedNode())
                        End If
                        ' The chart flags are saved only when the backend check passes; on load
                        ' each missing flag keeps its field default.
                        If Info.Backend.isEHPMinSP("70118") Then
                            lTChartXML = RDReportCommon.SerializeXMLDocument.CreateElement("ContextsensitiveChart")
                            lTChartXML.InnerText = Me.pGrpLvlChart.ToString
                            lRootNode.AppendChild(lTChartXML)

                            lTChartXML = RDReportCommon.SerializeXMLDocument.CreateElement("SwapAxes")
                            lTChartXML.InnerText = Me.pSwapAxes.ToString
                            lRootNode.AppendChild(lTChartXML)

                            lTChartXML = RDReportCommon.SerializeXMLDocument.CreateElement("ResultVisible")
                            lTChartXML.InnerText = Me.pResultVisible.ToString
                            lRootNode.AppendChild(lTChartXML)

                            lTChartXML = RDReportCommon.SerializeXMLDocument.CreateElement("ShowExceptions")
                            lTChartXML.InnerText = Me.ShowExceptions.ToString
                            lRootNode.AppendChild(lTChartXML)

                            lTChartXML = RDReportCommon.SerializeXMLDocument.CreateElement("ShowHierNodes")
                            lTChartXML.InnerText = Me.pShowExpHierNodes.ToString
                            lRootNode.AppendChild(lTChartXML)
                        End If
                    Else
                        Log.Debug.Fail("not supported", "")
                    End If

                    ' Expanders and charts share this tail: Link, Width, Height and KeepRatio.
                    ' Deserialize reads Height and Width unconditionally for charts.
                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Link")
                    lNewNode.InnerText = Me.pLink
                    lRootNode.AppendChild(lNewNode)

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Width")
                    lNewNode.InnerText = Me.ImageWidth.ToString
                    lRootNode.AppendChild(lNewNode)

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Height")
                    lNewNode.InnerText = Me.pImageHeight.ToString
                    lRootNode.AppendChild(lNewNode)


                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("KeepRatio")
                    lNewNode.InnerText = Me.pKeepRatio.ToString
                    lRootNode.AppendChild(lNewNode)

                Case eComponentType.Image


                    ' A plain image must have no context; one with a context is the expander case
                    ' above.
                    Log.Trace.Assert(Me.CellContext Is Nothing, "No information provided")
                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Link")
                    lNewNode.InnerText = Me.pLink
                    lRootNode.AppendChild(lNewNode)

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Width")
                    lNewNode.InnerText = Me.ImageWidth.ToString
                    lRootNode.AppendChild(lNewNode)

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Height")
                    lNewNode.InnerText = Me.pImageHeight.ToString
                    lRootNode.AppendChild(lNewNode)

                    ' The type is saved but not read back: Deserialize recomputes it through
                    ' ReloadImageFromMime.
                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
                    lNewNode.InnerText = Me.pImageType.ToString
                    lRootNode.AppendChild(lNewNode)

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("KeepRatio")
                    lNewNode.InnerText = Me.pKeepRatio.ToString
                    lRootNode.AppendChild(lNewNode)



                Case eComponentType.CustomText

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("CustomTextType")
                    lNewNode.InnerText = Me.CustomTextType.ToString
                    lRootNode.AppendChild(lNewNode)

                    lNewNode = RDReportCommon.SerializeXMLDocument.CreateElement("CustomTextDetails")
                    ' Details are written for ReportText, BExText and ProgramText only; a plain
                    ' custom text gets no details node, and on load its key strings are cleared.
                    Select Case Me.CustomTextType
                        Case eCustomTextType.ReportText
                            lNewNode.SetAttribute("LocalKey", Me.LangTextLocal.Key)
                            lRootNode.AppendChild(lNewNode)

                        Case eCustomTextType.BExText
                            lNewNode.SetAttribute("BExKey", Me.LangTextCentral.Key)
                            lRootNode.AppendChild(lNewNode)

                        Case eCustomTextType.ProgramText
                            lNewNode.SetAttribute("ProgramName", Me.LangTextABAPReport.ReportName)
                            lNewNode.SetAttribute("ProgramKey", Me.LangTextABAPReport.Key)
                            lRootNode.AppendChild(lNewNode)
                    End Select


                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select
            Return lRootNode
        End Get
    End Property

    ''' <summary>
    ''' Restores a component from GetSerializedNode output: base data first, then display text, type
    ''' and chart XML, then type-specific parts. The DisplayString and ComponentType nodes must
    ''' exist, since they are read without a check.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)


        ' this is the version dependent process
        ' Version 1.0: query, fix text field, expander
        ' Version 1.1(?): sequence of query texts; expander
        ' Version 2.x: mime-repository texts; number of expanders

        ' general properties
        DeserializeBase(iNode, iClone)

        Dim lDisplayName As String
        ' A spaces attribute means the text was blank and is rebuilt from its count.
        If iNode.SelectSingleNode("DisplayString").Attributes.GetNamedItem("spaces") Is Nothing = False Then
            ' what is a handling for only whitespace? ==> restore it to original state
            lDisplayName = ""
            ' For example spaces="3" yields three spaces, and spaces="0" yields an empty string.
            For i As Integer = 1 To Integer.Parse(iNode.SelectSingleNode("DisplayString").Attributes.GetNamedItem("spaces").Value)
                lDisplayName = lDisplayName & " "
            Next
            pDisplaystring = lDisplayName
        Else
            Me.pDisplaystring = iNode.SelectSingleNode("DisplayString").InnerText
        End If


        Dim lChartType As String = iNode.SelectSingleNode("ComponentType").InnerText
        ' Enum.IsDefined with a name is case-sensitive, so a stored "bwfield" is rejected; an
        ' unknown name leaves the type unchanged, 0 on a fresh component, and the type branches
        ' below fall to Case Else.
        If [Enum].IsDefined(GetType(eComponentType), lChartType) Then
            Me.pComponentType = [Enum].Parse(GetType(eComponentType), lChartType)
        Else
            Log.Debug.Fail("undefined Component Type: " & lChartType, "")
        End If


        If Not iNode.SelectSingleNode("ChartXML") Is Nothing Then
            ' Reads the inner XML of the ChartXML node's first child; the chart branch below reads
            ' the node's own InnerXml, which wins for charts. Stored "<a><b/></a>" gives "<b/>"
            ' here and "<a><b/></a>" again there.
            Me.pChartXML = iNode.SelectSingleNode("ChartXML").FirstChild.InnerXml
        End If

        ' specific properties
        Select Case Me.pComponentType

            Case eComponentType.BWField, eComponentType.FilterElement, eComponentType.VariableElement
                ' result set context


                Me.pCellContext = New RDResultSetContext
                ' A fresh context is created even when no ResultSetContext node exists, so
                ' CellContext is never Nothing after loading these types.
                If Not iNode.SelectSingleNode("ResultSetContext") Is Nothing Then
                    Me.pCellContext.Deserialize(CType(iNode.SelectSingleNode("ResultSetContext"), XmlElement))
                End If

                ' Files older than version 26 store the presentation outside the context; a known
                ' name replaces the context's presentation.
                If RDReportCommon.Version < 26 Then
                    If Not iNode.SelectSingleNode("Presentation") Is Nothing Then
                        lChartType = iNode.SelectSingleNode("Presentation").InnerText
                        If [Enum].IsDefined(GetType(RDPresentation.ePresentation), lChartType) Then
                            Me.CellContext.Presentation = New RDPresentation(CType([Enum].Parse(GetType(RDPresentation.ePresentation), lChartType), RDPresentation.ePresentation))
                        Else
                            Log.Debug.Fail("undefined Component Type: " & lChartType, "")
                        End If
                    End If
                End If
                ' Runs only when a context was actually loaded, since the repair reads its type
                ' and presentation.
                If Not iNode.SelectSingleNode("ResultSetContext") Is Nothing Then
                    RepairCharactAttributeHeaderTexts()
                End If

                ' Validity comes from the isValid attribute; otherwise a display text starting
                ' with DELETE_ marks an invalid field, and anything else is valid.
                If iNode.GetAttribute("isValid") = "false" Then
                    Me.isValid = False
                ElseIf Me.DisplayString.StartsWith("DELETE_") Then
                    ' "legacy" handling
                    Me.isValid = False
                Else
                    Me.isValid = True
                End If

            Case eComponentType.TextElement
                ' result set context
                Me.pCellContext = New RDResultSetContext
                ' The text element type is optional in the node; a missing or unknown name keeps
                ' the current value.
                If Not iNode.SelectSingleNode("TextElementType") Is Nothing Then
                    lChartType = iNode.SelectSingleNode("TextElementType").InnerText
                    If [Enum].IsDefined(GetType(eTextElementType), lChartType) Then
                        Me.pTextElementType = [Enum].Parse(GetType(eTextElementType), lChartType)
                    Else
                        Log.Debug.Fail("undefined TextElementType: " & lChartType, "")
                    End If
                End If
                If Not iNode.SelectSingleNode("ResultSetContext") Is Nothing Then
                    Me.pCellContext.Deserialize(CType(iNode.SelectSingleNode("ResultSetContext"), XmlElement))
                End If

            Case eComponentType.CustomText
                ' Custom texts are registered in CommonComponents as soon as they load.
                RDReportCommon.CommonComponents_Add(Me.Guid, Me)
                ' A missing or unknown text type falls back to CustomText.
                If Not iNode.SelectSingleNode("CustomTextType") Is Nothing Then
                    lChartType = iNode.SelectSingleNode("CustomTextType").InnerText
                    If [Enum].IsDefined(GetType(eCustomTextType), lChartType) Then
                        Me.CustomTextType = [Enum].Parse(GetType(eCustomTextType), lChartType)
                    Else
                        Me.CustomTextType = eCustomTextType.CustomText
                    End If
                Else
                    Me.CustomTextType = eCustomTextType.CustomText
                End If

                ' Every key attribute present is copied both into its mirror string and into the
                ' language-text structure that output reads.
                If Not iNode.SelectSingleNode("CustomTextDetails") Is Nothing Then
                    Dim lCustomTextNode As XmlNode = iNode.SelectSingleNode("CustomTextDetails")
                    If lCustomTextNode.Attributes.GetNamedItem("ProgramName") Is Nothing = False Then
                        Me.CustomText_ProgramName = lCustomTextNode.Attributes.GetNamedItem("ProgramName").Value
                        Me.pLangTextABAPReport.ReportName = CustomText_ProgramName
                    End If
                    If lCustomTextNode.Attributes.GetNamedItem("ProgramKey") Is Nothing = False Then
                        Me.CustomText_ProgramKey = lCustomTextNode.Attributes.GetNamedItem("ProgramKey").Value
                        Me.pLangTextABAPReport.Key = CustomText_ProgramKey
                    End If
                    If lCustomTextNode.Attributes.GetNamedItem("BExKey") Is Nothing = False Then
                        Me.CustomText_BExKey = lCustomTextNode.Attributes.GetNamedItem("BExKey").Value
                        Me.pLangTextCentral.Key = CustomText_BExKey
                    End If
                    ' The type-specific pass sets the text of the chosen structure from the loaded
                    ' display text.
                    Select Case Me.CustomTextType
                        Case eCustomTextType.ReportText
                            If lCustomTextNode.Attributes.GetNamedItem("LocalKey") Is Nothing = False Then
                                pLangTextLocal.Key = lCustomTextNode.Attributes.GetNamedItem("LocalKey").Value
                            Else
                                Log.Debug.Fail("Load XML: Node 'LocalKey' missing", "")
                            End If
                            Me.pLangTextLocal.Text = Me.DisplayString
                        Case eCustomTextType.BExText
                            ' BExText details are expected to carry BExKey, as GetSerializedNode
                            ' writes them; the attribute is read here without a check.
                            Me.pLangTextCentral.Key = lCustomTextNode.Attributes.GetNamedItem("BExKey").Value
                            Me.pLangTextCentral.Text = Me.DisplayString
                        Case eCustomTextType.ProgramText
                            If lCustomTextNode.Attributes.GetNamedItem("ProgramName") Is Nothing = False Then
                                Me.pLangTextABAPReport.ReportName = lCustomTextNode.Attributes.GetNamedItem("ProgramName").Value
                            Else
                                Log.Debug.Fail("Load XML: Node 'ProgramName' missing", "")
                            End If
                            If lCustomTextNode.Attributes.GetNamedItem("ProgramKey") Is Nothing = False Then
                                Me.pLangTextABAPReport.Key = lCustomTextNode.Attributes.GetNamedItem("ProgramKey").Value
                            Else
                                Log.Debug.Fail("Load XML: Node 'ProgramKey' missing", "")
                            End If
                            Me.pLangTextABAPReport.Text = Me.DisplayString
                    End Select
                Else
                    ' Without details, only the mirror strings are cleared; the structures keep
                    ' their defaults.
                    Me.CustomText_ProgramName = ""
                    Me.CustomText_ProgramKey = ""
                    Me.CustomText_BExKey = ""
                End If

            Case eComponentType.ReportField
                'result set context
                Me.pCellContext = Nothing
                ' Report fields load without a context and are not added to ReportFields here;
                ' CreateReportField does that for new fields.
                If Not iNode.SelectSingleNode("ReportFieldType") Is Nothing Then
                    lChartType = iNode.SelectSingleNode("ReportFieldType").InnerText
                    If [Enum].IsDefined(GetType(eReportFieldType), lChartType) Then
                        Me.pReportFieldType = [Enum].Parse(GetType(eReportFieldType), lChartType)
                    Else
                        Log.Debug.Fail("undefined ReportFieldType: " & lChartType, "")
                    End If
                Else
                    Log.Trace.Fail("Error when deserializing Report Field", "")
                End If


            ' GetSerializedNode never writes ExpanderImage as the type text, so this branch only
            ' logs.
            Case eComponentType.ExpanderImage
                'NOT ALLOWED 
                Log.Trace.Fail("not allowed due to compatibility with SP 9", "")
            Case eComponentType.Image, eComponentType.BWChart
                Select Case pComponentType
                    Case eComponentType.BWChart
                        ' Charts are registered in CommonComponents and shown with the chart icon,
                        ' since no rendered image exists in the designer.
                        RDReportCommon.CommonComponents_Add(Me.Guid, Me)
                        Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.chart)
                        ' Height and Width nodes are required and must hold integers that CInt can
                        ' convert.
                        Me.ImageHeight = CInt(iNode.SelectSingleNode("Height").InnerText)
                        Me.ImageWidth = CInt(iNode.SelectSingleNode("Width").InnerText)
                        If Not iNode.SelectSingleNode("ResultSetContext") Is Nothing Then
                            Me.pCellContext = New RDResultSetContext
                            Me.pCellContext.Deserialize(CType(iNode.SelectSingleNode("ResultSetContext"), XmlElement))
                        End If
                        If Not iNode.SelectSingleNode("ChartXML") Is Nothing Then
                            Me.pChartXML = iNode.SelectSingleNode("ChartXML").InnerXml
                        End If
                        If Not iNode.SelectSingleNode("ContextsensitiveChart") Is Nothing Then
                            ' CBool converts the "True" or "False" text that Boolean.ToString
                            ' wrote when saving.
                            Me.pGrpLvlChart = CBool(iNode.SelectSingleNode("ContextsensitiveChart").InnerText)
                        End If

                        If Not iNode.SelectSingleNode("SwapAxes") Is Nothing Then
                            Me.pSwapAxes = CBool(iNode.SelectSingleNode("SwapAxes").InnerText)
                        End If

                        If Not iNode.SelectSingleNode("ResultVisible") Is Nothing Then
                            Me.pResultVisible = CBool(iNode.SelectSingleNode("ResultVisible").InnerText)
                        End If

                        If Not iNode.SelectSingleNode("ShowExceptions") Is Nothing Then
                            Me.pShowExceptions = CBool(iNode.SelectSingleNode("ShowExceptions").InnerText)
                        End If

                        If Not iNode.SelectSingleNode("ShowHierNodes") Is Nothing Then
                            Me.pShowExpHierNodes = CBool(iNode.SelectSingleNode("ShowHierNodes").InnerText)
                        End If
                    Case eComponentType.Image

                        ' An image saved with a context is an expander: the type switches and
                        ' nothing else is loaded or registered.
                        If Not iNode.SelectSingleNode("ResultSetContext") Is Nothing Then
                            pComponentType = eComponentType.ExpanderImage


                        Else
                            RDReportCommon.CommonComponents_Add(Me.Guid, Me)

                            ' The Link setter replaces the saved display text with the name
                            ' derived from the link, and Name with it.
                            Me.Link = iNode.SelectSingleNode("Link").InnerText

                            ' The saved size goes straight into the fields; ReloadImageFromMime
                            ' runs with its defaults, which leave the size alone and show no
                            ' message.
                            Me.pImageHeight = CInt(iNode.SelectSingleNode("Height").InnerText)
                            Me.pImageWidth = CInt(iNode.SelectSingleNode("Width").InnerText)

                            ReloadImageFromMime()

                            If Not iNode.SelectSingleNode("KeepRatio") Is Nothing Then
                                Me.pKeepRatio = CBool(iNode.SelectSingleNode("KeepRatio").InnerText)
                            End If
                        End If

                    Case Else
                        Log.Trace.Fail("undefined component type", "")
                End Select

            Case Else
                Log.Debug.Fail("Case Else", "")
        End Select


    End Sub

    ''' <summary>
    ''' Only for level-0 column headers shown as key: if the characteristic's, or for attributes the
    ''' attribute's, first presentation is DISPLAY_KEY, the header switches to TEXT and the display
    ''' text follows. Any exception is logged and the component stays as loaded.
    ''' </summary>
    Private Sub RepairCharactAttributeHeaderTexts()

        Try
            If (Me.CellContext Is Nothing) = True Then
                Return
            End If
            If Me.Level = 0 AndAlso _
                            Me.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadY _
                            AndAlso Me.CellContext.Presentation.IsKey Then

                If Not Me.CellContext.IsAttribute Then

                    ' if was TEXT
                    ' check whether the characteristic display may be used
                    If RDReportCommon.cRDPresentation(Me.CellContext.RowDimension.Presentations.Item(1)).Type = RDPresentation.ePresentation.DISPLAY_KEY Then
                        ' Replace changes every occurrence, so "Material.Key" becomes
                        ' "Material.Text".
                        Me.CellContext.Presentation = New RDPresentation(RDPresentation.ePresentation.TEXT)
                        Me.DisplayString = Replace(Me.DisplayString, ".Key", ".Text")
                    End If

                Else
                    If RDReportCommon.cRDPresentation(Me.CellContext.Attribute.Presentations.Item(1)).Type = RDPresentation.ePresentation.DISPLAY_KEY Then
                        Me.CellContext.Presentation = New RDPresentation(RDPresentation.ePresentation.TEXT)
                        Me.DisplayString = Replace(Me.DisplayString, ".Key", ".Text")
                    End If
                End If
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex, "Error when repairing Characteristic / Attibute Header Texts")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the leading run of spaces or of non-spaces and reports through eIsSpace which kind
    ''' it was; "  ab" returns "  " with eIsSpace True. The input must not be empty: Right with a
    ''' length of -1 throws an ArgumentException.
    ''' </summary>
    Private Function GetSubStringOfSpacesOrNonSpaces(ByVal iSearchString As String, ByRef eIsSpace As Boolean) As String
        Dim result As String

        Dim sLeft As String = Left(iSearchString, 1)
        eIsSpace = (sLeft = " ")

        result = Right(iSearchString, Len(iSearchString) - 1)

        If eIsSpace = True Then
            ' find end of whitespaces
            Do While Len(result) > 0 And Left(result, 1) = " "
                ' Left on an empty string returns an empty string, so evaluating both sides of And
                ' at the end of the text is harmless.
                sLeft = sLeft & Left(result, 1)
                result = Right(result, Len(result) - 1)
            Loop

        Else
            ' find first whitespace
            Do While Len(result) > 0 And Not (Left(result, 1) = " ")
                sLeft = sLeft & Left(result, 1)
                result = Right(result, Len(result) - 1)
            Loop
        End If
        Return sLeft

    End Function

#End Region

#Region "context menu"

    ''' <summary>
    ''' The full context menu; getContextMenuRestricted below builds the restricted variant and
    ''' returns it.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        CreateContextMenuInternal(False)
    End Sub

    Public Function getContextMenuRestricted() As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        CreateContextMenuInternal(True)
        Return pContextMenu
    End Function

    ''' <summary>
    ''' Builds a fresh popup on every call: copy and paste, debug properties in debug mode, a
    ''' type-specific edit entry, Delete, then the formatting entries taken from a temporary format,
    ''' and finally an optional trace listener.
    ''' </summary>
    Private Sub CreateContextMenuInternal(ByVal iRestricted As Boolean)

        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu()

        pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")
        AddCopyPasteMenu()

        If RDCommon.DebugMode Then
            Dim lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(lItem)

            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If

        If pComponentType = eComponentType.CustomText Then
            Dim lItem As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lItem.Text = RDCommon.GetTextFromBW("915", "Edit Text", "", "", "", "") & "..."
            lItem.ImageList = RDCommon.GlobalImageList
            lItem.ImageIndex = 16
            ' In restricted mode the edit item gets its handler but is not added, so the
            ' restricted menu offers no text editing.
            If iRestricted Then
                AddHandler lItem.Click, AddressOf ContextMenuEditTextRestricted
            Else
                AddHandler lItem.Click, AddressOf ContextMenuEditText

                pContextMenu.ParentBarItem.Items.Add(lItem)
                pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
            End If
        ElseIf Info.Backend.isMinimumSP12 AndAlso _
                   pComponentType = eComponentType.BWChart Then
            ' Chart and image edit entries appear only at the minimum backend level; below it
            ' these types get no edit entry.
            Dim lItem As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lItem.Text = RDCommon.GetTextFromBW("917", "Edit Chart", "", "", "", "") & "..."
            lItem.ImageList = RDCommon.GlobalImageList
            lItem.ImageIndex = 440
            AddHandler lItem.Click, AddressOf ContextMenuEditChart
            pContextMenu.ParentBarItem.Items.Add(lItem)
            If RDCommon.DebugMode Then
                lItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lItem.Text = RDCommon.GetTextFromBW("000", "DEBUG: Insert Data Provider", "", "", "", "") & "..."
                AddHandler lItem.Click, AddressOf ContextMenuInsertDataProviderForChart
                pContextMenu.ParentBarItem.Items.Add(lItem)
            End If
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        ElseIf Info.Backend.isMinimumSP12 AndAlso _
                   pComponentType = eComponentType.Image Then
            Dim lItem As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            Dim lNewItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

            lItem.Text = RDCommon.GetTextFromBW("692", "Edit Image", "", "", "", "") & "..."
            lItem.ImageList = RDCommon.GlobalImageList
            lItem.ImageIndex = 226
            AddHandler lItem.Click, AddressOf ContextMenuSelectImage

            pContextMenu.ParentBarItem.Items.Add(lItem)

            If RDCommon.DebugMode Then

                lNewItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lNewItem.Text = RDCommon.GetTextFromBW("000", "DEBUG: Set Image Link", "", "", "", "") & "..."
                AddHandler lNewItem.Click, AddressOf ContextMenuSetImageLink
                pContextMenu.ParentBarItem.Items.Add(lNewItem)

                lNewItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lNewItem.Text = RDCommon.GetTextFromBW("000", "DEBUG: Set Image Type", "", "", "", "") & "..."
                AddHandler lNewItem.Click, AddressOf ContextMenuSetImageType
                pContextMenu.ParentBarItem.Items.Add(lNewItem)

            End If

            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If

        ' Every component gets a Delete entry regardless of type.
        Dim lItem5 As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lItem5.Text = RDCommon.GetTextFromBW("020", "Delete Field", "", "", "", "")
        lItem5.ImageList = RDCommon.GlobalImageList
        lItem5.ImageIndex = 10
        AddHandler lItem5.Click, AddressOf ContextMenuDeleteField
        pContextMenu.ParentBarItem.Items.Add(lItem5)

        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

        ' formating section
        Dim lFormat As New RDFormat()

        ' The temporary format joins the parent cell's cell style with this component's text
        ' style, and the owners are set so that each edit reaches the right element.
        lFormat.CellStyle = Me.Parent.ToolbarFormat(False).CellStyle

        lFormat.TextStyle = Me.ToolbarFormat(False).TextStyle
        lFormat.OwnerElement = Me

        lFormat.CellStyle.OwnerElement = Me.Parent
        lFormat.TextStyle.OwnerElement = Me

        lFormat.AddElementGuid(Me.Guid)
        lFormat.AddElementGuid(Me.Parent.Guid)
        ' Both guids are registered and the events of both styles are wired, so one menu can
        ' format the cell and the component together.
        lFormat.CellFormatIsArtificiallyAttached = True
        lFormat.OwnerElementCreatedManually = True
        lFormat.IsTemporary = True
        DirectCast(Me.Parent, RDbElement).AddEventsToCellStyle(lFormat)
        Me.AddEventsToTextStyle(lFormat)

        Dim lContextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        ' The format's default member builds a popup menu of formatting items.
        lContextMenu = lFormat(True, True, False)

        ' Moves every formatting item into this menu in its original order, always taking index 0
        ' because each removal shifts the rest down.
        While lContextMenu.ParentBarItem.Items.Count > 0
            Dim lItem6 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = lContextMenu.ParentBarItem.Items.Item(0)
            lContextMenu.ParentBarItem.Items.Remove(lItem6)

            pContextMenu.ParentBarItem.Items.Add(lItem6)
        End While

        ' The trace listener is identified by the block position, the parent's top coordinate and
        ' the parent's left coordinate joined with this component's position.
        If RDCommon.Trace.Recorder.RecordTrace Then
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "COMPONENT", Me.GetCorrespondingBlock.PositionInCollection.ToString, Me.Parent.GetCoordinates.Top.ToString, Me.Parent.GetCoordinates.Left.ToString & "\" & Me.PositionInCollection.ToString)
        End If

    End Sub

    Private Sub ContextMenuDeleteField(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The selection is cleared before the parent cell removes this component; Parent must be
        ' an RDCell for the cast.
        RDReportCommon.OnClearSelection()

        DirectCast(Me.Parent, RDCell).DeleteField(Me, True)

    End Sub

    Private Sub ContextMenuEditText(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Editing is handled by the parent cell's event, which receives this component.
        DirectCast(Me.Parent, RDCell).RaiseEventEditText(Me)

    End Sub

    Private Sub ContextMenuEditTextRestricted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Log.Trace.Fail("not implemented", "")
    End Sub

    Private Sub ContextMenuSelectImage(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim lCellChanged As Boolean = False
            Dim lResult As Boolean = Me.SelectImageFromMime(lCellChanged)
            ' Only a confirmed selection redraws: a resized cell redraws grid, tree, cell and row
            ' heights on the block, otherwise only the cell and tree for this component.
            ' Exceptions are logged.
            If lResult Then
                If lCellChanged Then
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.ComponentsTree Or RDCommon.RedrawMode.Cell Or RDCommon.RedrawMode.RowHeightChanged, Me.GetCorrespondingBlock, Nothing)
                Else
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Cell + RDCommon.RedrawMode.ComponentsTree, Me, Nothing)
                End If
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub ContextMenuEditChart(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.LaunchChartEditior()
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub ContextMenuSetImageLink(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            ' if not in unit test mode - its a bug!!!
            If Not Log.Trace.UnitTestsMode Then
                ' Meant for unit tests; outside them it raises a trace failure but still
                ' continues.
                Log.Trace.Fail("this method is only for unit tests", "")
            End If

            ' Reloads with message and size; True means the cell was resized, which needs the
            ' larger redraw on the block.
            Dim lResult As Boolean = Me.ReloadImageFromMime(True, True)
            If lResult Then
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ReportProperties Or RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.ComponentsTree Or RDCommon.RedrawMode.Cell Or RDCommon.RedrawMode.RowHeightChanged, Me.GetCorrespondingBlock, Nothing)

            Else
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ComponentsTree + RDCommon.RedrawMode.ReportProperties + RDCommon.RedrawMode.Cell, Me, Nothing)
            End If

        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub ContextMenuSetImageType(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' if not in unit test mode - its a bug!!!
            If Not Log.Trace.UnitTestsMode Then
                Log.Trace.Fail("this method is only for unit tests", "")
            End If

            ' The test input "jpeg" maps to jpg; the other accepted names match the enum.
            Dim lString As String = Log.Trace.Unit.InputString
            Select Case lString
                Case "gif"
                    Me.ImageType = eImageType.gif
                Case "jpeg"
                    Me.ImageType = eImageType.jpg
                Case "undefined"
                    Me.ImageType = eImageType.undefined
                Case Else
                    Log.Trace.Fail("NI", "")
            End Select

            ' Reassigning Link reruns the setter so the display name follows the new type: with
            ' type gif and a link ending in "/logo", the known type keeps GetImageName from
            ' returning the undefined label, and the display becomes "logo".
            Me.Link = Me.Link ' reload image & stuff

            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ReportProperties + RDCommon.RedrawMode.ComponentsTree + RDCommon.RedrawMode.Cell, Me, Nothing)

        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub ContextMenuInsertDataProviderForChart(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Me.InsertDataProviderForChart()
            ' A new data provider only changes the components tree, so only that is redrawn.
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ComponentsTree, Nothing, Nothing)
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Public Sub LaunchChartEditior()
        ' Intended for charts only; other types fail the assertion.
        Log.Trace.Assert(Me.Type = eComponentType.BWChart, "No information provided")

        Dim bfChartDialog As New RDfChartDialog

        ' Existing customizing is loaded so the dialog edits it instead of starting empty.
        If Not Me.ChartXML Is Nothing Then
            ' load existing configuration files for editing
            bfChartDialog.CustomizingXML = Me.ChartXML
        End If

        Dim mResult As MsgBoxResult = MsgBoxResult.Cancel

        mResult = bfChartDialog.Run

        ' Only OK stores the dialog's XML; the grid is redrawn afterwards even on cancel.
        If mResult = MsgBoxResult.Ok Then
            Me.ChartXML = bfChartDialog.CustomizingXML
        End If

        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, Me, Nothing)

    End Sub

#End Region

#Region "selection and performing an action"

    ''' <summary>
    ''' The coordinates are copied from the parent cell when there is one; the tree node then shows
    ''' the display text, including any Invalid prefix, and the icon chosen by type. pTreeNode must
    ''' exist.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)

        ' Screen representation only: taking parent coordinates
        If Not pParent Is Nothing Then
            pCoordinates = Me.Parent.GetCoordinates
        End If

        If Not Me.DisplayString Is Nothing Then
            pTreeNode.Text = DisplayString
        End If

        ' default...
        pTreeNode.Tag = Me

        ' Report fields use the undefined icon; a type outside the enum raises a debug failure and
        ' keeps the current icon.
        Select Case pComponentType

            Case eComponentType.BWField
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.changeableareaobject, 0, 0)

            Case eComponentType.BWChart
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.chart, 0, 0)

            Case eComponentType.Image
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.image, 0, 0)

            Case eComponentType.ExpanderImage
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.expander, 0, 0)

            Case eComponentType.CustomText
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.fixedareaobject, 0, 0)

            Case eComponentType.TextElement
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.onlinetext, 0, 0)

            Case eComponentType.FilterElement
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.properties, 0, 0)

            Case eComponentType.VariableElement
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.variables, 0, 0)


            Case eComponentType.ReportField
                RDReportCommon.SetNodeImage(pTreeNode, BExSharedImageList.BExImage.undefined, 0, 0)

            Case Else
                Log.Debug.Fail("Case Else", "")

        End Select

    End Sub


    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element

        ' The clone is created under the same parent cell.
        Dim lClone As New RDCellComponent(RDReportCommon.cRDCell(Me.Parent))
        'This function was developes for copy and paste and for all other actions 
        ' with a reportcomponent there must be a other function
        RDReportCommon.SerializeXMLDocument = New Xml.XmlDocument

        ' Clone replaces the shared SerializeXMLDocument with a new document just before this, so
        ' it must not run while a serialized tree is being built in the old one.
        Dim lnewComponent As XmlElement = Me.GetSerializedNode


        ' Deserialize is told it is cloning; custom texts, charts and images register themselves
        ' in CommonComponents again, which Copy undoes for its copy.
        lClone.Deserialize(lnewComponent, True, RDReportCommon.cRDCell(Me.Parent))


        ' Copied by hand because the flag is not part of the serialized form.
        lClone.IsCatalogField = Me.IsCatalogField


        Return lClone

    End Function


    Public Overrides Sub Delete_Children()
        ' A component's only sub-object is its context.
        Me.pCellContext = Nothing
    End Sub


    ''' <summary>
    ''' Asks the controller to insert a data provider; on success the chart gets a fresh context
    ''' holding only that QueryID, replacing any previous one. False means no provider was inserted
    ''' and the context is unchanged.
    ''' </summary>
    Public Function InsertDataProviderForChart() As Boolean
        Dim lQuery As RDQuery = RDReportCommon.Controller.RDControl.InsertDataProviderForChart()

        If Not lQuery Is Nothing Then
            Dim lContext As New RDResultSetContext()
            lContext.QueryID = lQuery.QueryID

            Me.CellContext = lContext

            Return True
        Else
            Return False
        End If

    End Function

    Public Sub SetLanguageText(ByVal iKey As String, ByVal iText As String, Optional ByVal iProgram As String = "")
        ' The display text is always replaced; the key and text are kept in the structure chosen
        ' by CustomTextType, and CustomText keeps no key at all. The CustomText_* mirrors are not
        ' updated.
        Me.DisplayString = iText

        Select Case Me.CustomTextType
            Case eCustomTextType.CustomText

            Case eCustomTextType.ReportText
                pLangTextLocal.Key = iKey
                pLangTextLocal.Text = iText
            Case eCustomTextType.BExText
                pLangTextCentral.Key = iKey
                pLangTextCentral.Text = iText
            Case eCustomTextType.ProgramText
                ' Program texts need a program name; an empty one fails the debug assertion but is
                ' still stored.
                Log.Debug.Assert(Not iProgram.Equals(""), "No information provided", "")
                pLangTextABAPReport.ReportName = iProgram
                pLangTextABAPReport.Key = iKey
                pLangTextABAPReport.Text = iText
            Case Else
                Log.Debug.Fail("not supported", "")
        End Select

    End Sub

    ''' <summary>
    ''' Brackets mark a key with no translation, so "HEADER1" becomes "[HEADER1]";
    ''' GetBExKeyFromTable recognizes this form.
    ''' </summary>
    Public Function FormatUntranslatedText(ByVal iText As String) As String
        Return "[" & iText & "]"
    End Function

    Public Function GetBExTextFromTable(ByVal iKey As String, ByRef eText As String) As Boolean


        ' When connected, the text pool is searched in order for a row with this key in the logon
        ' language, and the first match wins. Without a match or connection, eText becomes the
        ' bracketed key and the result is False.
        If com.sap.bi.et.Communication.CommunicationFactory.Connected Then
            For Each lTextRow As com.sap.bi.et.common.BExTextsServices.dtsBExTextPoolTexts.DTABEXTEXTPOOLRow In com.sap.bi.et.common.BExTextsServices.BExdlgTextpoolMaintenance.DTABEXTexts
                If lTextRow.KEY.Equals(iKey) And lTextRow.LANGU.Equals(com.sap.bi.et.Communication.CommunicationFactory.SAPConnection.BWLanguage) Then
                    eText = lTextRow.TEXT
                    Return True
                End If
            Next
        End If

        eText = FormatUntranslatedText(iKey)
        Return False

    End Function

    Public Function GetBExKeyFromTable(ByVal iText As String, ByRef iKey As String) As Boolean
        ' ok this is only for debug mode
        ' no real translation support!
        If com.sap.bi.et.Communication.CommunicationFactory.Connected Then
            ' Reverse lookup by text in the logon language, first match wins; despite its name,
            ' iKey is the output.
            For Each lTextRow As com.sap.bi.et.common.BExTextsServices.dtsBExTextPoolTexts.DTABEXTEXTPOOLRow In com.sap.bi.et.common.BExTextsServices.BExdlgTextpoolMaintenance.DTABEXTexts
                If lTextRow.TEXT.Equals(iText) And lTextRow.LANGU.Equals(com.sap.bi.et.Communication.CommunicationFactory.SAPConnection.BWLanguage) Then
                    iKey = lTextRow.KEY
                    Return True
                End If
            Next
        End If


        ' Fallback for bracketed text: "[HEADER1]" gives the key "HEADER1" and True; any other
        ' text gives an empty key and False.
        If iText.StartsWith("[") AndAlso iText.EndsWith("]") Then
            iKey = iText.Substring(1, iText.Length - 2)
            Return True
        Else
            iKey = ""
            Return False
        End If

    End Function

    Public Function SelectImageFromMime(ByRef lCellChanged As Boolean) As Boolean
        ' Below the minimum backend level nothing changes, the result is True and lCellChanged is
        ' left as the caller passed it.
        If Not Info.Backend.isMinimumSP12 Then
            'JUST DO NOTHING
            Return True
        Else
            Try
                Dim lBrowser As New BExMime.Browser
                Dim lFilters As System.Collections.Hashtable = New System.Collections.Hashtable()

                lBrowser.Path = Me.Link
                lFilters.Add("image/gif", "image/gif")
                lFilters.Add("image/jpeg", "image/jpeg")
                lBrowser.Filters = lFilters

                Dim lResult As System.Windows.Forms.DialogResult = DialogResult.Cancel
                Dim lBexMimeFile As BExMime.Services.BExMimeFile = Nothing
                ' Unit tests pass "name\width\height\YES-NO" instead of opening the browser; the
                ' fourth part is put back as the next unit-test input, and "CANCEL" ends with
                ' False.
                If Log.Trace.UnitTestsMode Then
                    Dim lPara As String = Log.Trace.Unit.InputString
                    Dim lParas() As String = lPara.Split("\"c)

                    If lPara = "CANCEL" Then
                        Return False
                    End If

                    If lParas.Length <> 4 Then
                        Throw New Exception("wrong usage!, should be 'name\width\height\YES-NO'")
                    End If

                    Log.Trace.Unit.InputString = lParas(3)


                    lBexMimeFile = New BExMime.Services.BExMimeFile
                    lBexMimeFile.Url = lParas(0)
                    lBexMimeFile.FullPath = "/sap/bw/Customer/Images/" & lParas(0)
                    lBexMimeFile.CurrentWidth = Integer.Parse(lParas(1))
                    lBexMimeFile.CurrentHeight = Integer.Parse(lParas(2))

                    ' fake image
                    lBexMimeFile.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.image)

                    lBexMimeFile.DumpImageToFile(BExFileServices.GetTempPathFN & "\tt\" & lParas(0))


                    ' The test type comes from the text after the last underscore of the name:
                    ' "logo_gif" gives "image/gif", and a name without an underscore gives
                    ' "unknown", which maps to undefined.
                    If Not lBexMimeFile.Url.LastIndexOf("_") = -1 Then
                        lBexMimeFile.Type = "image/" & lBexMimeFile.Url.Substring(lBexMimeFile.Url.LastIndexOf("_") + 1)
                    Else
                        lBexMimeFile.Type = "unknown"
                    End If

                    lResult = DialogResult.OK

                Else

                    ' Outside tests, a logon is attempted when not connected; if still not
                    ' connected, the result stays Cancel and the method returns False.
                    If Not CommunicationFactory.Connected Then
                        CommunicationFactory.LogOn(Nothing, False, BExSAPConnection.BExDebugLevel.dbgUseLogonDialog)
                    End If

                    If CommunicationFactory.Connected Then
                        lResult = lBrowser.ShowDialog

                        lBexMimeFile = lBrowser.SelectedImage
                    End If

                End If


                If lResult = DialogResult.OK Then
                    ' The type is set before Link, because the Link setter derives the display
                    ' name through ExtractImageTypeFromExtension, which uses a known type as it
                    ' is; setting Link first would judge the name by the old type.
                    Me.pImageType = Me.ExtractImageType(lBexMimeFile.Type)
                    Me.Link = "bwmimerep://" & lBexMimeFile.FullMimePath
                    Me.ImageWidth = lBexMimeFile.CurrentWidth
                    Me.ImageHeight = lBexMimeFile.CurrentHeight
                    Me.Image = lBexMimeFile.Image
                    ' Size and image are applied before the resize check, which compares the new
                    ' size with the cell. Any exception is logged and gives False.
                    CheckForCellResizeAfterImageInsertion(lCellChanged)
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Log.Trace.Exception(ex, Nothing)
                Return False
            End Try
        End If


    End Function


    ''' <summary>
    ''' Refreshes the image from the mime repository by Link. The return value is True only when
    ''' iWithSize is set and the user accepts a cell resize; a missing file shows a warning only
    ''' with iWithMessage, and the placeholder image is used whenever no real image arrives.
    ''' </summary>
    Public Function ReloadImageFromMime(Optional ByVal iWithMessage As Boolean = False, Optional ByVal iWithSize As Boolean = False) As Boolean

        ' The type is reset first so it comes from the loaded file or, failing that, from the
        ' link's ending.
        Me.pImageType = eImageType.undefined
        Dim lReturn As Boolean = False

        If Info.Backend.isMinimumSP12 Then

            Dim lBexMimeFile As BExMime.Services.BExMimeFile

            ' Unit tests with iWithMessage build a fake file from the same
            ' "name\width\height\YES-NO" input as SelectImageFromMime.
            If Log.Trace.UnitTestsMode AndAlso iWithMessage Then
                lBexMimeFile = New BExMime.Services.BExMimeFile

                Dim lPara As String = Log.Trace.Unit.InputString
                Dim lParas() As String = lPara.Split("\"c)


                If lParas.Length <> 4 Then
                    Throw New Exception("wrong usage!, should be 'name\width\height\YES-NO'")
                End If

                Log.Trace.Unit.InputString = lParas(3)


                lBexMimeFile = New BExMime.Services.BExMimeFile
                lBexMimeFile.Url = lParas(0)
                lBexMimeFile.FullPath = "/sap/bw/Customer/Images/" & lParas(0)
                lBexMimeFile.CurrentWidth = Integer.Parse(lParas(1))
                lBexMimeFile.CurrentHeight = Integer.Parse(lParas(2))

                ' fake image
                lBexMimeFile.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.image)

                lBexMimeFile.DumpImageToFile(BExFileServices.GetTempPathFN & "\tt\temp.gif")
            Else
                lBexMimeFile = BExMime.Services.GetBExMimeFile(Me.Link, Nothing)
            End If

            If Not lBexMimeFile Is Nothing Then
                If Not lBexMimeFile.Image Is Nothing Then

                    Me.Image = lBexMimeFile.Image

                    ' Bugfix also setting the width and height when loading the report!
                    If iWithSize Then
                        ' The file's size is applied only on request; Deserialize calls without it
                        ' so the saved size stays.
                        Me.ImageHeight = lBexMimeFile.CurrentHeight
                        Me.ImageWidth = lBexMimeFile.CurrentWidth

                        Dim lCellChanged As Boolean = False
                        CheckForCellResizeAfterImageInsertion(lCellChanged)
                        lReturn = lCellChanged
                    End If

                Else
                    Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.image)
                End If
                ' A file type such as image/png maps to undefined, and the final check below then
                ' tries the link's ending.
                Me.pImageType = Me.ExtractImageType(lBexMimeFile.Type)
            Else
                If iWithMessage Then
                    Message.Warning(RDCommon.GetTextFromBW("774", "Image not found", "", "", "", ""), RDCommon.GetTextFromBW("775", "Image '&1' could not be loaded. Please check the mime path.", Me.Link, "", "", ""))
                End If
                Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.image)
            End If

        Else
            ' only fake: uses only fix image of prev. sol.
            Me.Image = BExSharedImageList.Image(BExSharedImageList.BExImage.image)

        End If

        ' Below the minimum backend level this is the only source of the type.
        If Me.ImageType = eImageType.undefined Then
            Me.pImageType = Me.ExtractImageTypeFromExtension(Me.Link)
        End If
        Return lReturn
    End Function

    Private Sub CheckForCellResizeAfterImageInsertion(ByRef lCellChanged As Boolean)

        Dim lCell As RDCell = RDReportCommon.cRDCell(Me.Parent)
        Dim lCellFormat As RDFormat = lCell.VisibleFormat()
        ' The image is compared with the cell size plus padding and borders on both sides: a cell
        ' width of 100 with padding 2 and 2 and borders 1 and 1 allows 106, so a 120 wide image
        ' triggers the question. If neither size is exceeded, lCellChanged is left unchanged.
        If Me.ImageHeight > lCell.Height + lCellFormat.PaddingTop + lCellFormat.PaddingBottom + lCellFormat.CellStyle.BorderWidthTop + lCellFormat.CellStyle.BorderWidthBottom OrElse _
                Me.ImageWidth > lCell.Width + lCellFormat.PaddingLead + lCellFormat.PaddingTrail + lCellFormat.CellStyle.BorderWidthLead + lCellFormat.CellStyle.BorderWidthTrail Then

            Dim lResult1 As MsgBoxResult = Message.QuestionYesNo(RDCommon.GetTextFromBW("694", "Insert Image", "", "", "", ""), RDCommon.GetTextFromBW("695", "Image size is bigger than the cell size.", "", "", "", "") & " " & RDCommon.GetTextFromBW("696", "Do you want to resize the cell?", "", "", "", ""))

            If lResult1 = MsgBoxResult.Yes Then

                ' Only the exceeded dimension grows: in the example the column becomes 120 + 2 + 2
                ' + 1 + 1 = 126. The column is found through the block's columns at the parent
                ' cell's left coordinate.
                If Me.ImageWidth > lCell.Width + lCellFormat.PaddingLead + lCellFormat.PaddingTrail + lCellFormat.CellStyle.BorderWidthLead + lCellFormat.CellStyle.BorderWidthTrail Then
                    Dim lColumn As RDColumn = RDReportCommon.cRDColumn(Me.GetCorrespondingBlock.GetColumns.Item(RDReportCommon.cRDCell(Me.Parent).GetCoordinates.Left))
                    lColumn.Width = Me.ImageWidth + lCellFormat.PaddingLead + lCellFormat.PaddingTrail + lCellFormat.CellStyle.BorderWidthLead + lCellFormat.CellStyle.BorderWidthTrail
                End If
                ' Height works the same way on the parent cell's row.
                If Me.ImageHeight > lCell.Height + lCellFormat.PaddingTop + lCellFormat.PaddingBottom + lCellFormat.CellStyle.BorderWidthTop + lCellFormat.CellStyle.BorderWidthBottom Then
                    RDReportCommon.cRDRow(RDReportCommon.cRDCell(Me.Parent).Parent).Height = Me.ImageHeight + lCellFormat.PaddingTop + lCellFormat.PaddingBottom + lCellFormat.CellStyle.BorderWidthTop + lCellFormat.CellStyle.BorderWidthBottom
                End If
                ' Cells are only ever enlarged; declining leaves them as they are and reports
                ' False.
                lCellChanged = True

            ElseIf lResult1 = MsgBoxResult.No Then
                lCellChanged = False


            Else
                Log.Debug.Fail("N?!", "")

            End If
        End If
    End Sub

#End Region

    Public Overrides Sub Copy(ByVal iCutMode As Boolean)

        ' The copy travels inside a temporary RDCell in the same row, taken out of Elements and
        ' stripped of its format so it stays detached from the report.
        Dim liRDCell As New RDCell(RDReportCommon.cRDRow(Me.Parent.Parent))
        RDReportCommon.Elements_Remove(liRDCell.Guid)
        ' hack!
        liRDCell.Format = Nothing
        ' The temporary cell takes this component's coordinates.
        liRDCell.setCoordinates(GetCoordinates.Top, GetCoordinates.Left)

        Dim lComponent As RDCellComponent

        'workaround
        lComponent = RDReportCommon.cRDCellComponent(Me.Clone(True))
        ' remove risk of potentially overwriting catalog items...
        RDReportCommon.Elements_Remove(lComponent.Guid)

        Try
            ' Deserializing the clone may have registered it in CommonComponents or Elements; both
            ' entries are removed so the clipboard copy is not tracked as a live component. A
            ' clone found in TextElements only raises a debug failure, and any exception is
            ' logged.
            If RDReportCommon.CommonComponents.ContainsValue(lComponent) Then
                'a separate instance must be created
                RDReportCommon.CommonComponents_Remove(lComponent.Guid)
            End If
            If RDReportCommon.Elements.ContainsKey(lComponent.Guid) Then
                RDReportCommon.Elements_Remove(lComponent.Guid)
            End If
            If RDReportCommon.TextElements.ContainsValue(lComponent) Then
                Log.Debug.Fail("what this call makes here?", "")
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

        'explizit
        'assign the format of the component to the textobject
        lComponent.Format = Me.VisibleFormat

        ' The Format setter stores a clone of this component's effective format without its cell
        ' style, and the clone then goes into the temporary cell.
        liRDCell.InsertComponent(lComponent, True)


        ' The clipboard receives a selection wrapping the temporary cell.
        Dim lSelectionElement As New RDSelection(liRDCell)
        RDClipBoard.SetClipBoardEntry(lSelectionElement, iCutMode)


        ' Marks the clipboard content as a single component rather than a cell.
        RDClipBoard.IsComponentCopy = True
        ' Only cut records the original; a plain copy leaves OriginalComponentForCut as it was.
        If iCutMode = True Then
            RDClipBoard.OriginalComponentForCut = Me

        End If

    End Sub


    ''' <summary>
    ''' Pasting into a component is not supported, as CanPasteInto reports; the call only raises a
    ''' trace failure.
    ''' </summary>
    Public Overrides Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean)
        ' target = component

        Log.Trace.Fail("NI", "")

    End Sub


End Class
