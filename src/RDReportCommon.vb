' Holds the process-wide state of a report designer and the helpers that read, build and draw it.
' That state covers the current report and controller, the query collection, six default styles,
' several component lists, an element registry keyed by string, and two XmlDocuments, one for
' working data and one for serialization. The class-level fields are all Shared, so every caller
' sees one copy until ClearCommon puts fresh collections in place. Editing code reports changes
' through OnElementChanged, which raises ElementChanged and marks the report modified. Loading
' code calls Deserialize, which turns each query node into an RDQuery and builds a throwaway block
' to fill that query's catalog fields. RenderImageForCell draws a cell's components, padding and
' borders into a cached bitmap, using RenderBorder for dashed and dotted edges.
Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms
Imports System.IO
Imports Syncfusion.Windows.Forms.Tools

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System.Drawing

Public Class RDReportCommon

#Region "Declarations"

    ''' <summary>
    ''' Process-wide defaults for row height, cell width and font. They are Public Shared fields,
    ''' not constants, so a change made at run time is seen by every later reader in the process.
    ''' </summary>
    Public Class Settings
        Public Shared DefaultRowHeight As Integer = 18
        Public Shared DefaultCellWidth As Integer = 130
        Public Shared DefaultFontFamily As String = "Arial"
        Public Shared DefaultFontStyle As RDTextStyle.eFontStyle = RDTextStyle.eFontStyle.Normal
        Public Shared DefaultFontWeight As RDTextStyle.eFontWeight = RDTextStyle.eFontWeight.Normal
        Public Shared DefaultFontSize As Short = 8
        Public Shared DefaultWordWrapping As Boolean = True
        Public Shared DefaultCellWrapping As Boolean = True
    End Class

    ''' <summary>
    ''' Tells RenderBorder which axis a dashed or dotted border runs along: Horizontal for the top
    ''' and bottom edges, Vertical for the lead and trail edges.
    ''' </summary>
    Private Enum leBorderOrient
        Horizontal
        Vertical
    End Enum
    Public Enum eOrientation
        Portrait
        Landscape
    End Enum
    Public Enum eUnit
        cm
        inch
        pixel
        points
    End Enum

    ''' <summary>
    ''' Pairs the parameter lists for undoing and redoing a command. In a new value of this
    ''' structure both fields start as Nothing until they are assigned.
    ''' </summary>
    Public Structure RDCommandParams
        Public UndoParams As SortedList
        Public RedoParams As SortedList
    End Structure


    Public Enum RIVersion
        V1_0 = 100
        V2_0 = 200
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a zero value is not a named member. pDragSource starts as Grid.
    ''' </summary>
    Public Enum eDragSource
        Grid = 1
        GroupLevelTree
        FieldTree
        FormatTree
    End Enum


    ''' <summary>
    ''' Page description with mutable public fields. Width and Height are Decimal, and no code here
    ''' converts between the values of Unit.
    ''' </summary>
    Public Class RDPageSetup
        Public Name As String
        Public Unit As eUnit
        Public PageOrientation As eOrientation
        Public Width As Decimal
        Public Height As Decimal
        Public MarginLeft As Integer
        Public MarginRight As Integer
        Public MarginTop As Integer
        Public MarginBottom As Integer

        Public Overrides Function ToString() As String
            Return Name
        End Function
        ''' <summary>
        ''' Convert.ToInt32 rounds halves to the nearest even number, so 210.5 gives 210 and 211.5
        ''' gives 212. Unit is not consulted, so the result is a pixel count only when Width already
        ''' holds pixels.
        ''' </summary>
        Public ReadOnly Property WidthPixel() As Integer
            Get
                Return Convert.ToInt32(Width)
            End Get
        End Property
        Public ReadOnly Property HeightPixel() As Integer
            Get
                Return Convert.ToInt32(Height)
            End Get
        End Property
        ''' <summary>
        ''' Copies all nine fields into a new instance. Every field is a value type or a String, so
        ''' the copy shares no mutable state with the source and can be edited freely.
        ''' </summary>
        Public Function Clone() As RDPageSetup
            Clone = New RDPageSetup
            Clone.Name = Name
            Clone.Unit = Unit
            Clone.PageOrientation = PageOrientation
            Clone.Width = Width
            Clone.Height = Height
            Clone.MarginLeft = MarginLeft
            Clone.MarginRight = MarginRight
            Clone.MarginTop = MarginTop
            Clone.MarginBottom = MarginBottom
        End Function
    End Class

    Public Shared PageDinA4 As RDPageSetup
    Public Shared PageLetter As RDPageSetup
    Public Shared PageCustom As RDPageSetup

    ' cell borders
    Public Enum eBorderOrientation
        None
        Left
        Right
        Top
        Bottom
        All
    End Enum

    ' Eventing

    Public Shared Event ElementChanged(ByVal RedrawNecessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
    ''' <summary>
    ''' These events are Shared. Handlers stay attached for the life of the process and across
    ''' reports, and ClearCommon does not detach them.
    ''' </summary>
    Public Shared Event CellSelected()
    Public Shared Event UndoStackChanged()
    Public Shared Event CurrentOperationChanged(ByVal iStatusText As String, ByVal ImageIndex As Integer)
    Public Shared Event startProcessing()
    Public Shared Event stopProcessing()
    Public Shared Event HeadersCreated()
    Public Shared Event ClearSelection()
    Public Shared Event ReportCreated(ByVal iReport As RDReport)
    Public Shared Event ComponentInserted(ByVal iCell As RDCell)
    Public Shared Event SaveAsReusableElement(ByVal iElement As RDbElement)
    Public Shared Event OpenReusableElement(ByVal iElement As RDbElement)
    Public Shared Event TraceStep(ByVal iMessageClass As RDCommon.eMessageClass, ByVal iLevel As Integer, ByVal iMessage As String)

    Public Enum InsertDirection
        Left
        Right
        Above
        Below
    End Enum

    ''' <summary>
    ''' Fetched anew through RDCommon.GetTextFromBW on every read. Nothing in this property caches
    ''' the result.
    ''' </summary>
    Public Shared ReadOnly Property BExRD() As String
        Get
            Return RDCommon.GetTextFromBW("001", "BEx Report Designer", "", "", "", "")
        End Get
    End Property

#End Region

#Region "RDReport"
#Region "Common"
    ''' <summary>
    ''' The current report. Nothing means no report is loaded, and OnElementChanged then takes a
    ''' separate path that only handles format redraws. ClearCommon resets this field but keeps
    ''' pController.
    ''' </summary>
    Private Shared pReport As RDReport
    Private Shared pController As RDController
    Private Shared pWindowHandle As IWin32Window

    Public Shared Property Report() As RDReport
        Get
            Return pReport
        End Get
        Set(ByVal Value As RDReport)
            pReport = Value
        End Set
    End Property
    Public Shared Property Controller() As RDController
        Get
            Return pController
        End Get
        Set(ByVal Value As RDController)
            pController = Value
        End Set
    End Property
#End Region
#Region "Queries"
    ''' <summary>
    ''' Keys stay dense, from 1 to Count. The key is taken as Count + 1 before Add, and the QueryID
    ''' is taken as Count after Add, so both hold the same number. Example: with queries under keys
    ''' 1 and 2, the new query is stored under 3 and gets QueryID 3. DeleteFromQueryCollection keeps
    ''' the keys dense so this stays correct.
    ''' </summary>
    Public Shared Sub addToQueryCollection(ByVal iQuery As RDQuery)
        pQueries.Add(pQueries.Count + 1, iQuery)
        iQuery.QueryID = pQueries.Count
    End Sub
    ''' <summary>
    ''' Reads through the non-generic SortedList indexer, which returns Nothing for a key that is
    ''' not present instead of throwing.
    ''' </summary>
    Public Shared Function getFromQueryCollection(ByVal iKey As Integer) As RDQuery
        getFromQueryCollection = pQueries(iKey)
    End Function
    ''' <summary>
    ''' After Remove, Count is one lower, so Count + 1 equals the old highest key. Each later query
    ''' moves down one key, and its QueryID follows it. Example: with keys 1, 2 and 3, deleting 2
    ''' leaves Count 2, so the loop runs only for i = 3. Query 3 is stored under key 2 with QueryID
    ''' 2, and key 3 is removed.
    ''' </summary>
    Public Shared Sub DeleteFromQueryCollection(ByVal iQueryID As Integer)
        pQueries.Remove(iQueryID)
        For i As Integer = iQueryID + 1 To pQueries.Count + 1
            Dim lQuery As RDQuery = getFromQueryCollection(i)
            lQuery.QueryID = i - 1
            ' Add comes before Remove. Key i - 1 is always free at this point because the deleted
            ' key or the previous step emptied it.
            pQueries.Add(i - 1, lQuery)
            pQueries.Remove(i)
        Next
    End Sub
    ' EventDelegation ' objects which are dragged over the grid or RI
    Private Shared pDragObject As IRD_DragableObject
    Public Shared Property DragObject() As IRD_DragableObject
        Get
            Return pDragObject
        End Get
        Set(ByVal Value As IRD_DragableObject)
            pDragObject = Value
        End Set
    End Property
    ' Headers based on query
    Private Shared pPageheader As RDRowpattern
    Private Shared pPageFooter As RDRowpattern
    ''' <summary>BEx Report Designer: Page Header row pattern</summary>
    Public Shared Property PageHeader() As RDRowpattern
        Get
            Return pPageheader
        End Get
        Set(ByVal Value As RDRowpattern)
            pPageheader = Value
        End Set
    End Property
    ''' <summary>BEx Report Designer: Page Footer row pattern</summary>
    Public Shared Property PageFooter() As RDRowpattern
        Get
            Return pPageFooter
        End Get
        Set(ByVal Value As RDRowpattern)
            pPageFooter = Value
        End Set
    End Property
    Private Shared pReportHeader As RDRowpattern
    Private Shared pReportFooter As RDRowpattern
    ''' <summary>BEx Report Designer: Report Header row pattern</summary>
    Public Shared Property ReportHeader() As RDRowpattern
        Get
            Return pReportHeader
        End Get
        Set(ByVal Value As RDRowpattern)
            pReportHeader = Value
        End Set
    End Property
    ''' <summary>BEx Report Designer: Report Footer row pattern</summary>
    Public Shared Property ReportFooter() As RDRowpattern
        Get
            Return pReportFooter
        End Get
        Set(ByVal Value As RDRowpattern)
            pReportFooter = Value
        End Set
    End Property
#End Region

#Region "Formats"
    ''' <summary>
    ''' Default head, detail and foot styles. StylesNotInitialized reports True while any of them is
    ''' Nothing, and ClearCommon sets all six back to Nothing.
    ''' </summary>
    Private Shared pHeadCellStyle As RDCellStyle
    Private Shared pDetailCellStyle As RDCellStyle
    Private Shared pFootCellStyle As RDCellStyle
    Private Shared pHeadTextStyle As RDTextStyle
    Private Shared pDetailTextStyle As RDTextStyle
    Private Shared pFootTextStyle As RDTextStyle

    ''' <summary>
    ''' BEx Report Designer: Default cell style for a field component.
    ''' <para>Used as default value to create a format of type rdcell (field).</para>
    ''' </summary>
    Public Shared Property DefaultHeadCellStyle() As RDCellStyle
        Get
            Return pHeadCellStyle
        End Get
        Set(ByVal Value As RDCellStyle)
            pHeadCellStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' BEx Report Designer: Default cell style for a field component.
    ''' <para>Used as default value to create a format of type rdcell (field).</para>
    ''' </summary>
    Public Shared Property DefaultFootCellStyle() As RDCellStyle
        Get
            Return pFootCellStyle
        End Get
        Set(ByVal Value As RDCellStyle)
            pFootCellStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' BEx Report Designer: Default cell style for a field component.
    ''' <para>Used as default value to create a format of type rdcell (field).</para>
    ''' </summary>
    Public Shared Property DefaultDetailCellStyle() As RDCellStyle
        Get
            Return pDetailCellStyle
        End Get
        Set(ByVal Value As RDCellStyle)
            pDetailCellStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' BEx Report Designer: Default text style for a field component.
    ''' <para>Used as default value to create a format of type rdcelltext (field).</para>
    ''' </summary>
    Public Shared Property DefaultHeadTextStyle() As RDTextStyle
        Get
            Return pHeadTextStyle
        End Get
        Set(ByVal Value As RDTextStyle)
            pHeadTextStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' BEx Report Designer: Default text style for a field component.
    ''' <para>Used as default value to create a format of type rdcelltext (field).</para>
    ''' </summary>
    Public Shared Property DefaultFootTextStyle() As RDTextStyle
        Get
            Return pFootTextStyle
        End Get
        Set(ByVal Value As RDTextStyle)
            pFootTextStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' BEx Report Designer: Default text style for a field component.
    ''' <para>Used as default value to create a format of type rdcelltext (field).</para>
    ''' </summary>
    Public Shared Property DefaultDetailTextStyle() As RDTextStyle
        Get
            Return pDetailTextStyle
        End Get
        Set(ByVal Value As RDTextStyle)
            pDetailTextStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' To control need to open the Insert Formats Dialog on first insert of the BEx BICS Variable Component. Must be reset when a new report is loaded.
    ''' </summary>
    Public Shared ReadOnly Property StylesNotInitialized() As Boolean
        Get
            ' All six must be set before this returns False. Setting only the head styles, for
            ' example, still reports True.
            If pHeadCellStyle Is Nothing Then Return True
            If pHeadTextStyle Is Nothing Then Return True
            If pFootCellStyle Is Nothing Then Return True
            If pFootTextStyle Is Nothing Then Return True
            If pDetailCellStyle Is Nothing Then Return True
            If pDetailTextStyle Is Nothing Then Return True
            Return False
        End Get
    End Property
#End Region

#Region "Queries"

    ''' <summary>
    ''' Indexes pQueries directly by query ID. An unknown ID yields Nothing from the SortedList, and
    ''' the member access on it then throws a NullReferenceException.
    ''' </summary>
    Public Shared Property UnivHierActive(ByVal iQueryID As Integer) As Boolean
        Get
            Return (DirectCast(pQueries(iQueryID), RDQuery).UnivHierActive)
        End Get
        Set(ByVal iValue As Boolean)
            DirectCast(pQueries(iQueryID), RDQuery).UnivHierActive = iValue
        End Set
    End Property
    ''' <summary>BEx Report Designer: Collection of slicer (filter) dimensions of a specific query</summary>
    Friend Shared ReadOnly Property SlicerDimensions(ByVal iQueryID As Integer) As SortedList
        Get
            Return DirectCast(pQueries(iQueryID), RDQuery).SlicerDimensions
        End Get
    End Property
    ''' <summary>BEx Report Designer: Collection of row dimensions of a specific query</summary>
    Friend Shared ReadOnly Property RowDimensions(ByVal iQueryID As Integer) As SortedList
        Get
            Return DirectCast(pQueries(iQueryID), RDQuery).RowDimensions
        End Get
    End Property
    ''' <summary>BEx Report Designer: Collection of column dimensions of a specific query</summary>
    Friend Shared ReadOnly Property ColDimensions(ByVal iQuerID As Integer) As SortedList
        Get
            Return DirectCast(pQueries(iQuerID), RDQuery).ColDimensions
        End Get
    End Property
    ''' <summary>BEx Report Designer: Representation dimension of type key figure(of a specific query)</summary>
    Friend Shared Property KeyFigDimension(ByVal iQuerID As String) As RDDimension
        Get
            Return DirectCast(pQueries(CInt(iQuerID)), RDQuery).KeyFigDimension
        End Get
        Set(ByVal iValue As RDDimension)
            DirectCast(pQueries(CInt(iQuerID)), RDQuery).KeyFigDimension = iValue
        End Set
    End Property
    ' Flatlist and groups switch
    Private Shared pFlatlist As Boolean
    ''' <summary>
    ''' Switch between a flat list and grouped output. ClearCommon resets it to False.
    ''' </summary>
    Public Shared Property Flatlist() As Boolean
        Get
            Return pFlatlist
        End Get
        Set(ByVal Value As Boolean)
            pFlatlist = Value
        End Set
    End Property
#End Region

#Region "Components"
    ''' <summary>
    ''' BEx Report Designer: Collection of Text Elements pasted into the sheet
    ''' </summary>
    ''' <value>Only read access: References storage list in RDGrid</value>
    Public Shared ReadOnly Property TextElements() As RDCellComponents
        Get
            Return pTextElements
        End Get
    End Property
    Public Shared Sub TextElements_Add(ByVal lValue As IRD_Element)
        pTextElements.Add(lValue)
    End Sub
    Private Shared pTextElements As New RDCellComponents
    Public Shared ReadOnly Property CommonComponents() As RDCellComponents
        Get
            Return pCustomFields
        End Get
    End Property
    Public Shared Sub CommonComponents_Add(ByVal lKey As Object, ByVal lValue As Object)
        pCustomFields.Add(lKey, lValue)
    End Sub
    ''' <summary>
    ''' The presence check is a debug assertion only. Removal goes ahead either way.
    ''' </summary>
    Public Shared Sub CommonComponents_Remove(ByVal lKey As Object)
        Log.Debug.Assert(pCustomFields.ContainsKey(lKey), "Key not in the list!", "")
        pCustomFields.Remove(lKey)
    End Sub
    Private Shared pCustomFields As New RDCellComponents
    ''' <summary>
    ''' Filled and rebuilt by UpdateReportTexts from the ReportText entries of CommonComponents.
    ''' </summary>
    Public Shared ReadOnly Property ReportTexts() As RDCellComponents
        Get
            Return pReportTexts
        End Get
    End Property
    Private Shared pReportTexts As New RDCellComponents
    ''' <summary>
    ''' Takes the entry at the last index, which in a sorted list is the one with the highest key in
    ''' that list's ordering, and converts its LangTextLocal.Key with CInt. An empty list gives 0,
    ''' so a caller adding 1 starts numbering at 1.
    ''' </summary>
    Public Shared ReadOnly Property MaxReportTextKey() As Integer
        Get
            If pReportTexts.Count > 0 Then
                Dim lComponent As RDCellComponent
                lComponent = cRDCellComponent(pReportTexts.GetByIndex(pReportTexts.Count - 1))
                Return CInt(lComponent.LangTextLocal.Key)
            End If
            Return 0
        End Get
    End Property
    Public Shared ReadOnly Property ReportFields() As RDCellComponents
        Get
            Return pReportFields
        End Get
    End Property
    Private Shared pReportFields As New RDCellComponents
#End Region

#Region "Graphics"
    ' =============================================================================================
    ' XML Storage
    ' =============================================================================================
    ' one XML Document all RDReportComponents should reference to
    Public Shared Property RIXMLDocument() As XmlDocument
        Get
            ' Shared working document. ClearCommon replaces it with a new instance, so nodes
            ' created before that belong to the discarded document.
            Return pXMLDoc
        End Get
        Set(ByVal Value As XmlDocument)
            pXMLDoc = Value
        End Set
    End Property
    Private Shared pXMLDoc As New XmlDocument
    ' One XMLDocument for Serialization
    Public Shared Property SerializeXMLDocument() As XmlDocument
        Get
            ' Owner document of every node made by CreateXmlNode, CreateXmlAttribute,
            ' ColorToXmlNode and GetSerializedNode. System.Xml only lets such nodes be inserted
            ' under nodes of this same document; any other document needs ImportNode first.
            ' ClearCommon replaces this document as well.
            Return pSerXMLDoc
        End Get
        Set(ByVal Value As XmlDocument)
            pSerXMLDoc = Value
        End Set
    End Property
    Private Shared pSerXMLDoc As New XmlDocument
#End Region

#Region "XMLElements"
    ''' <summary>
    ''' Registry of elements keyed by 25-character strings, as Elements_Add asserts.
    ''' CreateBlockAndGenerateCatalogBWFieldsAndFilterElementsForQuery removes a throwaway block's
    ''' Guid from it.
    ''' </summary>
    Public Shared ReadOnly Property Elements() As Hashtable
        Get
            Return pElements
        End Get
    End Property
    ''' <summary>
    ''' The verbose log line calls lKey.ToString before any check, so a Nothing key throws a
    ''' NullReferenceException there. The three checks are debug assertions only, and Hashtable.Add
    ''' still throws an ArgumentException on a duplicate key.
    ''' </summary>
    Public Shared Sub Elements_Add(ByVal lKey As Object, ByVal lValue As Object)
        Log.Push(Log.Level.Verbose, "Element Add: " & lKey.ToString, Nothing)

        Log.Debug.Assert(TypeOf lKey Is String, "Key should be string", "")
        Log.Debug.Assert(CType(lKey, String).Length = 25, "Key length should be 25", "")
        Log.Debug.Assert(Not Elements.ContainsKey(lKey), "Key already there?", "")

        Elements.Add(lKey, lValue)
    End Sub
    ''' <summary>
    ''' Hashtable.Remove does nothing for a missing key, so only the assertion reports one.
    ''' </summary>
    Public Shared Sub Elements_Remove(ByVal lKey As Object)
        Log.Debug.Assert(Elements.ContainsKey(lKey), "Key not in the list!", "")
        Elements.Remove(lKey)
    End Sub
    Private Shared pElements As New Hashtable
#End Region

#Region "Serialization"
    ''' <summary>
    ''' Builds a new, unattached QueryMetaData element on every read. It hands that element to each
    ''' query in ascending key order, because SortedList.Values is ordered by key.
    ''' </summary>
    Public Shared ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Dim lNode As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("QueryMetaData")
            For Each lQuery As RDQuery In RDReportCommon.QueryCollection.Values
                lQuery.GetSerializedNode(lNode)
            Next
            Return lNode
        End Get
    End Property
#End Region

#Region "Grid"
    ' EventDelegation ' object is dragged in Grid?
    Private Shared pDragSource As eDragSource = eDragSource.Grid
    ''' <summary>
    ''' ClearCommon does not reset this, so the last drag source carries over into the next report.
    ''' </summary>
    Public Shared Property DragSource() As eDragSource
        Get
            Return pDragSource
        End Get
        Set(ByVal Value As eDragSource)
            pDragSource = Value
        End Set
    End Property
    ' Headers based on query
    Private Shared pQueries As New SortedList
    ''' <summary>
    ''' Returns the live list. After ClearCommon a reference held from earlier still points to the
    ''' discarded list, so callers should read this property again instead of caching it.
    ''' </summary>
    Public Shared ReadOnly Property QueryCollection() As SortedList
        Get
            Return pQueries
        End Get
    End Property

    ''' <summary>
    ''' Reset to 0 by ClearCommon.
    ''' </summary>
    Private Shared pGrouplevelIndent As Integer
    Public Shared Property GroupLevelIndent() As Integer
        Get
            Return pGrouplevelIndent
        End Get
        Set(ByVal Value As Integer)
            pGrouplevelIndent = Value
        End Set
    End Property
#End Region

#Region "Layout"
#Region "Theme"
    Private Shared pUserSelectedTheme As BExTheme
    Private Shared pStdWebTemplate As String

    Public Shared Property StdWebTemplate() As String
        Get
            Return pStdWebTemplate
        End Get
        Set(ByVal Value As String)
            pStdWebTemplate = Value
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the default theme on first read. If that theme is unavailable, each read shows
    ''' the warning again and returns Nothing, because the field stays Nothing. Setting Nothing
    ''' turns the fallback back on.
    ''' </summary>
    Public Shared Property userSelectedTheme() As BExTheme
        Get
            If pUserSelectedTheme Is Nothing Then
                Log.Trace.Assert( _
                    BExThemes.DefaultTheme IsNot Nothing, "Default Theme not set")
                If BExThemes.Theme(BExThemes.DefaultTheme) IsNot Nothing Then
                    pUserSelectedTheme = BExThemes.Theme(BExThemes.DefaultTheme)
                Else
                    Message.Warning("Default Theme not available", "Activate Default Theme: " & BExThemes.DefaultTheme & vbCrLf & "See note 1071338")
                End If
            End If
            Return pUserSelectedTheme
        End Get
        Set(ByVal Value As BExTheme)
            pUserSelectedTheme = Value
        End Set
    End Property
#End Region
#Region "Formats"
    Private Shared pFormats As New RDFormats
    Public Shared ReadOnly Property RDFormats() As RDFormats
        Get
            Return pFormats
        End Get
    End Property
#Region "Screen Resolution"
    Private Shared pScreenResolution As Integer = 96
    ''' <summary>
    ''' Fixed at 96 with no setter, so any value derived from it never changes at run time.
    ''' </summary>
    Public Shared ReadOnly Property ScreenResolution() As Integer
        Get
            Return pScreenResolution
        End Get
    End Property
    ' definitely not, it's just a feature switch (defaults also in UI)
    Public Shared ReadOnly Property UseMergedFormating() As Boolean
        Get
            ' Constant with no setter, so callers that branch on it always take the same path.
            Return False
        End Get
    End Property
    ' definitely not
    Public Shared ReadOnly Property UseExcelLikeNumbering() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region
#End Region
#End Region

#Region "New XML File Format Version"
    Private Shared pVersion As Integer
    ''' <summary>
    ''' ClearCommon resets this to 0.
    ''' </summary>
    Public Shared Property Version() As Integer
        Get
            Return pVersion
        End Get
        Set(ByVal Value As Integer)
            pVersion = Value
        End Set
    End Property
#End Region
#End Region

#Region "Eventing"
    ''' <summary>
    ''' Counts OnElementChanged calls in progress. A nonzero value at entry means an ElementChanged
    ''' handler has called back in. That is reported with Debug.Fail, but processing still
    ''' continues.
    ''' </summary>
    Private Shared mSecurityCounterForEvents As Integer = 0

    Public Shared Sub OnElementChanged(ByVal iRedrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, Optional ByVal iCommand As RDCommandObject = Nothing)
        ' These silent exits come before the counter is touched. A suppressed change raises
        ' nothing and does not mark the report modified.
        If RDCommon.SuppressEvents Then Exit Sub
        ' Reads Controller.RDControl, so a controller must be set before any change is reported,
        ' or a NullReferenceException follows.
        If Controller.RDControl.Disposing Then Exit Sub

        If mSecurityCounterForEvents > 0 Then
            Log.Debug.Fail("SecurityCounter in Eventing", "")
        End If

        mSecurityCounterForEvents += 1

        ' With no report loaded, only a Formats redraw is handled. In unit-test mode the formats
        ' update runs at once on the RDControl; otherwise a flag is set on RDThreadController so
        ' the update happens later. Any other mode only logs a debug failure.
        If Report Is Nothing Then
            If iRedrawNeccessary = RDCommon.RedrawMode.Formats Then
                If Log.Trace.UnitTestsMode Then
                    Controller.RDControl.UpdateFormats()
                Else
                    RDThreadController.Instance.GoOnFormats = True
                End If
            Else
                Log.Debug.Fail("not supported in other cases: " & iRedrawNeccessary.ToString, "")
            End If

            ' The counter is also decremented on this early exit, so the next call does not report
            ' a false nesting.
            mSecurityCounterForEvents -= 1
            Exit Sub
        End If

        ' The event is raised before IsModified is set, so handlers still see the report's
        ' previous modified state.
        RaiseEvent ElementChanged(iRedrawNeccessary, iElement, iCommand)
        ' Modes are bit flags. None, and any value with the OnlySelectionChanged bit, leave the
        ' report unmodified. Example: Grid alone resets the clipboard and marks the report
        ' modified. Grid Or PasteEventDoNotClearClipboard keeps the clipboard but still marks the
        ' report modified.
        If iRedrawNeccessary <> RDCommon.RedrawMode.None AndAlso _
                (iRedrawNeccessary And RDCommon.RedrawMode.OnlySelectionChanged) <> RDCommon.RedrawMode.OnlySelectionChanged Then
            If (iRedrawNeccessary And RDCommon.RedrawMode.Grid) = RDCommon.RedrawMode.Grid And _
                        Not (iRedrawNeccessary And RDCommon.RedrawMode.PasteEventDoNotClearClipboard) = RDCommon.RedrawMode.PasteEventDoNotClearClipboard Then
                RDClipBoard.Reset()
            End If
            Report.IsModified = True
        End If

        mSecurityCounterForEvents -= 1
    End Sub

    Public Shared Sub OnUndoStackChanged()
        RaiseEvent UndoStackChanged()
    End Sub

    Public Shared Sub OnCurrentOperationChanged(ByVal iString As String, ByVal iImageindex As Integer)
        Log.Push(Log.Level.Verbose, "Current Operation changed Operation: " & iString, Nothing)
        RaiseEvent CurrentOperationChanged(iString, iImageindex)
    End Sub

    Public Shared Sub OnStartProcessing()
        RaiseEvent startProcessing()
    End Sub

    Public Shared Sub OnStopProcessing()
        RaiseEvent stopProcessing()
    End Sub

    Public Shared Sub OnHeaderCreated()
        RaiseEvent HeadersCreated()
    End Sub

    Public Shared Sub OnClearSelection()
        RaiseEvent ClearSelection()
    End Sub

    Public Shared Sub OnComponentInserted(ByVal iCell As RDCell)
        RaiseEvent ComponentInserted(iCell)
    End Sub

    Public Shared Sub OnReportCreated(ByVal ireport As RDReport)
        RaiseEvent ReportCreated(ireport)
    End Sub

    Public Shared Sub OnSaveAsReusableElement(ByVal iElement As RDbElement)
        RaiseEvent SaveAsReusableElement(iElement)
    End Sub

    Public Shared Sub OnOpenReusableElement(ByVal iElement As RDbElement)
        RaiseEvent OpenReusableElement(iElement)
    End Sub
#End Region

#Region "ClearCommon"
    ''' <summary>
    ''' Puts new collection and document instances in place instead of clearing the old ones, except
    ''' RDFormats, which is cleared in place. References taken earlier through the properties keep
    ''' their old content. Left untouched are pController, pDragSource, pUserSelectedTheme,
    ''' pStdWebTemplate, mImageCache, pRenderBorders and all event handlers.
    ''' </summary>
    Public Shared Sub ClearCommon()
        pReport = Nothing
        pQueries = New SortedList
        pXMLDoc = New XmlDocument
        pSerXMLDoc = New XmlDocument
        ' Same instance, emptied, so a reference held from an earlier read of RDFormats sees the
        ' cleared content.
        RDFormats.Clear()
        pElements = New Hashtable
        pHeadCellStyle = Nothing
        pFootCellStyle = Nothing
        pDetailCellStyle = Nothing
        pHeadTextStyle = Nothing
        pFootTextStyle = Nothing
        pDetailTextStyle = Nothing
        pPageFooter = Nothing
        pPageheader = Nothing
        pReportFooter = Nothing
        pReportHeader = Nothing
        pCustomFields = New RDCellComponents
        pReportTexts = New RDCellComponents
        pReportFields = New RDCellComponents
        pTextElements = New RDCellComponents
        pFlatlist = False
        pWindowHandle = Nothing
        pDragObject = Nothing
        pGrouplevelIndent = 0
        pVersion = 0
        RDControl.pCatalogCellCache = New Hashtable
    End Sub
#End Region
#Region "Deserialization"
    ''' <summary>
    ''' Handles the Query child elements of iNode in document order. Each one is deserialized into a
    ''' new RDQuery, and its catalog fields are built with a block that is then discarded.
    ''' </summary>
    Public Shared Sub Deserialize(ByVal iNode As XmlElement)
        Dim lQuery As RDQuery
        For Each lNode As XmlNode In iNode.SelectNodes("Query")
            lQuery = New RDQuery
            lQuery.Deserialize(lNode)
            CreateBlockAndGenerateCatalogBWFieldsAndFilterElementsForQuery(lQuery, False)
        Next
    End Sub

    ''' <summary>
    ''' Builds a block from the query while events are suppressed, places it at (1,1), and stores
    ''' its BW fields on the query as CatalogBWFields. When iKeepBlockInCollections is False, the
    ''' block is then taken apart again. Returns the block, or Nothing if any step throws.
    ''' </summary>
    Public Shared Function CreateBlockAndGenerateCatalogBWFieldsAndFilterElementsForQuery(ByVal iQuery As RDQuery, ByVal iKeepBlockInCollections As Boolean) As RDBlock
        ' The caller's suppression state is saved and put back on both the success path and the
        ' exception path. A caller that already had events suppressed therefore keeps them
        ' suppressed.
        Dim lSuppressed As Boolean = rdcommon.SuppressEvents()
        Try
            Dim lBlock As New RDBlock("dynamic")

            rdcommon.SuppressEvents() = True
            lBlock.CreateFromQuery(iQuery)

            ' Coordinates are set before GetBWFields reads the block.
            lBlock.setCoordinates(1, 1)
            iQuery.CatalogBWFields() = lBlock.GetBWFields()

            ' For a throwaway block, the children are deleted, the own format is released, and the
            ' Guid is taken out of Elements so the block does not stay registered. Elements_Remove
            ' asserts the key is present, so the block is expected to be registered by this point.
            If Not iKeepBlockInCollections Then
                lBlock.Delete_Children()
                lBlock.OwnFormat = Nothing
                Elements_Remove(lBlock.Guid)
            End If

            rdcommon.SuppressEvents() = lSuppressed

            Return lBlock
        Catch ex As Exception
            ' On failure the exception is logged and Nothing is returned, so callers must handle a
            ' missing block.
            Log.Trace.Exception(ex, Nothing)
            rdcommon.SuppressEvents() = lSuppressed
            Return Nothing
        End Try
    End Function

#End Region
#Region "Methods"
    ''' <summary>
    ''' Searches row dimensions first, then column dimensions, then the key figure dimension, and
    ''' the first InfoObject match wins. An unknown query ID, or a Nothing KeyFigDimension when rows
    ''' and columns hold no match, ends in a NullReferenceException.
    ''' </summary>
    Public Shared Function GetDimensionByName(ByVal iInfoObj As String, ByVal iQueryID As Integer) As RDDimension
        ' query
        For Each lDimension As RDDimension In DirectCast(pQueries(iQueryID), RDQuery).RowDimensions.Values
            If lDimension.InfoObject = iInfoObj Then
                Return lDimension
            End If
        Next
        For Each lDimension As RDDimension In DirectCast(pQueries(iQueryID), RDQuery).ColDimensions.Values
            If lDimension.InfoObject = iInfoObj Then
                Return lDimension
            End If
        Next
        If DirectCast(pQueries(iQueryID), RDQuery).KeyFigDimension.InfoObject = iInfoObj Then
            Return DirectCast(pQueries(iQueryID), RDQuery).KeyFigDimension
        End If
        Return Nothing
    End Function

#Region "Type-Casts"
    ''' <summary>
    ''' These DirectCast helpers throw an InvalidCastException for an object of the wrong type.
    ''' Nothing passes through as Nothing.
    ''' </summary>
    Public Shared Function cRDQuery(ByVal iObject As Object) As RDQuery
        Return DirectCast(iObject, RDQuery)
    End Function
    Public Shared Function cRDBlock(ByVal iObject As Object) As RDBlock
        Return DirectCast(iObject, RDBlock)
    End Function
    Public Shared Function cRDGroup(ByVal iObject As Object) As RDGroup
        Return DirectCast(iObject, RDGroup)
    End Function
    Public Shared Function cRDSection(ByVal iObject As Object) As RDSection
        Return DirectCast(iObject, RDSection)
    End Function
    Public Shared Function cRDRowPattern(ByVal iObject As Object) As RDRowpattern
        Return DirectCast(iObject, RDRowpattern)
    End Function
    Public Shared Function cRDRow(ByVal iObject As Object) As RDRow
        Return DirectCast(iObject, RDRow)
    End Function
    Public Shared Function cRDColumn(ByVal iObject As Object) As RDColumn
        Return DirectCast(iObject, RDColumn)
    End Function
    Public Shared Function cRDCell(ByVal iObject As Object) As RDCell
        Return DirectCast(iObject, RDCell)
    End Function
    Public Shared Function cRDCellComponent(ByVal iObject As Object) As RDCellComponent
        Return DirectCast(iObject, RDCellComponent)
    End Function
    Public Shared Function cRDbFormat(ByVal iObject As Object) As RDbFormat
        Return DirectCast(iObject, RDbFormat)
    End Function
    Public Shared Function cRDCellStyle(ByVal iObject As Object) As RDCellStyle
        Return DirectCast(iObject, RDCellStyle)
    End Function
    Public Shared Function cRDTextStyle(ByVal iObject As Object) As RDTextStyle
        Return DirectCast(iObject, RDTextStyle)
    End Function
    Public Shared Function cRDFormat(ByVal iObject As Object) As RDFormat
        Return DirectCast(iObject, RDFormat)
    End Function
    Public Shared Function cRDSelection(ByVal iObject As Object) As RDSelection
        Return DirectCast(iObject, RDSelection)
    End Function
    Public Shared Function cRDRange(ByVal iObject As Object) As RDRange
        Return DirectCast(iObject, RDRange)
    End Function
    Public Shared Function cRDbElement(ByVal iObject As Object) As RDbElement
        Return DirectCast(iObject, RDbElement)
    End Function
    Public Shared Function cRDPresentation(ByVal iObject As Object) As RDPresentation
        Return DirectCast(iObject, RDPresentation)
    End Function
#End Region


    ''' <summary>
    ''' ColorTranslator.ToHtml writes named colours by name and other colours as #RRGGBB, and it
    ''' drops alpha. Example: Color.FromArgb(128, 255, 0, 128) becomes "#FF0080", so a round trip
    ''' through ColorFromHTML returns it fully opaque.
    ''' </summary>
    Public Shared Function ColorToHTML(ByVal iColor As Color) As String
        Return ColorTranslator.ToHtml(iColor)
    End Function
    ''' <summary>
    ''' Accepts colour names and #RRGGBB text. An empty string gives Color.Empty.
    ''' </summary>
    Public Shared Function ColorFromHTML(ByVal iString As String) As Color
        Return ColorTranslator.FromHtml(iString)
    End Function
    ''' <summary>
    ''' An element named iName of the SerializeXMLDocument holding the colour as HTML text.
    ''' </summary>
    Public Shared Function ColorToXmlNode(ByVal iColor As Color, ByVal iName As String) As XmlElement
        Dim lNode As XmlElement = SerializeXMLDocument.CreateElement(iName)
        lNode.InnerText = ColorToHTML(iColor)
        Return lNode
    End Function
    ''' <summary>
    ''' Reads a colour written by ColorToXmlNode.
    ''' </summary>
    Public Shared Function ColorFromXmlNode(ByVal iNode As XmlNode) As Color
        Return ColorFromHTML(iNode.InnerText)
    End Function


    ''' <summary>
    ''' BEx-Report Designer Method
    ''' Sets Mousecursor and to wait or to normal cursor - iBusy:  True sets Mouse cursor to wait, False to normal cursor
    ''' </summary>
    ''' <remarks>Disclose common logic used from the various Presentations in order to avoid code doubles.</remarks>
    Public Shared Sub SetMouseCursor(ByVal iBusy As Boolean)
        ' Windows Forms resets Cursor.Current once the message loop handles input again, so the
        ' wait cursor only lasts through work done synchronously on the UI thread.
        If iBusy Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' BEx-Report Designer Method
    ''' Sets the Node Image to increase visibility, selects an Opem and Close image if specified else uses iImgIndex for Open and Close Image
    ''' </summary>
    ''' <remarks>Disclose common logic used from the various Presentations in order to avoid code doubles.</remarks>
    Public Shared Sub SetNodeImage(ByVal iNode As TreeNodeAdv, ByVal iImgIndex As Integer, Optional ByVal iOpenImg As Integer = 0, Optional ByVal iClosedImg As Integer = 0)
        ' An open or closed index of 0 means "use iImgIndex", so index 0 cannot be chosen for
        ' those two unless iImgIndex is 0 as well. Example: SetNodeImage(n, 5, 0, 7) gives
        ' no-children 5, open 5 and closed 7.
        iNode.NoChildrenImgIndex = iImgIndex
        If iOpenImg = 0 Then iOpenImg = iImgIndex
        iNode.OpenImgIndex = iOpenImg
        If iClosedImg = 0 Then iClosedImg = iImgIndex
        iNode.ClosedImgIndex = iClosedImg
    End Sub

    ''' <summary>
    ''' BEx-Report Designer Method
    ''' method to reduce inline code for new XmlnNode creation - indatail is the node name and value if desired
    ''' </summary>
    ''' <returns>new XmlNode object used for serialization</returns>
    Public Shared Function CreateXmlNode(ByVal iName As String, Optional ByVal iValue As String = "") As XmlElement
        ' The element is created on pSerXMLDoc but not attached to it. An empty iValue leaves no
        ' inner text, so passing "" acts the same as leaving the value out.
        CreateXmlNode = pSerXMLDoc.CreateElement(iName)
        If iValue <> "" Then
            CreateXmlNode.InnerText = iValue
        End If
    End Function

    ''' <summary>
    ''' BEx-Report Designer Method
    ''' method to reduce inline code for new XmlAttribute creation - indatail is the attribute name and value if desired
    ''' </summary>
    ''' <returns>new attribute object used for serialization</returns>
    Public Shared Function CreateXmlAttribute(ByVal iName As String, Optional ByVal iValue As String = "") As XmlAttribute
        ' Same pattern as CreateXmlNode. Without a value the attribute keeps an empty Value, and
        ' it still has to be added to an element of the same document.
        CreateXmlAttribute = pSerXMLDoc.CreateAttribute(iName)
        If iValue <> "" Then
            CreateXmlAttribute.Value = iValue
        End If
    End Function

    ''' <summary>
    ''' Rebuilds ReportTexts from CommonComponents, going through them in their key order. When two
    ''' components share a LangTextLocal key, the first one met is kept and the later one is
    ''' skipped.
    ''' </summary>
    Public Shared Sub UpdateReportTexts()
        ' The cast shows RDCellComponents is a SortedList. Clearing in place keeps the same
        ' instance, so holders of ReportTexts see the rebuilt content, unlike after ClearCommon.
        DirectCast(pReportTexts, SortedList).Clear()
        For Each lComponent As RDCellComponent In CommonComponents.Values
            If lComponent.CustomTextType = RDCellComponent.eCustomTextType.ReportText Then
                If Not pReportTexts.ContainsKey(lComponent.LangTextLocal.Key) Then
                    pReportTexts.Add(lComponent.LangTextLocal.Key, lComponent)
                End If
            End If
        Next
    End Sub

#End Region

#Region "RDGrid"

    ''' <summary>
    ''' Reads only the Presentations/PresentationsChoice/Presentation nodes and returns an empty
    ''' collection when that path is absent. Each entry starts as TEXT before its own Deserialize
    ''' reads the node.
    ''' </summary>
    Public Shared Function DeserializePresentationsChoice(ByVal iSerializedNode As XmlNode) As Collection
        Dim lPresentations As New Collection
        Dim lChoice As XmlNode
        Dim lPres As RDPresentation

        lChoice = iSerializedNode.SelectSingleNode("Presentations/PresentationsChoice")
        If lChoice IsNot Nothing Then
            For Each lChoicePres As XmlNode In lChoice.SelectNodes("Presentation")
                lPres = New RDPresentation(RDPresentation.ePresentation.TEXT)
                lPres.Deserialize(lChoicePres)
                lPresentations.Add(lPres)
            Next
        End If
        Return lPresentations
    End Function


    ''' <summary>
    ''' Maps the inner text of each Presentation child to a presentation kind. The three KEY
    ''' variants and any unknown text reach StopHere and are skipped. A Nothing node gives an empty
    ''' result plus StopHere. A node with no children gives an empty result silently.
    ''' </summary>
    Public Shared Function DeserializePresentations_v24(ByVal iXMLPresentations As XmlNode) As Collection
        ' Deserialize active presentations V 24 or 25
        Dim lPresentations As New Collection
        If (iXMLPresentations IsNot Nothing) Then
            If iXMLPresentations.HasChildNodes Then
                For Each lXMLPres As XmlNode In iXMLPresentations.SelectNodes("Presentation")
                    Select Case lXMLPres.InnerText
                        Case "TEXT"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
                        Case "DISPLAY_KEY"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
                        Case "DISPLAY_KEY_MIXED_COMPOUNDMENT"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY_MIXED_COMPOUNDMENT))
                        Case "DISPLAY_KEY_NOT_COMPOUND"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY_NOT_COMPOUND))
                        Case "SHORT_TEXT"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.SHORT_TEXT))
                        Case "MIDDLE_TEXT"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.MIDDLE_TEXT))
                        Case "LONG_TEXT"
                            lPresentations.Add(New RDPresentation(RDPresentation.ePresentation.LONG_TEXT))
                        Case Else
                            Log.Debug.StopHere("unknown presentation for report Version 24, 25")
                    End Select
                Next
            End If
        Else
            Log.Debug.StopHere("Version Inconsistency: Presentations are missing. Report Version 24, 25")
        End If
        Return lPresentations
    End Function

    ''' <summary>
    ''' For each presentation node, looks up a matching presentation and keeps it only if it is a
    ''' display presentation. Matching is done by name against iPresChoices when that collection is
    ''' not empty, and through ExtractStandardPresentation otherwise. The result keeps the order of
    ''' the nodes.
    ''' </summary>
    Public Shared Function ExtractActivePresentations(ByVal iXmlPresentations As XmlNode, ByVal iPresChoices As Collection, ByVal iBICS As Boolean) As Collection
        Dim lPres As RDPresentation = Nothing
        Dim lActivePres As New Collection
        Dim lExpression As String = "Presentations/Presentation"

        ' XPath is case-sensitive, so a BICS source only matches the upper-case path
        ' PRESENTATIONS/PRESENTATION.
        If iBICS Then lExpression = lExpression.ToUpper

        For Each lXMLPres As XmlNode In iXmlPresentations.SelectNodes(lExpression)
            If iPresChoices.Count > 0 Then

                lPres = Nothing
                For Each lChoicePres As RDPresentation In iPresChoices ' only present in report version 23 or lower
                    If lChoicePres.Name = lXMLPres.InnerText Then
                        lPres = lChoicePres
                        Exit For
                    End If
                Next

            Else
                lPres = ExtractStandardPresentation(lXMLPres)
            End If

            If lPres IsNot Nothing Then
                ' A found presentation with IsDisplay False is skipped silently. Only a missing
                ' match is reported.
                If lPres.IsDisplay Then
                    lActivePres.Add(lPres)
                End If
            Else
                ' Exactly one choice makes a missing match a debug failure. With zero or several
                ' choices it is only logged as a warning; with zero choices this means
                ' ExtractStandardPresentation did not know the text.
                If iPresChoices.Count = 1 Then
                    Log.Debug.Fail("BICS inconsistency. Presentation not contained in presentation choices or " & ControlChars.CrLf & _
                    "no standard presentation: " & lXMLPres.InnerText, "")
                Else
                    Log.Push(Log.Level.Warning, "BICS inconsistency? Presentation not contained in presentation choices or " & ControlChars.CrLf & _
                    "no standard presentation: " & lXMLPres.InnerText, Nothing)
                End If
            End If
        Next

        Return lActivePres
    End Function
    ''' <summary>
    ''' Maps seven names to display kinds and all three KEY variants to INTERNAL. Any other text,
    ''' including an empty string, returns Nothing.
    ''' </summary>
    Public Shared Function ExtractStandardPresentation(ByVal iPresNode As XmlNode) As RDPresentation
        Dim lPresentation As RDPresentation = Nothing
        Select Case iPresNode.InnerText
            Case "TEXT"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.TEXT)
            Case "DISPLAY_KEY"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY)
            Case "DISPLAY_KEY_MIXED_COMPOUNDMENT"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY_MIXED_COMPOUNDMENT)
            Case "DISPLAY_KEY_NOT_COMPOUND"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY_NOT_COMPOUND)
            Case "SHORT_TEXT"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.SHORT_TEXT)
            Case "MIDDLE_TEXT"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.MIDDLE_TEXT)
            Case "LONG_TEXT"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.LONG_TEXT)
            Case "KEY", "KEY_MIXED_COMPOUNDMENT", "KEY_NOT_COMPOUND"
                lPresentation = New RDPresentation(RDPresentation.ePresentation.INTERNAL)
        End Select
        Return lPresentation
    End Function

    ' Properties shown if nothing is selected
    Public Shared Sub DisplayReportProperties()
        ' ClearSelection is raised first, then ElementChanged with mode None and no element, so
        ' listeners refresh without the report being marked modified. With no report loaded,
        ' OnElementChanged takes its no-report branch, and for None that only logs a debug
        ' failure.
        OnClearSelection()
        OnElementChanged(RDCommon.RedrawMode.None, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' One drawable piece of a cell: either text with its font and colours, or an image. mType
    ''' selects which fields are used, and it is "TEXT" or "IMAGE".
    ''' </summary>
    Private Class ComponentInformation
        Public mType As String
        Public mImage As Image
        Public mString As String
        Public mFont As Font
        Public mForeColor As Color
        Public mBackColor As Color

        ''' <summary>
        ''' Text is measured with MeasureString on the caller's Graphics, and images give their
        ''' pixel width. Any other mType logs a debug failure and the function returns 0, the
        ''' default Single value.
        ''' </summary>
        Public Function Width(ByVal g As Graphics) As Single
            Select Case mType
                Case "TEXT"
                    Return g.MeasureString(mString, mFont).Width
                Case "IMAGE"
                    Return mImage.Width
                Case Else
                    Log.Debug.Fail("not an option", "")
            End Select
        End Function
        ''' <summary>
        ''' Same dispatch as Width, returning the measured text height or the image's pixel height.
        ''' </summary>
        Public Function Height(ByVal g As Graphics) As Single
            Select Case mType
                Case "TEXT"
                    Return g.MeasureString(mString, mFont).Height
                Case "IMAGE"
                    Return mImage.Height
                Case Else
                    Log.Debug.Fail("not an option", "")
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Returns a cached bitmap when one exists under the cell's visualized string. Otherwise it
    ''' sizes a bitmap from the cell's merged size, fills the background, and works out border,
    ''' padding and content edges. It then lays the components out left to right, draws the borders,
    ''' and repaints the padding strips. The result is stored in mImageCache and returned, or
    ''' Nothing is returned if anything throws.
    ''' </summary>
    Public Shared Function RenderImageForCell(ByVal iCell As RDCell, Optional ByVal iRestrictBordersAndPadding As Boolean = False) As Image
        Try
            Dim lValue As Image
            Dim lKey As String = iCell.ToVisualizedString

            ' The object returned on a cache hit is the same bitmap stored in the cache, so
            ' callers share it.
            If mImageCache.Contains(lKey) Then
                lValue = DirectCast(mImageCache.Item(lKey), Bitmap)
                Return lValue
            End If

            Dim lFormat As RDFormat = iCell.VisibleFormat
            Log.Debug.Assert(Not lFormat Is Nothing, "No information provided", "")

            Dim lStyle As RDCellStyle = lFormat.CellStyle

            ' Caps the paddings at 2 and the border widths at 4, writing the capped values through
            ' the setters of the style taken from VisibleFormat.
            If iRestrictBordersAndPadding Then
                lStyle.PaddingLead() = System.Math.Min(lStyle.PaddingLead, 2)
                lStyle.PaddingTrail() = System.Math.Min(lStyle.PaddingTrail, 2)
                lStyle.PaddingTop() = System.Math.Min(lStyle.PaddingTop, 2)
                lStyle.PaddingBottom() = System.Math.Min(lStyle.PaddingBottom, 2)

                lStyle.BorderWidthLead() = System.Math.Min(lStyle.BorderWidthLead, 4)
                lStyle.BorderWidthTrail() = System.Math.Min(lStyle.BorderWidthTrail, 4)
                lStyle.BorderWidthTop() = System.Math.Min(lStyle.BorderWidthTop, 4)
                lStyle.BorderWidthBottom() = System.Math.Min(lStyle.BorderWidthBottom, 4)
            End If

            ' Size is the merged size minus 1. When pRenderBorders is False, the widths of styled
            ' borders are also taken off. Example: MergedWidth 131 with 2-pixel lead and trail
            ' borders gives 130 with borders drawn, or 126 without. Values are raised to at least
            ' 1 because Bitmap rejects zero or negative sizes.
            Dim lWidth As Integer = iCell.MergedWidth - 1
            Dim lHeight As Integer = iCell.MergedHeight - 1

            If Not pRenderBorders Then
                If lStyle.BorderStyleLead <> RDCellStyle.eBorderStyle.None Then lWidth -= lStyle.BorderWidthLead
                If lStyle.BorderStyleTrail <> RDCellStyle.eBorderStyle.None Then lWidth -= lStyle.BorderWidthTrail
                If lStyle.BorderStyleTop <> RDCellStyle.eBorderStyle.None Then lHeight -= lStyle.BorderWidthTop
                If lStyle.BorderStyleBottom <> RDCellStyle.eBorderStyle.None Then lHeight -= lStyle.BorderWidthBottom
            End If
            If lWidth <= 0 Then lWidth = 1
            If lHeight <= 0 Then lHeight = 1


            Dim lBitmap As New Bitmap(lWidth, lHeight)
            Dim g As Graphics = Graphics.FromImage(lBitmap)
            Dim lBrush As New SolidBrush(lStyle.BackgroundColor)

            g.FillRectangle(lBrush, 0, 0, lBitmap.Width, lBitmap.Height)

            ' lWidth0 and lHeight0 end up as the inner edges of the lead and top borders, and
            ' lWidth1 and lHeight1 as the outer edges of the trail and bottom borders. lLeft to
            ' lRight and lTop to lBottom is the content area inside the padding. Example: width
            ' 100 with a 2-pixel border and 3-pixel padding on each side gives lWidth0 2, lLeft 5,
            ' lWidth1 98 and lRight 95.
            Dim lLeft As Integer = 0, lTop As Integer = 0, lWidth0 As Integer = 0, lHeight0 As Integer = 0
            Dim lRight As Integer, lBottom As Integer

            If pRenderBorders Then
                If lStyle.BorderStyleLead <> RDCellStyle.eBorderStyle.None Then
                    lLeft += lStyle.BorderWidthLead
                    lWidth0 = lLeft
                End If
            End If
            lLeft += lStyle.PaddingLead
            lRight = lBitmap.Width
            Dim lWidth1 As Integer = lBitmap.Width
            If pRenderBorders Then
                If lStyle.BorderStyleTrail <> RDCellStyle.eBorderStyle.None Then
                    lRight -= lStyle.BorderWidthTrail
                    lWidth1 = lRight
                End If
            End If
            lRight -= lStyle.PaddingTrail

            If pRenderBorders Then
                If lStyle.BorderStyleTop <> RDCellStyle.eBorderStyle.None Then
                    lTop += lStyle.BorderWidthTop
                    lHeight0 = lTop
                End If
            End If
            lTop += lStyle.PaddingTop
            lBottom = lBitmap.Height
            Dim lHeight1 As Integer = lBitmap.Height
            If pRenderBorders Then
                If lStyle.BorderStyleBottom <> RDCellStyle.eBorderStyle.None Then
                    lBottom -= lStyle.BorderWidthBottom
                    lHeight1 = lBottom
                End If
            End If
            lBottom -= lStyle.PaddingBottom

            Log.Push(Log.Level.Verbose, "Size:" & _
                    "  Horizontal= " & lBitmap.Width & _
                    " Vertical= " & lBitmap.Height, Nothing)
            Log.Push(Log.Level.Verbose, "Content Area: Horizontal= " & lLeft & " x " & lRight & _
                                         " ; Vertical= " & lTop & " x " & lBottom, Nothing)


            ' Centres of the content area, used for centred and middle alignment. With lLeft 5 and
            ' lRight 95 the horizontal centre is 50.
            Dim lHCenter As Integer = (lRight - lLeft) / 2 + lLeft
            Dim lVCenter As Integer = (lBottom - lTop) / 2 + lTop

            ' Integer keys taken from lCount keep the pieces in insertion order for layout. A BW
            ' field with an expander uses two keys, one for the image and one for the text.
            Dim lComponentInfo As New SortedList
            Dim lThumbnails As New ArrayList
            Dim lComponentInfo2 As ComponentInformation
            Dim lCount As Integer = 1


            ' Each component becomes zero, one or two ComponentInformation entries, depending on
            ' its type and, for a BW field, on whether its hierarchy node shows an expander.
            For Each lComponent As RDCellComponent In iCell.Components.Values
                Dim lTextStyle As RDTextStyle = lComponent.VisibleFormat.TextStyle

                ' iRestrictBordersAndPadding  <- for retail we restrict the Fontsize
                'Also so the report Xml does not have to be saved
                If iRestrictBordersAndPadding Then
                    ' The original size is appended to the display text and the font is then
                    ' capped at 12. Example: a 16-point field is drawn at 12 points as "text (16
                    ' pt)".
                    lComponent.DisplayString &= " (" & lTextStyle.FontSize.ToString & " pt)"
                    lTextStyle.FontSize = System.Math.Min(lTextStyle.FontSize, 12)
                End If

                Select Case lComponent.Type
                    Case RDCellComponent.eComponentType.BWField
                        'check whether we need to display an expander
                        If Not lComponent.CellContext.HierNode Is Nothing AndAlso lComponent.CellContext.HierNode.HasExpander Then
                            ' The expander image is placed before the field text when the cell
                            ' context has a hierarchy node with an expander.
                            lComponentInfo.Add(lCount, ComponentInfoExpanderImage())
                            lCount += 1
                        End If
                        lComponentInfo.Add(lCount, ComponentInfoText(lComponent, lTextStyle))
                    Case RDCellComponent.eComponentType.CustomText, _
                    RDCellComponent.eComponentType.FilterElement, _
                    RDCellComponent.eComponentType.TextElement, _
                    RDCellComponent.eComponentType.VariableElement, _
                    RDCellComponent.eComponentType.ReportField
                        lComponentInfo.Add(lCount, ComponentInfoText(lComponent, lTextStyle))
                    Case RDCellComponent.eComponentType.Image, _
                    RDCellComponent.eComponentType.BWChart
                        'do it now
                        lComponentInfo2 = New ComponentInformation
                        ' Images become thumbnails sized ImageWidth by ImageHeight. They are
                        ' collected in lThumbnails so they can be disposed once drawing is done.
                        lComponentInfo2.mType = "IMAGE"
                        If Not lComponent.Image Is Nothing Then
                            lComponentInfo2.mImage = lComponent.Image.GetThumbnailImage(lComponent.ImageWidth, lComponent.ImageHeight, Nothing, Nothing)
                        Else
                            Log.Debug.Fail("should not happend here. image must be initialized", "")
                            ' With no image set, a thumbnail of the generated-chart image from the
                            ' shared list is used instead, at the same size.
                            lComponentInfo2.mImage = BExSharedImageList.Image(BExSharedImageList.BExImage.GeneratedChartImage).GetThumbnailImage(lComponent.ImageWidth, lComponent.ImageHeight, Nothing, Nothing)
                        End If
                        Log.Debug.Assert(lComponentInfo2.mImage.Width = lComponent.ImageWidth, "width mismatch", "")
                        Log.Debug.Assert(lComponentInfo2.mImage.Height = lComponent.ImageHeight, "height mismatch", "")
                        lComponentInfo.Add(lCount, lComponentInfo2)
                        lThumbnails.Add(lComponentInfo2.mImage)
                    Case RDCellComponent.eComponentType.ExpanderImage
                        lComponentInfo.Add(lCount, ComponentInfoExpanderImage())
                    Case Else
                        ' Unknown types add no entry, but lCount still advances. The gap in keys
                        ' does no harm, because only their order is used.
                        Log.Debug.Fail("What is it?", "")

                End Select
                lCount += 1
            Next


            ' Total width is the sum of the rounded widths. Components sit side by side on one
            ' line with no wrapping.
            Dim lFullWidth As Integer
            For Each lInfo As ComponentInformation In lComponentInfo.Values
                lFullWidth += CInt(lInfo.Width(g))
            Next

            'check for horizontal align
            Dim lXPos As Integer = 0
            ' Left alignment starts at lLeft. Centred alignment is clamped so it never starts
            ' before lLeft. Right alignment is not clamped: with lRight 95 and widths 30 and 40 it
            ' starts at 25, but a run wider than the content area starts left of lLeft.
            Select Case lFormat.CellStyle.HorizontalAlign
                Case RDCellStyle.eHAlignVal.BeginOfLine, RDCellStyle.eHAlignVal.Left
                    lXPos = lLeft
                Case RDCellStyle.eHAlignVal.Center
                    lXPos = lHCenter - CInt(lFullWidth / 2)
                    If lXPos < lLeft Then lXPos = lLeft
                Case RDCellStyle.eHAlignVal.EndOfLine, RDCellStyle.eHAlignVal.Right
                    lXPos = lRight - lFullWidth
                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select

            'for each info object, render info
            For Each lInfo As ComponentInformation In lComponentInfo.Values
                Dim lYPos As Integer = 0

                Select Case lFormat.CellStyle.VerticalAlign
                    Case RDCellStyle.eVAlignVal.Top
                        lYPos = lTop
                    Case RDCellStyle.eVAlignVal.Middle
                        lYPos = lVCenter - CInt(lInfo.Height(g) / 2)
                        If lYPos < lTop Then lYPos = lTop
                    Case RDCellStyle.eVAlignVal.Bottom
                        lYPos = lBottom - CInt(lInfo.Height(g))
                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select

                Select Case lInfo.mType
                    Case "TEXT"
                        ' Each text gets its own background rectangle before the string is drawn,
                        ' so a text style's background can differ from the cell's.
                        lBrush.Color = lInfo.mBackColor
                        g.FillRectangle(lBrush, lXPos, lYPos, lInfo.Width(g), lInfo.Height(g))
                        lBrush.Color = lInfo.mForeColor
                        g.DrawString(lInfo.mString, lInfo.mFont, lBrush, lXPos, lYPos)
                    Case "IMAGE"
                        g.DrawImage(lInfo.mImage, lXPos, lYPos, lInfo.mImage.Width, lInfo.mImage.Height)
                    Case Else
                        Log.Debug.Fail("not an option", "")
                End Select

                ' Advances by the same rounded width used for the total, so a right-aligned run
                ' ends exactly at lRight.
                lXPos += CInt(lInfo.Width(g))
            Next


            ' create cell borders
            If pRenderBorders Then
                ' Each styled edge is first painted white and then drawn in its border colour, so
                ' the gaps in dashed or dotted borders show white rather than the cell background.
                ' Borders are drawn after the content, so they cover anything that ran onto them.
                If lStyle.BorderStyleLead <> RDCellStyle.eBorderStyle.None Then
                    lBrush.Color = Color.White
                    g.FillRectangle(lBrush, 0, 0, lStyle.BorderWidthLead, lBitmap.Height)
                    lBrush.Color = lStyle.BorderColorLead
                    RenderBorder(g, lBrush, lStyle.BorderStyleLead, lStyle.BorderWidthLead, leBorderOrient.Vertical, 0, 0, lStyle.BorderWidthLead, lBitmap.Height)
                End If
                If lStyle.BorderStyleTrail <> RDCellStyle.eBorderStyle.None Then
                    lBrush.Color = Color.White
                    ' The trail border starts at lWidth1, the outer edge worked out earlier. The
                    ' bottom border likewise starts at lHeight1.
                    g.FillRectangle(lBrush, lWidth1, 0, lStyle.BorderWidthTrail, lBitmap.Height)
                    lBrush.Color = lStyle.BorderColorTrail
                    RenderBorder(g, lBrush, lStyle.BorderStyleTrail, lStyle.BorderWidthTrail, leBorderOrient.Vertical, lWidth1, 0, lStyle.BorderWidthTrail, lBitmap.Height)
                End If

                If lStyle.BorderStyleTop <> RDCellStyle.eBorderStyle.None Then
                    lBrush.Color = Color.White
                    g.FillRectangle(lBrush, 0, 0, lBitmap.Width, lStyle.BorderWidthTop)
                    lBrush.Color = lStyle.BorderColorTop
                    RenderBorder(g, lBrush, lStyle.BorderStyleTop, lStyle.BorderWidthTop, leBorderOrient.Horizontal, 0, 0, lBitmap.Width, lStyle.BorderWidthTop)
                End If
                If lStyle.BorderStyleBottom <> RDCellStyle.eBorderStyle.None Then
                    lBrush.Color = Color.White
                    g.FillRectangle(lBrush, 0, lHeight1, lBitmap.Width, lStyle.BorderWidthBottom)
                    lBrush.Color = lStyle.BorderColorBottom
                    RenderBorder(g, lBrush, lStyle.BorderStyleBottom, lStyle.BorderWidthBottom, leBorderOrient.Horizontal, 0, lHeight1, lBitmap.Width, lStyle.BorderWidthBottom)
                End If
            End If

            'mark paddings
            lBrush.Color = lStyle.BackgroundColor
            ' The four padding strips are repainted with the background colour after the content.
            ' This clips text or images that ran into the padding. The strips lie between the
            ' border edges; in the width-100 example the top strip runs from x 2 over 96 pixels.
            g.FillRectangle(lBrush, lWidth0, lHeight0, lWidth1 - lWidth0, lStyle.PaddingTop)
            g.FillRectangle(lBrush, lWidth0, lHeight0, lStyle.PaddingLead, lHeight1 - lHeight0)
            g.FillRectangle(lBrush, lRight, lHeight0, lStyle.PaddingTrail, lHeight1 - lHeight0)
            g.FillRectangle(lBrush, lWidth0, lHeight1 - lStyle.PaddingBottom, lWidth1 - lWidth0, lStyle.PaddingBottom)

            ' At verbose trace level each rendered canvas is saved as a PNG, named after the
            ' cell's left and top coordinates, under a bw folder in the temp path.
            If BExTrace.TrcApp.Level = TraceLevel.Verbose Then
                lBitmap.Save(BExFileServices.GetTempPathFN & "\bw\RD_canvas_" & iCell.GetCoordinates.Left & "x" & iCell.GetCoordinates.Top & ".png", Imaging.ImageFormat.Png)
            End If

            ' Once the cache holds more than 5000 entries it is emptied all at once and a debug
            ' failure is logged. The new bitmap is then added to the emptied cache.
            If mImageCache.Count > 5000 Then

                Log.Debug.Fail("Clearing Format Catalog Cache", "")
                mImageCache.Clear()
            End If

            If Not mImageCache.Contains(lKey) Then
                mImageCache.Add(lKey, lBitmap)
            End If

            ' Thumbnails are disposed only after drawing, since DrawImage needs them. Expander
            ' images from the shared list never enter lThumbnails, so they are not disposed here.
            For Each lThumb As Image In lThumbnails
                lThumb.Dispose()
            Next
            lBrush.Dispose()
            g.Dispose()

            ' The caller gets the same instance that was just cached. Disposing it would spoil
            ' every later cache hit for that key.
            Return lBitmap

        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expander pieces use the MoveFieldUp image from the shared list, and their size is that
    ''' image's size.
    ''' </summary>
    Private Shared Function ComponentInfoExpanderImage() As ComponentInformation
        Dim lInfo As New ComponentInformation
        lInfo.mType = "IMAGE"
        lInfo.mImage = BExSharedImageList.Image(BExSharedImageList.BExImage.MoveFieldUp)
        Return lInfo
    End Function
    ''' <summary>
    ''' Invalid fields get a Firebrick background so they stand out. Valid ones use the text style's
    ''' background. Font and text colour always come from the text style.
    ''' </summary>
    Private Shared Function ComponentInfoText(ByVal iField As RDCellComponent, ByVal iTextStyle As RDTextStyle) As ComponentInformation
        Dim lInfo As New ComponentInformation
        lInfo.mType = "TEXT"
        lInfo.mString = iField.DisplayString

        If iField.isValid Then
            lInfo.mBackColor = iTextStyle.BackgroundColor
        Else
            lInfo.mBackColor = Color.Firebrick
        End If
        lInfo.mFont = iTextStyle.Font(-1)
        lInfo.mForeColor = iTextStyle.TextColor
        Return lInfo
    End Function

    ''' <summary>
    ''' Draws a field background: a full fill, then a lead stripe iSelectionWidth wide, then, when
    ''' iWithTopBottom is True, 2-pixel bands at top, bottom and right. The bands are drawn last, so
    ''' they cover the ends of the stripe. Sizes are raised to at least 1, and the caller owns the
    ''' returned bitmap.
    ''' </summary>
    Public Shared Function RenderFieldBackgroundImage(ByVal iLeftColor As Color, ByVal iFillColor As Color, ByVal iHorColor As Color, _
        ByVal iSelectionWidth As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, _
        Optional ByVal iWithTopBottom As Boolean = True) As Image
        If iWidth <= 0 Then iWidth = 1
        If iHeight <= 0 Then iHeight = 1

        Dim lBitmap As New Bitmap(iWidth, iHeight)
        Dim g As Graphics = Graphics.FromImage(lBitmap)
        Dim lBrush As New SolidBrush(iFillColor)

        g.FillRectangle(lBrush, 0, 0, lBitmap.Width, lBitmap.Height)
        lBrush.Color = iLeftColor
        g.FillRectangle(lBrush, 0, 0, iSelectionWidth, lBitmap.Height)
        If iWithTopBottom Then
            lBrush.Color = iHorColor
            g.FillRectangle(lBrush, 0, 0, lBitmap.Width, 2)
            g.FillRectangle(lBrush, 0, lBitmap.Height - 2, lBitmap.Width, 2)
            g.FillRectangle(lBrush, lBitmap.Width - 2, 0, 2, lBitmap.Height)
        End If
        lBrush.Dispose()
        g.Dispose()
        Return lBitmap


    End Function

    ''' <summary>
    ''' BEx-Report Designer Method
    ''' Renders a border for a RDCells depending on the Borderstyle Enum.
    ''' Renders a dashed, dotted or solid border for a specifies RDCell
    ''' </summary>
    ''' <param name="g">Graphics object for rendering info</param>
    ''' <param name="iBrush">Brush to paint border</param>
    ''' <param name="iStyle">Borderstyle to specify the choice of borderappearence</param>
    ''' <param name="iBorderWidth">Borderwidth to rneder the border in the appropriate size</param>
    ''' <param name="iLeft">Left coordinates of the cell to specify the start rendering pos</param>
    ''' <param name="iTop">top coordinates of the cell and the start rendering pos</param>
    ''' <param name="iWidth">Width of the cell for the decision how many borders to draw</param>
    ''' <param name="iHeight">Height of the cell for the decision how many borders to draw</param>
    Private Shared Sub RenderBorder(ByVal g As Graphics, ByVal iBrush As Brush, ByVal iStyle As RDCellStyle.eBorderStyle, ByVal iBorderWidth As Integer, ByVal iOrientation As leBorderOrient, ByVal iLeft As Integer, ByVal iTop As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim lBreakHeight As Integer
        Dim lBreakWidth As Integer
        Dim lBreakFull As Integer

        ' None draws nothing, and Solid fills the whole rectangle. Only Dashed and Dotted use
        ' iOrientation, and for them iWidth or iHeight serves as the last start coordinate of the
        ' loop, not as a length.
        If iStyle = RDCellStyle.eBorderStyle.None Then Exit Sub
        If iStyle = RDCellStyle.eBorderStyle.Solid Then
            g.FillRectangle(iBrush, iLeft, iTop, iWidth, iHeight)
            Exit Sub
        End If

        ' Dashes are twice the border width long with a gap of one width, giving a period of three
        ' widths. Example: width 2 along a 100-pixel top edge gives 4-pixel dashes starting at 0,
        ' 6, 12 and so on up to 96; the dash at 96 reaches the bitmap edge.
        If iStyle = RDCellStyle.eBorderStyle.Dashed Then
            Select Case iOrientation
                Case leBorderOrient.Horizontal
                    lBreakWidth = iBorderWidth * 2
                    lBreakHeight = iBorderWidth
                    lBreakFull = lBreakWidth + iBorderWidth
                    For lBreakPos As Integer = iLeft To iWidth Step lBreakFull
                        g.FillRectangle(iBrush, lBreakPos, iTop, lBreakWidth, lBreakHeight)
                    Next
                Case leBorderOrient.Vertical
                    lBreakHeight = iBorderWidth * 2
                    lBreakWidth = iBorderWidth
                    lBreakFull = lBreakHeight + iBorderWidth
                    For lBreakPos As Integer = iTop To iHeight Step lBreakFull
                        g.FillRectangle(iBrush, iLeft, lBreakPos, lBreakWidth, lBreakHeight)
                    Next
                Case Else
                    Log.Debug.Fail("unknown orientation", "")
            End Select
            Exit Sub
        End If


        ' Dots are width by width with a gap of one width, giving a period of two widths. Widths
        ' up to 5 are drawn as squares and larger ones as ellipses. Example: width 4 puts squares
        ' at 0, 8, 16 and so on.
        If iStyle = RDCellStyle.eBorderStyle.Dotted Then
            Select Case iOrientation
                Case leBorderOrient.Horizontal
                    lBreakWidth = iBorderWidth
                    lBreakHeight = iBorderWidth
                    lBreakFull = lBreakWidth * 2
                    For lBreakPos As Integer = iLeft To iWidth Step lBreakFull
                        If iBorderWidth <= 5 Then
                            g.FillRectangle(iBrush, lBreakPos, iTop, lBreakWidth, lBreakHeight)
                        Else
                            g.FillEllipse(iBrush, lBreakPos, iTop, lBreakWidth, lBreakHeight)
                        End If
                    Next
                Case leBorderOrient.Vertical
                    lBreakWidth = iBorderWidth
                    lBreakHeight = iBorderWidth
                    lBreakFull = lBreakHeight * 2
                    For lBreakPos As Integer = iTop To iHeight Step lBreakFull
                        If iBorderWidth <= 5 Then
                            g.FillRectangle(iBrush, iLeft, lBreakPos, lBreakWidth, lBreakHeight)
                        Else
                            g.FillEllipse(iBrush, iLeft, lBreakPos, lBreakWidth, lBreakHeight)
                        End If
                    Next
                Case Else
                    Log.Debug.Fail("unknown orientation", "")
            End Select
            Exit Sub
        End If


        ' Any other style value logs a debug failure and draws nothing.
        Log.Debug.Fail("unknown style", "")
    End Sub

#Region "Cache"
    ''' <summary>
    ''' Cache of rendered cell bitmaps keyed by ToVisualizedString. It is emptied when it grows past
    ''' 5000 entries, and ClearCommon leaves it as it is.
    ''' </summary>
    Private Shared mImageCache As New Hashtable
    ''' <summary>
    ''' True draws borders inside the bitmap. False makes RenderImageForCell shrink the bitmap by
    ''' the border widths and skip border drawing.
    ''' </summary>
    Private Shared pRenderBorders As Boolean = True
#End Region
#End Region

End Class
