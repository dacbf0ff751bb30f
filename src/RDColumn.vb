' Models one column of a block as the set of cells that sit at the same position in each row, kept
' in pCells and ordered from item 1 (top) to item Count (bottom). Most reads are combined from
' those cells: height is their sum, width comes from the first cell, and formats are merged. Most
' writes are passed on to each cell or to its parent RDRow. The block is always reached through
' the first cell, so nearly every member needs at least one collected cell. Structural edits
' (insert, delete) work row by row with RDCommon.SuppressEvents raised, then restore the flag,
' fire OnElementChanged and rebuild merge information from the block's distinct row patterns. The
' context menu ties these edits to user actions.
Imports System.Drawing
Imports System.Xml
Imports com.sap.bi.et.common.appl

Public Class RDColumn
    Inherits RDbElement

    ''' <summary>
    ''' Column index shared by all cells of this column inside their rows; it is the source position
    ''' for RDRow.MoveChild and the anchor for RDRow.InsertColumn.
    ''' </summary>
    Private pColPosition As Integer
    ''' <summary>
    ''' One cell per row, filled either by RDRow.CollectCells or by AddCell; it is also the child
    ''' collection returned by GetChildCollection, so every aggregate property iterates over it.
    ''' </summary>
    Private pCells As New RDCells

    'only used to load the object from the report-file
    Public Sub New(ByVal iColumn As Integer)
        MyBase.New()

        Try
            ' Takes this column's pGuid out of the common element list; any exception is only
            ' logged, so construction always goes on to store the position.
            RDReportCommon.Elements_Remove(pGuid)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

        pColPosition = iColumn
    End Sub

    'only used to create new object (collect cell objects)
    Public Sub New(ByVal iRows As RDRows, ByVal iColumn As Integer)
        MyBase.New()

        Try
            RDReportCommon.Elements_Remove(pGuid)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

        pColPosition = iColumn

        For Each lRow As RDRow In iRows.Values
            lRow.CollectCells(pCells, iColumn)
        Next

        ' The arguments are ignored by the override, which reads the bounds from the first and
        ' last collected cells; iRows must therefore yield at least one cell.
        setCoordinates(0, 0)
    End Sub

    ''' <summary>
    ''' RDColumn.Format (getter)
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            ' Merges the formats of all cells: every cell's format goes through AddFormat, and a
            ' cell's style objects are taken whenever Result still has no cell or text style at
            ' that point, so the first cell that supplies a style usually decides it.
            Dim Result As New RDFormat

            ' collect all formats
            For Each lEntry As DictionaryEntry In GetChildCollection
                Dim lFormat As RDFormat = RDReportCommon.cRDCell(lEntry.Value).Format
                Result.AddFormat(lFormat)
                If Not Result.HasCellStyle Then
                    Result.CellStyle = lFormat.CellStyle
                End If
                If Not Result.HasTextStyle Then
                    Result.TextStyle = lFormat.TextStyle
                End If
            Next

            ' The result is not attached to this column, unlike MasterFormat and MergedFormat,
            ' which set the owner to Me and hook events onto it.
            Result.OwnerElement = Nothing

            Return Result
        End Get
        Set(ByVal value As RDFormat)
            ' Assigns the same format object to every cell of the column.
            For Each lEntry As DictionaryEntry In GetChildCollection
                RDReportCommon.cRDCell(lEntry.Value).Format = value
            Next
        End Set
    End Property

    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            ' Uses the same merge rule as Format, but reads each cell's FormatForToolbarCommands.
            Dim Result As New RDFormat

            ' collect all formats
            For Each lEntry As DictionaryEntry In GetChildCollection
                Dim lFormat As RDFormat = RDReportCommon.cRDCell(lEntry.Value).FormatForToolbarCommands
                Result.AddFormat(lFormat)
                If Not Result.HasCellStyle Then
                    Result.CellStyle = lFormat.CellStyle
                End If
                If Not Result.HasTextStyle Then
                    Result.TextStyle = lFormat.TextStyle
                End If
            Next

            Result.OwnerElement = Nothing

            Return Result
        End Get
    End Property

    Public Overrides ReadOnly Property MasterFormat() As RDFormat
        Get
            ' Merges each cell's MasterFormat; styles are taken through Clone rather than as the
            ' cell's own style objects.
            Dim Result As New RDFormat

            ' collect all formats
            For Each lEntry As DictionaryEntry In GetChildCollection
                Dim lFormat As RDFormat = RDReportCommon.cRDCell(lEntry.Value).MasterFormat
                Result.AddFormat(lFormat)
                If Not Result.HasCellStyle Then
                    Result.CellStyle = lFormat.CellStyle.Clone(False)
                End If
                If Not Result.HasTextStyle Then
                    Result.TextStyle = lFormat.TextStyle.Clone
                End If
                Result.AddFormat(RDReportCommon.cRDCell(lEntry.Value).MasterFormat)
            Next

            ' Owned by the column and wired through AddEventsToFormat, so this result is linked to
            ' the column rather than to any single cell.
            Result.OwnerElement = Me

            AddEventsToFormat(Result)

            ' After merging, both styles are expected; if one is still missing, this is only
            ' logged and the incomplete format is still returned.
            If Not Result.HasCellStyle Then
                Log.Debug.Fail("not allowed. the format has to be full", "")
            End If

            If Not Result.HasTextStyle Then
                Log.Debug.Fail("not allowed. the format has to be full", "")
            End If

            Return Result
        End Get
    End Property

    Public Overrides Property OwnFormat() As RDFormat
        Get
            ' A column keeps no format of its own, so reading gives a new empty RDFormat; the
            ' setter passes the value on to each cell's OwnFormat.
            Return New RDFormat(Nothing) ' empty format 
        End Get
        Set(ByVal value As RDFormat)
            ' this works also for builtin/user-defined formats.
            Log.Debug.Fail("who uses this function", "")
            For Each lEntry As DictionaryEntry In GetChildCollection
                RDReportCommon.cRDCell(lEntry.Value).OwnFormat = value
            Next
        End Set
    End Property

    Public Overrides ReadOnly Property MergedFormat() As RDFormat
        Get
            ' Same merge as MasterFormat, but built from each cell's MergedFormat.
            Dim Result As New RDFormat

            ' collect all formats
            For Each lEntry As DictionaryEntry In GetChildCollection
                Dim lFormat As RDFormat = RDReportCommon.cRDCell(lEntry.Value).MergedFormat
                Result.AddFormat(lFormat)
                If Not Result.HasCellStyle Then
                    Result.CellStyle = lFormat.CellStyle.Clone(False)
                End If
                If Not Result.HasTextStyle Then
                    Result.TextStyle = lFormat.TextStyle.Clone
                End If
            Next

            Result.OwnerElement = Me

            AddEventsToFormat(Result)

            If Not Result.HasCellStyle Then
                Log.Debug.Fail("not allowed. the format has to be full", "")
            End If

            If Not Result.HasTextStyle Then
                Log.Debug.Fail("not allowed. the format has to be full", "")
            End If

            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Left and Right borders go on every cell; Top only on item 1 and Bottom only on item Count.
    ''' With four cells, Top styles cell 1, Bottom styles cell 4, and Left/Right style all four. An
    ''' empty column skips Top and Bottom.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        With pCells
            Select Case iBorderType
                Case RDReportCommon.eBorderOrientation.Left
                    For Each lCell As RDCell In .Values
                        lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    Next
                Case RDReportCommon.eBorderOrientation.Right
                    For Each lCell As RDCell In .Values
                        lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    Next
                Case RDReportCommon.eBorderOrientation.Top
                    If .Count > 0 Then
                        RDReportCommon.cRDCell(.Item(1)).Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    End If
                Case RDReportCommon.eBorderOrientation.Bottom
                    If .Count > 0 Then
                        RDReportCommon.cRDCell(.Item(.Count)).Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    End If
                Case RDReportCommon.eBorderOrientation.None, RDReportCommon.eBorderOrientation.All
                    ' None and All both recurse once per side, so the four calls together produce
                    ' a full frame around the column.
                    ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Case Else
                    Log.Trace.Fail("NI", "")
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Only horizontal separators exist inside a column: Top goes on items 2..Count and Bottom on
    ''' 1..Count-1. With three cells, Top is set on cells 2 and 3 and Bottom on cells 1 and 2. With
    ''' one cell neither loop runs.
    ''' </summary>
    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        With pCells
            Select Case iBorderType
                Case RDReportCommon.eBorderOrientation.Top
                    For i As Integer = 2 To .Count
                        RDReportCommon.cRDCell(.Item(i)).Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    Next
                Case RDReportCommon.eBorderOrientation.Bottom
                    For i As Integer = 1 To .Count - 1
                        RDReportCommon.cRDCell(.Item(i)).Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    Next
                Case Else
                    ' Left and Right have no internal meaning here (HasVerticalInternalBorders is
                    ' False), so they, like any other value, are only logged.
                    Log.Trace.Fail("NI", "")
            End Select
        End With
    End Sub

    Public Overrides Property Height() As Integer
        Get
            ' The column is as tall as all of its cells stacked; an empty column gives 0.
            Dim lHeight As Integer = 0
            For Each lCell As RDCell In pCells.Values
                lHeight += lCell.Height
            Next
            Return lHeight
        End Get
        Set(ByVal value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    Public Overrides Property Width() As Integer
        Get
            ' All cells are expected to share one width, so the first cell by index 0 stands for
            ' the column. An empty column logs and returns -1.
            If pCells.Count > 0 Then
                Return RDReportCommon.cRDCell(pCells.GetByIndex(0)).Width
            End If
            Log.Debug.Fail("no cells?", "")
            Return -1
        End Get
        Set(ByVal value As Integer)
            ' Keeps the cells aligned by writing the same width into every cell.
            For Each lCell As RDCell In pCells.Values
                lCell.Width = value
            Next
        End Set
    End Property

    Public Overrides Property DisplayString() As String
        Get
            Return "Column"
        End Get
        Set(ByVal value As String)
            Log.Debug.Fail("NIY", "")
        End Set
    End Property

    Public Overrides ReadOnly Property Maximum() As Integer
        Get
            Dim Result As Integer
            Try
                ' Takes the cell count of the block's row 1, that is the number of columns in the
                ' block. Any exception is logged and the default 0 is returned.
                Result = RDReportCommon.cRDRow(GetCorrespondingBlock.GetRows(1)).getCells.Count
            Catch ex As Exception
                Log.Debug.Exception(ex, Nothing)
            End Try
            Return Result
        End Get
    End Property

    Public Overrides ReadOnly Property Minimum() As Integer
        Get
            ' Column positions start at 1, matching the 1-based pColPosition.
            Return 1
        End Get
    End Property

    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Log.Debug.Fail("NIY", "")
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Log.Debug.Fail("NIY", "")
            Return Nothing
        End Get
    End Property

    Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Log.Debug.Fail("NIY", "")
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Log.Debug.Fail("NIY", "")
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return Me.GetType
        End Get
    End Property

    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pColPosition
        End Get
        Set(ByVal value As Integer)
            ' Each parent row moves its child from the old position to the new one before
            ' pColPosition is updated, because MoveChild needs the old value as source.
            For Each lCell As RDCell In pCells.Values
                RDReportCommon.cRDRow(lCell.Parent).MoveChild(pColPosition, value)
            Next
            pColPosition = value
        End Set
    End Property

    Public Overrides ReadOnly Property SectionType() As String
        Get
            Log.Debug.Fail("NIY", "")
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return pCells
        End Get
    End Property

    Public Overrides Property Name() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overrides Property Parent() As IRD_Element
        Get
            ' A column has no stored parent; it reports the block its first cell belongs to.
            Return GetCorrespondingBlock
        End Get
        Set(ByVal value As IRD_Element)
            Log.Debug.Fail("NIY", "")
        End Set
    End Property

    Public Overrides ReadOnly Property DataProviderId() As Integer
        Get
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property GetCorrespondingBlock() As RDBlock
        Get
            ' Needs at least one cell; item 1 is the only link from a column to its block.
            Return RDReportCommon.cRDCell(pCells(1)).GetCorrespondingBlock
        End Get
    End Property

    Public ReadOnly Property getCells() As RDCells
        Get
            Return pCells
        End Get
    End Property

    Public Sub AddCell(ByVal lCell As RDCell)
        pCells.Add(lCell)
    End Sub

    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanBorder() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanCopy() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            ' Pasting into a column is only offered for a selection element.
            If TypeOf (iElement) Is RDSelection Then Return True
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanInsert() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasHorizontalInternalBorders() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property HasVerticalInternalBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            Dim Result As Boolean
            ' True if any cell reports components; all cells are visited and an empty column gives
            ' False.
            For Each lEntry As DictionaryEntry In GetChildCollection
                Result = Result OrElse RDReportCommon.cRDbElement(lEntry.Value).HasComponents
            Next
            Return Result
        End Get
    End Property

    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Dim Result As Boolean
            ' Same OR as HasComponents, but it stops at the first cell with merged cells.
            For Each lEntry As DictionaryEntry In GetChildCollection
                Result = Result OrElse RDReportCommon.cRDbElement(lEntry.Value).HasMergedCells
                If Result Then Exit For
            Next
            Return Result
        End Get
    End Property

    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As XmlElement)
        Log.Debug.Fail("NIY", "")
    End Sub

    Public Overrides Sub Deserialize(ByVal iNode As XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        Log.Debug.Fail("NIY", "")
    End Sub

    ''' <summary>
    ''' Builds the popup from scratch on each call. Debug mode adds the properties item, a width
    ''' dialog and an Insert submenu; outside debug mode only the multi-column insert is shown, at
    ''' top level.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        ' create a new menu
        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem

        ' Copy/paste entries come first so they head the menu.
        AddCopyPasteMenu()

        Dim lAdd As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

        If RDCommon.DebugMode Then
            Dim lElementPropertiesItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(lElementPropertiesItem)

            lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lAdd.Text = RDCommon.GetTextFromBW("405", "Width", "", "", "", "") + "..."
            AddHandler lAdd.Click, AddressOf ContextMenu_SetWidth
            pContextMenu.ParentBarItem.Items.Add(lAdd)
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If
        ' Merge is only offered when a range over this column's bounds and cells allows merging.
        If CanMerge Then
            lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem()
            lAdd.Text = RDCommon.GetTextFromBW("266", "Merge Cells", "", "", "", "")
            lAdd.ImageList = RDCommon.GlobalImageList
            lAdd.ImageIndex = 155
            AddHandler lAdd.Click, AddressOf MergeColumn
            pContextMenu.ParentBarItem.Items.Add(lAdd)
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If

        Dim lInsertMenu As New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        If RDCommon.DebugMode Then
            lInsertMenu.Text = RDCommon.GetTextFromBW("250", "Insert", "", "", "", "")
            pContextMenu.ParentBarItem.Items.Add(lInsertMenu)

            lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lAdd.Text = RDCommon.GetTextFromBW("006", "Insert Column", "", "", "", "") + " " + RDCommon.GetTextFromBW("039", "(left)", "", "", "", "")
            AddHandler lAdd.Click, AddressOf InsertColumnLeft
            lInsertMenu.Items.Add(lAdd)

            lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lAdd.Text = RDCommon.GetTextFromBW("006", "Insert Column", "", "", "", "") + " " + RDCommon.GetTextFromBW("040", "(right)", "", "", "", "")
            AddHandler lAdd.Click, AddressOf InsertColumnRight
            lInsertMenu.Items.Add(lAdd)
        End If

        lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lAdd.Text = RDCommon.GetTextFromBW("228", "Insert Columns") + " ..."
        AddHandler lAdd.Click, AddressOf InsertColumns
        ' In debug mode the multi-column insert joins the Insert submenu created above; otherwise
        ' it goes straight into the main menu.
        If RDCommon.DebugMode Then
            lInsertMenu.Items.Add(lAdd)
        Else
            pContextMenu.ParentBarItem.Items.Add(lAdd)
        End If

        lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lAdd.Text = RDCommon.GetTextFromBW("800", "Fit Width to Page", "", "", "", "")
        AddHandler lAdd.Click, AddressOf ContextMenu_FitWidthToPageMargins
        pContextMenu.ParentBarItem.Items.Add(lAdd)

        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

        lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lAdd.Text = RDCommon.GetTextFromBW("008", "Delete Column", "", "", "", "")
        lAdd.ImageList = RDCommon.GlobalImageList
        lAdd.ImageIndex = 10
        AddHandler lAdd.Click, AddressOf ContextMenuDeleteColumn
        pContextMenu.ParentBarItem.Items.Add(lAdd)

        lAdd = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lAdd.Text = RDCommon.GetTextFromBW("456", "Delete Contents", "", "", "", "") + "..."
        AddHandler lAdd.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lAdd)

        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

        Const TRUE_ As Boolean = True
        ' The format section of the menu is taken from the toolbar format of this element.
        Dim lFormat As RDFormat = Me.ToolbarFormat(TRUE_)

        Dim lCanFormat As Boolean = True
        ' Text style editing is only allowed when at least one cell has components; this flag is
        ' passed both to the format and to the restricted menu.
        If Not HasComponents Then
            lCanFormat = False
        End If
        lFormat.CanEditTextStyle = lCanFormat

        If Not lFormat Is Nothing Then
            Dim lFormatMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = lFormat.getContextMenuRestricted(TRUE_, lCanFormat, TRUE_)

            ' Moves the format menu's items into this menu one by one. Each item is removed from
            ' the format menu first, so the next one is always at index 0, and the loop ends when
            ' the format menu is empty.
            While lFormatMenu.ParentBarItem.Items.Count > 0
                Dim lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = lFormatMenu.ParentBarItem.Items(0)
                lFormatMenu.ParentBarItem.Items.Remove(lItem)
                pContextMenu.ParentBarItem.Items.Add(lItem)
            End While
        End If

        If RDCommon.Trace.Recorder.RecordTrace Then
            ' When trace recording is on, the menu is registered under the block's position and
            ' the column's left coordinate.
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "COLUMN", GetCorrespondingBlock.PositionInCollection.ToString, GetCoordinates.Left.ToString, "X")
        End If
    End Sub

    Public Sub ContextMenuDeleteColumn(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Check Replication
        For Each lCell As RDCell In pCells.Values
            If lCell.isMergedMaster Then
                Message.Info(RDCommon.GetTextFromBW("770", "Delete Column", "", "", "", ""), RDCommon.GetTextFromBW("767", "Action cannot be performed.", "", "", "", "") + vbNewLine + RDCommon.GetTextFromBW("768", "Area contains merged cells.", "", "", "", ""))
                Exit Sub
            End If
        Next

        'Cause this is the last column in the section: 
        If GetCorrespondingBlock.GetColumns.Count = 1 Then

            Dim lAnswer As String = RDCommon.GetTextFromBW("608", "This is the last Column in this Section.", "", "", "", "") + " "
            lAnswer = lAnswer + RDCommon.GetTextFromBW("605", "Do you really want to delete this Section?", "", "", "", "")
            If Message.QuestionYesNo(RDCommon.GetTextFromBW("008", "Delete Column", "", "", "", ""), lAnswer) = MsgBoxResult.Yes Then
                RDReportCommon.Controller.RDControl.MainDocument.CurrentSelection = New RDSelection(GetCorrespondingBlock)
                RDReportCommon.Controller.DeleteBlock(True)
            End If
            Exit Sub
        End If

        ' start display of progress
        RDReportCommon.OnStartProcessing()
        'change document text to "delete column"
        RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("008", "Delete Column", "", "", "", ""), 0)

        ' suppress events (inclusive SetDirty !)
        Dim lLastSuppressEvents As Boolean
        ' The caller's suppression state is saved so it can be put back after the loop, keeping an
        ' outer suppression intact.
        lLastSuppressEvents = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        ' delete the rows one-by-one
        For Each lCell As RDCell In pCells.Values
            Dim lRow As RDRow = lCell.Parent
            ' Each row deletes by the cell's own PositionInCollection rather than pColPosition, so
            ' the cell actually found in that row is removed.
            lRow.DeleteColumn(lCell.PositionInCollection)
        Next

        ' Restored before the check below, so notifications and the merge update only run when the
        ' caller had not suppressed events.
        RDCommon.SuppressEvents = lLastSuppressEvents

        ' make sure to set Grids' maximum and value properties.
        RDReportCommon.OnStopProcessing()

        RDReportCommon.OnClearSelection()

        ' now we changed the complete document ...
        If Not RDCommon.SuppressEvents Then
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, GetCorrespondingBlock, Nothing)

            'Update Rowpatterns
            Dim lRowpatterns As New RDRowpatterns
            'Update RowPatternsCollection
            Dim lRows As RDRows = GetCorrespondingBlock.GetRows
            ' Gathers the distinct row patterns of the remaining rows so that each pattern's merge
            ' information is rebuilt once.
            For Each lRow As RDRow In lRows.Values
                If Not lRowpatterns.ContainsValue(lRow.GetRowPattern) Then
                    lRowpatterns.Add(lRow.GetRowPattern)
                End If
            Next
            lLastSuppressEvents = RDCommon.SuppressEvents
            ' The merge update runs with events suppressed so it does not trigger separate
            ' notifications before the final redraw.
            RDCommon.SuppressEvents = True
            lRowpatterns.UpdateMergeInformation()
            RDCommon.SuppressEvents = lLastSuppressEvents

            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Data Or RDCommon.RedrawMode.Grid, GetCorrespondingBlock, Nothing)
        End If
    End Sub

    Private Sub InsertColumnLeft(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InsertColumnLocal(RDReportCommon.InsertDirection.Left)
    End Sub

    Private Sub InsertColumnRight(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InsertColumnLocal(RDReportCommon.InsertDirection.Right)
    End Sub

    Private Sub InsertColumns(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Stored before the dialog. It is restored in UpdateMergesAndFireChange on success or in
        ' the Catch block on failure; a cancelled dialog leaves the flag untouched.
        Dim bLastSuppressEvents As Boolean = RDCommon.SuppressEvents
        Try
            Dim frm As New frmInsertRowsCols
            frm.InsertionType = frmInsertRowsCols.eInsertionType.Columns
            Dim DialogResult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.OK
            ' In unit test mode no modal dialog is shown; ProcessOffline fills the form and the
            ' result stays OK.
            If Not Log.Trace.UnitTestsMode Then
                DialogResult = frm.ShowDialog(RDReportCommon.Controller.RDControl)
            Else
                'avoid showDialog in UnitTests
                frm.ProcessOffline()
            End If
            If DialogResult = System.Windows.Forms.DialogResult.OK Then
                If RDCommon.Trace.Recorder.RecordTrace Then RDCommon.Trace.Recorder.AddTraceInfo(frm.NumberOfRowsCols & "\" & frm.Direction.ToString)
                RDCommon.SuppressEvents = True
                ' The defaults are overwritten at once by the dialog's values; only Left or Right
                ' are valid directions here, which the assertion checks.
                Dim NumberOfCols As Integer = 2
                Dim Dir As RDReportCommon.InsertDirection = RDReportCommon.InsertDirection.Below
                NumberOfCols = frm.NumberOfRowsCols
                Dir = frm.Direction
                Log.Trace.Assert(Dir = RDReportCommon.InsertDirection.Left OrElse Dir = RDReportCommon.InsertDirection.Right, "No information provided")
                If NumberOfCols > 0 Then

                    RDReportCommon.OnStartProcessing()
                    ' Inserts one column per requested count, always relative to this column's
                    ' unchanged pColPosition; for example a count of 3 calls InsertColumn three
                    ' times.
                    For i As Integer = 1 To NumberOfCols
                        InsertColumn(Dir)
                    Next
                    RDReportCommon.OnStopProcessing()

                    RDReportCommon.OnClearSelection()

                    ' now we changed the complete document ...
                    UpdateMergesAndFireChange(bLastSuppressEvents)

                Else
                    Log.Debug.Fail("how possible?", "")
                End If
            ElseIf DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Else
                Log.Trace.Fail("NI", "")
            End If
        Catch exc As Exception
            Log.Trace.Exception(exc, Nothing)
            RDCommon.SuppressEvents = bLastSuppressEvents
        End Try
    End Sub


    ''' <summary>
    ''' Single-column insert behind the debug Left/Right menu items, with progress text and events
    ''' suppressed during the change.
    ''' </summary>
    Private Sub InsertColumnLocal(ByVal iDirection As RDReportCommon.InsertDirection)
        Dim bLastSuppressEvents As Boolean = RDCommon.SuppressEvents
        Try
            RDReportCommon.OnStartProcessing()
            RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("006", "Insert Column", "", "", "", ""), 0)

            RDCommon.SuppressEvents = True

            InsertColumn(iDirection)

            RDReportCommon.OnStopProcessing()

            RDReportCommon.OnClearSelection()

            ' now we changed the complete document ...
            UpdateMergesAndFireChange(bLastSuppressEvents)

        Catch exc As Exception
            Log.Trace.Exception(exc, Nothing)
            RDCommon.SuppressEvents = bLastSuppressEvents
        End Try
    End Sub

    Private Sub InsertColumn(ByVal iDirection As RDReportCommon.InsertDirection)
        ' Every row of the block gets a new cell next to pColPosition in the given direction,
        ' created with this column's width.
        For Each lRow As RDRow In RDReportCommon.cRDCell(pCells(1)).GetCorrespondingBlock.GetRows.Values
            lRow.InsertColumn(pColPosition, iDirection, Me.Width)
        Next
    End Sub

    Private Sub UpdateMergesAndFireChange(ByVal lLastSuppressEvents As Boolean)
        ' Restores the saved flag first, then notifies without checking it. It rebuilds merge
        ' information for each distinct row pattern under suppression and ends with a Data and
        ' Selection redraw, where the delete path redraws Data and Grid.
        RDCommon.SuppressEvents = lLastSuppressEvents

        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, GetCorrespondingBlock, Nothing)

        'Update Rowpatterns
        Dim lRowpatterns As New RDRowpatterns
        'Update RowPatternsCollection
        Dim lRows As RDRows = GetCorrespondingBlock.GetRows
        For Each lRow As RDRow In lRows.Values
            If Not lRowpatterns.ContainsValue(lRow.GetRowPattern) Then
                lRowpatterns.Add(lRow.GetRowPattern)
            End If
        Next
        lLastSuppressEvents = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        lRowpatterns.UpdateMergeInformation()
        RDCommon.SuppressEvents = lLastSuppressEvents

        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Data Or RDCommon.RedrawMode.Selection, GetCorrespondingBlock, Nothing)
    End Sub

    Private Sub ContextMenu_SetWidth(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Despite its name, this variable holds the requested width; the value read from
            ' Height is always replaced by the parsed input or the method exits first.
            Dim lNewHeight As Integer

            ' The prompt is prefilled with the current width as text.
            Dim lNewValue As String = Message.Input(RDCommon.GetTextFromBW("405", "Width", "", "", "", ""), _
                                                    RDCommon.GetTextFromBW("UT?", "Input new width (in pixels)", "", "", "", ""), _
                                                    CStr(Width))
            lNewHeight = Height
            Try
                ' Input that is not an integer shows a message and leaves the width unchanged.
                lNewHeight = Integer.Parse(lNewValue)

            Catch ex As Exception
                Message.Info(RDCommon.GetTextFromBW("405", "Width", "", "", "", ""), _
                             RDCommon.GetTextFromBW("UT?", "New value is incorrect. Integer value is required.", "", "", "", ""))
                Exit Sub
            End Try
            ' Zero or negative widths are rejected the same way.
            If lNewHeight <= 0 Then
                Message.Info(RDCommon.GetTextFromBW("405", "Width", "", "", "", ""), _
                             RDCommon.GetTextFromBW("UT?", "New value is incorrect. Value must be greater than 0.", "", "", "", ""))
                Exit Sub
            End If

            ' The width is only written and the grid redrawn when the value actually changes; the
            ' trace records YES for a change and CANCEL for an unchanged value.
            If Width <> lNewHeight Then
                If RDCommon.Trace.Recorder.RecordTrace Then
                    RDCommon.Trace.Recorder.AddTraceInfo(CStr(lNewHeight) + "\YES")
                End If
                Width = lNewHeight
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, GetCorrespondingBlock, Nothing)
            Else
                If RDCommon.Trace.Recorder.RecordTrace Then
                    RDCommon.Trace.Recorder.AddTraceInfo(CStr(lNewHeight) + "\CANCEL")
                End If
            End If
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub ContextMenu_FitWidthToPageMargins(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FitWidthToPageMargins()
    End Sub

    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Log.Debug.Fail("NIY", "")
        Return Nothing
    End Function

    ''' <summary>
    ''' The arguments are ignored. Top is fixed at 0, Left comes from item 1, and Bottom and Right
    ''' from item Count, so the box runs from the first cell to the last.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        pCoordinates.Top = 0
        pCoordinates.Left = RDReportCommon.cRDCell(pCells(1)).GetCoordinates.Left
        pCoordinates.Bottom = RDReportCommon.cRDCell(pCells(pCells.Count)).GetCoordinates.Bottom
        pCoordinates.Right = RDReportCommon.cRDCell(pCells(pCells.Count)).GetCoordinates.Right
    End Sub

    Public Overrides ReadOnly Property ChangePosition() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub SetPositionInCollection(ByVal iPosition As Integer)
        Log.Debug.Fail("NIY", "")
    End Sub

    Public ReadOnly Property CanMerge() As Boolean
        Get
            ' The range is built from the column's bounds, cells and size, and it decides whether
            ' the cells can be merged.
            Dim lRange As New RDRange(GetCoordinates, pCells, Width, Height)
            Return lRange.CanMerge
        End Get
    End Property

    Public Sub MergeColumn(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Merges the column's cells as one range, then redraws data and grid of the block.
        Dim lRange As New RDRange(GetCoordinates, pCells, Width, Height)
        lRange.Merge()
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Data Or RDCommon.RedrawMode.Grid, GetCorrespondingBlock, Nothing)
    End Sub

    Public Overrides Sub Copy(ByVal iCutMode As Boolean)
        ' Copying or cutting places a selection that wraps this column on the clipboard; iCutMode
        ' marks it as a cut.
        Dim lSelection As New RDSelection(Me)
        RDClipBoard.SetClipBoardEntry(lSelection, iCutMode)
    End Sub

    Public Overrides Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean)
        ' The block does the paste at this column's coordinates.
        GetCorrespondingBlock.PasteAt(iElement, iCut, iOnlyContents, GetCoordinates)
    End Sub

    Public Sub FitWidthToPageMargins()
        Try
            Dim lNewWidth As Integer
            ' The printable width is the page width in pixels minus the left and right margins.
            Dim lWidthPageMargins As Integer = RDReportCommon.Report.PageSetup.WidthPixel - RDReportCommon.Report.PageSetup.MarginLeft - RDReportCommon.Report.PageSetup.MarginRight
            ' The column takes up whatever the block is short of or over: with 700 printable
            ' pixels, a 600-pixel block and a 100-pixel column, the new width is 700 - 600 + 100 =
            ' 200, and the block then measures 700.
            lNewWidth = lWidthPageMargins - GetCorrespondingBlock.Width + Width
            ' The width is only applied when it changes and stays positive; with a 900-pixel block
            ' and a 100-pixel column the result is -100 and nothing changes.
            If Not Width = lNewWidth And lNewWidth > 0 Then
                Width = lNewWidth
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, GetCorrespondingBlock, Nothing)
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub
End Class
