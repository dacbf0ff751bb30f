' A Windows Forms user control that shows one report block's rows in GridControl1, or, without a
' block, a bare set of header or footer rows. It hosts an RDHierCellLabel in each rendered model
' cell and turns grid selection, mouse, keyboard, drag-and-drop, resize and hide events into model
' changes. UpdateView rebuilds the whole grid and fills two hash tables that map a cell's Guid to
' its grid position and to its label. UpdateGridElement, SelectElement and the cell-label events
' then work on single cells through those tables, so UpdateView with iInitial True has to run
' before them. User actions build an RDSelection in pCurSelection, raise ElementSelected and
' report changes through RDReportCommon.OnElementChanged. Programmatic grid changes are wrapped in
' the shared RDCommon.SuppressEvents flag, saved and restored around each change, and in
' pUpdating, so the grid's own selection and size events do not feed them back into the model.
Option Explicit On 

Imports System.ComponentModel

Imports com.sap.bi.et.common.appl
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools



#Region "RDGrid Class"

''' <summary>
''' Model objects come from Rows: grid row n and grid column m index straight into Rows.Item(n) and
''' that row's getCells.Item(m), starting at 1. Grid row 0 and column 0 are headers with no model
''' object behind them. The resize and hide handlers write into the model with SuppressEvents set
''' and then report the change once through RDReportCommon.OnElementChanged.
''' </summary>
Public Class RDGrid
    Inherits System.Windows.Forms.UserControl

#Region "Initialization"
    'local Variables
    Private pRepository As RDGridRepository = New RDGridRepository
    Private pReport As RDReport
    ''' <summary>
    ''' Set while this control itself rewrites the grid: in UpdateView, in SelectElement, in the
    ''' outermost UpdateGridElement call, and in the unhide loops of ColsHidden and RowsHidden. The
    ''' resize and hide handlers return at once while it is set, so sizes the code pushes into the
    ''' grid are not written back into the model.
    ''' </summary>
    Private pUpdating As Boolean
    Private WithEvents pCellButtonBar As RDCellButtonBar
    ''' <summary>
    ''' The selection built from the grid's ranges by CreateSelection, or set from outside through
    ''' CurrentSelection; Nothing when nothing is selected. It supplies the grid's context menu and
    ''' is the element passed to ElementSelected and OnElementChanged.
    ''' </summary>
    Private pCurSelection As RDSelection
    ''' <summary>
    ''' Block whose rows are shown; while it is Nothing, the grid shows mRows instead (see Rows).
    ''' </summary>
    Private pBlock As RDBlock
    Private mRows As RDRows
    Private mMerges As RDMerges
    Private mCurRow, mCurCol As Integer
    ''' <summary>
    ''' Grid range of the most recent user selection, in grid coordinates where row 0 and column 0
    ''' are headers. SelectionChanged compares against it to spot a repeat of the same range, and
    ''' uses it to deactivate the previously active cell. The keyboard handling takes its single
    ''' cell as the selected one. Resizes and hides set it to Nothing, so the next selection is
    ''' treated as new and no stale cell is looked up.
    ''' </summary>
    Private mLastRangeForSelectionChanged As Syncfusion.Windows.Forms.Grid.GridRangeInfo = Nothing
    ''' <summary>
    ''' Snapshot of the grid selection taken on DragEnter, which DragOver replays while Alt is held.
    ''' A drag that enters with no selection leaves the previous snapshot in place.
    ''' </summary>
    Private pLastSelection As Syncfusion.Windows.Forms.Grid.GridModelSelections = Nothing
    ''' <summary>
    ''' Single-cell range that DragOver last highlighted; DragEnter resets it. A drag-over on the
    ''' same cell returns early.
    ''' </summary>
    Private mLastRangeForDrop As Syncfusion.Windows.Forms.Grid.GridRangeInfo

    'Hashes for Grid <-> Element Mapping
    Private mCellLinkHash As Hashtable 'lookup tables to optimize UpdateGridElement into UDM and to update grid element 
    ''' <summary>
    ''' mCellLinkHash maps a cell's Guid to an Integer array {grid row, grid column} and is rebuilt
    ''' by every UpdateView. mControlListHash maps the Guid to its RDHierCellLabel and survives
    ''' UpdateView calls with iInitial False, so labels and their event handlers are reused rather
    ''' than attached twice.
    ''' </summary>
    Private mControlListHash As Hashtable 'list of controls for disposal

    'standard windows component designer
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' The numbering mode is read once, at construction; later changes to the flag do not reach
        ' an existing grid.
        If RDReportCommon.UseExcelLikeNumbering Then
            GridControl1.NumberedColHeaders = True
            GridControl1.NumberedRowHeaders = True
        End If
        ' This menu is attached to the user control itself. The per-selection menus are set on
        ' GridControl1 in OnCurrentSelectionChanged, in SelectionChanged and on mouse down.
        CreateContextMenu()
    End Sub

#End Region

#Region "Event"
    'Events
    Public Event ElementSelected(ByRef iElement As RDSelection)
    Public Event GroupLevelRowSelected(ByVal iRowTop As Integer, ByVal iRowBottom As Integer)
#End Region

    ''' <summary>
    ''' Setting a selection from outside also records its coordinates as the last grid range. When
    ''' the grid then reports a SelectionChanged for exactly that range, the handler keeps this
    ''' selection object and only refreshes the menu and notifications. Example: a selection at
    ''' (2,1)-(2,4) stored here makes a grid event with Top 2, Left 1, Bottom 2, Right 4 take that
    ''' short path. Setting Nothing clears the range.
    ''' </summary>
    Public Property CurrentSelection() As RDSelection
        Get
            Return pCurSelection
        End Get
        Set(ByVal Value As RDSelection)
            pCurSelection = Value
            If Not pCurSelection Is Nothing Then
                mLastRangeForSelectionChanged = New Syncfusion.Windows.Forms.Grid.GridRangeInfo
                With pCurSelection.GetCoordinates
                    mLastRangeForSelectionChanged = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(.Top, .Left, .Bottom, .Right)
                End With
            Else
                mLastRangeForSelectionChanged = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain setter: assigning a block redraws nothing; UpdateView assigns it and rebuilds the
    ''' grid.
    ''' </summary>
    Public Property Block() As RDBlock
        Get
            Block = pBlock
        End Get
        Set(ByVal Value As RDBlock)
            pBlock = Value
        End Set
    End Property

    ''' <summary>
    ''' The block's rows, read on every access; without a block, the rows set here (a header or
    ''' footer row pattern's rows).
    ''' </summary>
    Public Property Rows() As RDRows
        Get
            Log.Trace.Assert(Not pBlock Is Nothing OrElse Not mRows Is Nothing, "No information provided")
            ' When a block is set, its rows win even if mRows was also assigned, and they are
            ' fetched from the block on each access.
            If pBlock Is Nothing Then Return mRows
            Return pBlock.GetRows
        End Get
        Set(ByVal Value As RDRows)
            mRows = Value
        End Set
    End Property

    ''' <summary>
    ''' The merges of the row pattern shown without a block (RDHeaderFooterCtl).
    ''' </summary>
    Public Property Merges() As RDMerges
        Get
            Return mMerges
        End Get
        Set(ByVal Value As RDMerges)
            mMerges = Value
        End Set
    End Property

#Region "Grid Getter"
    Public ReadOnly Property CurRow() As Integer
        Get
            CurRow = mCurRow
        End Get
    End Property

    Public ReadOnly Property CurCol() As Integer
        Get
            CurCol = mCurCol
        End Get
    End Property
#End Region

#Region "Refresh"
    ''' <summary>
    ''' Sums the row heights from header row 0 through the last row; GridControl1_Resize adds a
    ''' margin to it.
    ''' </summary>
    Public ReadOnly Property GridHeight() As Integer
        Get
            'returns the overall height of the grid
            Return GridControl1.RowHeights.GetTotal(0, GridControl1.RowCount)
        End Get
    End Property

    ''' <summary>
    ''' Sums the column widths from header column 0 through the last column, plus one pixel;
    ''' GridControl1_Resize adds a margin to it.
    ''' </summary>
    Public ReadOnly Property GridWidth() As Integer
        Get
            'returns the overall width of the grid
            Return GridControl1.ColWidths.GetTotal(0, GridControl1.ColCount) + 1
        End Get
    End Property
#End Region

#Region "Selection"
    ''' <summary>
    ''' Turns a grid selection into the model selection. If the new range equals the last one and a
    ''' selection exists, only the menu and notifications are refreshed. Otherwise the cell behind
    ''' the previous single-cell or merged range is deactivated and the new range is recorded.
    ''' CreateSelection then builds pCurSelection, activating a newly chosen single or merged cell,
    ''' and listeners are told. Any exception is logged and ends the handler.
    ''' </summary>
    Private Sub GridControl1_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles GridControl1.SelectionChanged
        Try

            ' Programmatic selections made by SelectSingleCell, DragOver, SelectElement and
            ' UpdateView run with SuppressEvents set and end here.
            If RDCommon.SuppressEvents Then
                Return
            End If
            ' Trace entries need the block's position, so nothing is recorded for a grid that
            ' shows rows without a block.
            If RDCommon.Trace.Recorder.RecordTrace AndAlso Not pBlock Is Nothing AndAlso Not e.Range Is Nothing AndAlso Not e.Range.IsEmpty Then RDCommon.Trace.Recorder.AddTraceSelection(pBlock.PositionInCollection, e.Range.Top, e.Range.Left, e.Range.Bottom, e.Range.Right)

            'user comes from from a selection, where begin of the selecion (mark starts) is the cell where he clicks on and after that the mouse action pinballs the cell
            If Not mLastRangeForSelectionChanged Is Nothing AndAlso Not e.Range Is Nothing Then

                'Ist die Range bereits selektiert (auch im Backend)?
                'Siehe MDturn
                If Not pCurSelection Is Nothing Then
                    ' Same range as last time: pCurSelection is kept as is, so a selection set
                    ' through CurrentSelection survives the grid echoing it back.
                    If mLastRangeForSelectionChanged.Top = e.Range.Top AndAlso mLastRangeForSelectionChanged.Bottom = e.Range.Bottom AndAlso mLastRangeForSelectionChanged.Left = e.Range.Left AndAlso mLastRangeForSelectionChanged.Right = e.Range.Right Then
                        RDReportCommon.Controller.RDControl.SetXPContextMenu(GridControl1, pCurSelection.getContextMenu)
                        OnCurrentSelectionChanged()
                        RDReportCommon.OnElementChanged(CType(4672, RDCommon.RedrawMode), pCurSelection, Nothing)
                        Return
                    End If
                End If

                ' Ranges that start in a header row or column have no model cell behind them. Only
                ' ranges with Top and Left of at least 1 lead to a deactivation.
                If Not mLastRangeForSelectionChanged.IsEmpty AndAlso mLastRangeForSelectionChanged.Top > 0 And mLastRangeForSelectionChanged.Left > 0 Then

                    Dim lCell As RDCell = Nothing

                    Try
                        lCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(mLastRangeForSelectionChanged.Top)).getCells.Item(mLastRangeForSelectionChanged.Left))

                        ' CreateSelection activates a cell only for a single-cell range or for a
                        ' merge's full area, so these are the cases deactivated here. A plain
                        ' multi-cell range is left alone.
                        If lCell.isMerged OrElse (mLastRangeForSelectionChanged.Top = mLastRangeForSelectionChanged.Bottom And mLastRangeForSelectionChanged.Left = mLastRangeForSelectionChanged.Right) Then

                            Log.Debug.Assert(Not lCell.isMergedFollow, "event on this cell!?", "")
                            Try
                                RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(mLastRangeForSelectionChanged.Top)).getCells.Item(mLastRangeForSelectionChanged.Left)).RaiseEventDeActivate()
                            Catch eDeactivate As Exception
                                Log.Debug.Exception(eDeactivate, "element not selected. investigate why?")
                            End Try
                        End If

                    Catch eFind As Exception
                        ' A lookup failure is only logged; the new range is still recorded and the
                        ' selection rebuilt below.
                        Log.Debug.Exception(eFind, "Cell not found -> inconsistency in Last Selection (Model is probably OK)")
                    End Try
                End If
            End If
            ' The range must be stored before CreateSelection runs, because CreateSelection reads
            ' the cell to activate from mLastRangeForSelectionChanged, not from its argument.
            mLastRangeForSelectionChanged = New Syncfusion.Windows.Forms.Grid.GridRangeInfo
            mLastRangeForSelectionChanged = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(e.Range.Top, e.Range.Left, e.Range.Bottom, e.Range.Right)
            CreateSelection(e.Range)
            OnCurrentSelectionChanged()
            RDReportCommon.OnElementChanged(CType(4672, RDCommon.RedrawMode), pCurSelection, Nothing)

        Catch eGridSelectionChanged As Exception
            Log.Debug.Exception(eGridSelectionChanged, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds pCurSelection from the grid's current ranges: none gives Nothing, one gives a
    ''' single-range RDSelection, several give a non-contiguous one. For a single range in the data
    ''' area, the cell at its top-left is activated when the range is one cell, or when it exactly
    ''' covers that cell's merge as master. For a merge, the coordinates are collapsed to the master
    ''' cell. Example: a master merged over rows 2-3 and columns 4-5, with range (2,4)-(3,5), gives
    ''' coordinates (2,4)-(2,4), so the selection refers to the cell rather than a range.
    ''' </summary>
    Private Sub CreateSelection(ByVal iRange As Syncfusion.Windows.Forms.Grid.GridRangeInfo)
        ' An empty event range clears the selection without looking at the grid's own ranges.
        If iRange.IsEmpty Then
            pCurSelection = Nothing
            Return
        End If
        Dim c As New RDCommon.GridCordinates
        Log.Push(Log.Level.Moderate, "SelectionChanged: " & iRange.ToString, Nothing)
        If GridControl1.Selections.Count = 0 Then
            pCurSelection = Nothing
        ElseIf GridControl1.Selections.Count = 1 Then
            ' The coordinates come from the grid's single selected range; iRange only decides
            ' whether a cell is activated.
            Dim lRange As Syncfusion.Windows.Forms.Grid.GridRangeInfo = GridControl1.Selections.Ranges(0)
            c.Top = lRange.Top
            c.Bottom = lRange.Bottom
            c.Left = lRange.Left
            c.Right = lRange.Right

            'check if cellsingleclick should be preserved
            If iRange.RangeType = Syncfusion.Windows.Forms.Grid.GridRangeInfoType.Cells AndAlso iRange.Top > 0 And iRange.Left > 0 Then
                Dim lCell As RDCell
                Dim blShouldProcess As Boolean = False
                ' The cell is read from the last recorded range, which SelectionChanged has just
                ' set to this same range.
                lCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(mLastRangeForSelectionChanged.Top)).getCells.Item(mLastRangeForSelectionChanged.Left))
                If iRange.Top = iRange.Bottom And iRange.Left = iRange.Right Then
                    blShouldProcess = True
                End If
                If (Not blShouldProcess) AndAlso lCell.isMerged And lCell.MergeType = RDCell.eMergeType.Master AndAlso lCell.MergeCoordinates.Top = iRange.Top AndAlso lCell.MergeCoordinates.Bottom = iRange.Bottom AndAlso lCell.MergeCoordinates.Left = iRange.Left AndAlso lCell.MergeCoordinates.Right = iRange.Right Then
                    c.Right = lRange.Left
                    c.Bottom = lRange.Top
                    blShouldProcess = True
                End If

                ' Activation failures are logged, and the selection is still created.
                If blShouldProcess Then
                    Try
                        lCell.RaiseEventActivate()
                    Catch eActivate As Exception
                        Log.Debug.Exception(eActivate, "element not selected. investigate why?")
                    End Try
                End If
            End If

            pCurSelection = New RDSelection(c, Rows)
        Else
            ' Several grid ranges become one non-contiguous selection covering all of them.
            pCurSelection = New RDSelection(GridControl1.Selections.Ranges, Rows)
        End If
    End Sub

    ''' <summary>
    ''' The grid's context menu is switched only when a selection exists. ElementSelected is raised
    ''' in every case, so listeners also hear about a cleared selection (Nothing).
    ''' </summary>
    Private Sub OnCurrentSelectionChanged()
        If Not pCurSelection Is Nothing Then
            Log.Push(Log.Level.Moderate, "OnCurrentSelectionChanged: " & pCurSelection.ToString, Nothing)
            RDReportCommon.Controller.RDControl.SetXPContextMenu(GridControl1, pCurSelection.getContextMenu)
        End If
        RaiseEvent ElementSelected(pCurSelection)
    End Sub

#Region "ProcessCellEvents"
    ''' <summary>
    ''' Handler for a cell label's CellSelected event, attached in RenderCellInGrid. Without a
    ''' selection, or with a contiguous one, the grid selection is replaced by this single cell. A
    ''' non-contiguous selection is left untouched. The control is repainted either way.
    ''' </summary>
    Private Sub ProcessCellSelectedEvent(ByVal iCell As RDCell)
        If RDCommon.Trace.Recorder.RecordTrace AndAlso Not pBlock Is Nothing Then RDCommon.Trace.Recorder.AddTraceSelection(pBlock.PositionInCollection, iCell.GetCoordinates.Top, iCell.GetCoordinates.Left, iCell.GetCoordinates.Top, iCell.GetCoordinates.Left)
        If pCurSelection Is Nothing Then
            SelectSingleCell(iCell)
        ElseIf Not pCurSelection Is Nothing AndAlso Not pCurSelection.isNonContiguousRange Then
            SelectSingleCell(iCell)
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Handler for a label's CellDeselected event; it deactivates the grid's current cell.
    ''' </summary>
    Private Sub ProcessCellDeselectedEvent(ByVal iCell As RDCell)
        DeselectSingleCell(iCell)
    End Sub

    ''' <summary>
    ''' Handler for a label's CellRerender event. It finds the cell's grid position through
    ''' mCellLinkHash and re-renders just that grid cell.
    ''' </summary>
    Private Sub ProcessCellRerenderEvent(ByVal iCell As RDCell)
        FindCellAndReRender(iCell)
    End Sub
#End Region

    ''' <summary>
    ''' Moves the grid selection and current cell to one cell while SuppressEvents is set. The
    ''' grid's SelectionChanged is therefore ignored, and pCurSelection and
    ''' mLastRangeForSelectionChanged stay unchanged. The previous flag is restored afterwards even
    ''' when the grid throws, because the exception is caught and logged before the restore.
    ''' </summary>
    Private Sub SelectSingleCell(ByVal iCell As RDCell)
        Dim lOldSuppressEvents As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        Dim lRange As Syncfusion.Windows.Forms.Grid.GridRangeInfo
        Try


            'From Grid API: Value = Cells(StartRow, StartColumn, EndRow, EndColumn);
            lRange = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(iCell.GetCoordinates.Top, iCell.GetCoordinates.Left, iCell.GetCoordinates.Top, iCell.GetCoordinates.Left)

            'set cursor calls OnSelectionChanged internally
            GridControl1.Selections.Clear()
            ' Clearing first leaves this cell as the only selected range.
            GridControl1.Selections.SelectRange(lRange, True)
            ' The current cell is placed without activation and then activated explicitly at the
            ' same position.
            GridControl1.CurrentCell.SetCurrentCellNoActivate(iCell.GetCoordinates.Top, iCell.GetCoordinates.Left)
            GridControl1.CurrentCell.Activate(iCell.GetCoordinates.Top, iCell.GetCoordinates.Left)
        Catch eCellSelectEvent As Exception
            Log.Debug.Exception(eCellSelectEvent, (Nothing))
        End Try
        RDCommon.SuppressEvents = lOldSuppressEvents

    End Sub

    ''' <summary>
    ''' Resets and deactivates the grid's current cell with events suppressed. The cell's own
    ''' BeginUpdate/EndUpdate pair brackets the change and is closed even when deactivation throws.
    ''' </summary>
    Private Sub DeselectSingleCell(ByVal iCell As RDCell)
        Dim lOldSuppressEvents As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        GridControl1.Item(iCell.GetCoordinates.Top, iCell.GetCoordinates.Left).BeginUpdate()

        Try
            GridControl1.CurrentCell.ResetCurrentCellWithoutDeactivate()
            GridControl1.CurrentCell.Deactivate(True)
        Catch eCellDeselectEvent As Exception
            Log.Debug.Exception(eCellDeselectEvent, (Nothing))
        End Try
        GridControl1.Item(iCell.GetCoordinates.Top, iCell.GetCoordinates.Left).EndUpdate()

        RDCommon.SuppressEvents = lOldSuppressEvents

    End Sub

    ''' <summary>
    ''' Adds the range to the grid's existing selections without clearing them, so several calls
    ''' build a non-contiguous selection; SelectElement clears beforehand. Always returns True, and
    ''' events are not suppressed here.
    ''' </summary>
    Private Function SelectElementInGrid(ByVal iTop As Integer, ByVal iLeft As Integer, ByVal iBottom As Integer, ByVal iRight As Integer) As Boolean
        'From Grid API: Value = Cells(StartRow, StartColumn, EndRow, EndColumn);
        Dim lRange As New Syncfusion.Windows.Forms.Grid.GridRangeInfo
        lRange = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(iTop, iLeft, iBottom, iRight)
        GridControl1.Selections.SelectRange(lRange, True)
        SelectElementInGrid = True
    End Function

    ''' <summary>
    ''' Re-renders the cell of the last single-cell selection so its label is redrawn, then clears
    ''' the grid selection and deactivates the current cell. mLastRangeForSelectionChanged and
    ''' pCurSelection are left as they are. Failures are logged and not passed on.
    ''' </summary>
    Public Sub ClearSelection()
        Try
            If Not mLastRangeForSelectionChanged Is Nothing AndAlso Not mLastRangeForSelectionChanged.IsEmpty AndAlso mLastRangeForSelectionChanged.Top > 0 AndAlso mLastRangeForSelectionChanged.Left > 0 AndAlso (mLastRangeForSelectionChanged.Top = mLastRangeForSelectionChanged.Bottom And mLastRangeForSelectionChanged.Left = mLastRangeForSelectionChanged.Right) Then
                Try
                    RenderCellInGrid(RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(mLastRangeForSelectionChanged.Top)).getCells.Item(mLastRangeForSelectionChanged.Left)), mLastRangeForSelectionChanged.Top, mLastRangeForSelectionChanged.Left)
                Catch eRendercell As Exception
                    Log.Debug.Exception(eRendercell, "element not selected. investigate why?")
                End Try
            End If
            GridControl1.Selections.Clear()
            GridControl1.CurrentCell.ResetCurrentCellWithoutDeactivate()
            GridControl1.CurrentCell.Deactivate(True)
        Catch eClearSelection As Exception
            Log.Debug.Exception(eClearSelection, Nothing)
        End Try
    End Sub
#End Region

#Region "User Input"

#Region "Mouse"
    ''' <summary>
    ''' Sets the current selection's menu before the grid handles the press, so a right-click opens
    ''' the menu that belongs to what is selected. Right-clicks on a non-contiguous or block
    ''' selection are cancelled, so the grid does not process that press.
    ''' </summary>
    Private Sub GridControl1_GridControlMouseDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.CancelMouseEventArgs) Handles GridControl1.GridControlMouseDown
        If pCurSelection Is Nothing Then
            Exit Sub
        End If
        RDReportCommon.Controller.RDControl.SetXPContextMenu(GridControl1, pCurSelection.getContextMenu)

        If e.MouseEventArgs.Button = Windows.Forms.MouseButtons.Right Then
            If pCurSelection.isNonContiguousRange Then
                e.Cancel = True
                Exit Sub
            End If
            If TypeOf pCurSelection.RDElement Is RDBlock Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards a double-click to the model cell at the clicked row and column. Lookup and handler
    ''' failures are caught and logged.
    ''' </summary>
    Private Sub GridControl1_CellDoubleClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles GridControl1.CellDoubleClick
        Log.Push(Log.Level.Moderate, "Grid Cell Double Click Click on " & e.ColIndex & " x " & e.RowIndex, Nothing)
        Try
            RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(e.RowIndex)).getCells.Item(e.ColIndex)).RaiseEventDoubleClick()
        Catch eCellDoubleClick As Exception
            Log.Debug.Exception(eCellDoubleClick, Nothing)
        End Try
    End Sub

#End Region

#Region "Keyboard"

    ''' <summary>
    ''' Runs for key presses on the user control itself. DragModeCopy takes the Control state of
    ''' every key-down seen here and keeps it until the next one.
    ''' </summary>
    Private Sub RDGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'CR5803: Drag & Drop of Report eleemnts should support Drag&Copy
        RDGridGlobals.DragModeCopy = e.Control

        'Enable ctrl-c ctrl-x and ctrl-v for texboxes onlym, but disable in grid
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            ' Besides C, V and X, Ctrl+Insert is also swallowed at this level.
            If e.KeyCode = Keys.C Or e.KeyCode = Keys.V Or e.KeyCode = Keys.X Or e.KeyCode = Keys.Insert Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Key presses in the grid. Ctrl+C, Ctrl+X and Ctrl+V are swallowed before any cell sees them.
    ''' Other keys go to the single selected cell, if there is one. A Shift+Delete that the cell
    ''' left unhandled is then swallowed, so the grid does not act on it.
    ''' </summary>
    Private Sub GridControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridControl1.KeyDown
        Try
            'Enable ctrl-c ctrl-x and ctrl-v for texboxes onlym, but disable in grid
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                If e.KeyCode = Keys.C Or e.KeyCode = Keys.X Or e.KeyCode = Keys.V Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' Only a single-cell selection in the data area yields a cell.
            Dim lCell As RDCell = GetSelectedCellOrNothing()
            If Not lCell Is Nothing Then
                lCell.RaiseEventKeyDown(sender, e)
            End If

            If Not e.Handled AndAlso (Control.ModifierKeys And Keys.Shift) = Keys.Shift AndAlso e.KeyCode = Keys.Delete Then
                e.Handled = True
            End If

        Catch eKeyDown As Exception
            Log.Debug.Exception(eKeyDown, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the model cell of the last recorded selection only when that range is exactly one
    ''' data cell. Example: range (2,4)-(2,4) returns the cell at row 2, column 4. A merge recorded
    ''' as (2,4)-(3,5), a header range or no range returns Nothing. Lookup failures are logged and
    ''' also give Nothing.
    ''' </summary>
    Private Function GetSelectedCellOrNothing() As RDCell
        If Not mLastRangeForSelectionChanged Is Nothing AndAlso Not mLastRangeForSelectionChanged.IsEmpty AndAlso mLastRangeForSelectionChanged.Top > 0 And mLastRangeForSelectionChanged.Left > 0 AndAlso (mLastRangeForSelectionChanged.Top = mLastRangeForSelectionChanged.Bottom And mLastRangeForSelectionChanged.Left = mLastRangeForSelectionChanged.Right) Then
            Try
                Return RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(mLastRangeForSelectionChanged.Top)).getCells.Item(mLastRangeForSelectionChanged.Left))
            Catch eFind As Exception
                Log.Debug.Exception(eFind, "element not selected. investigate why?")
            End Try
        End If
        Return Nothing
    End Function

#End Region

#End Region

#Region "DragDrop"

#Region "Drag Enter"
    ''' <summary>
    ''' Copies every selected range into pLastSelection before drag-over highlighting replaces the
    ''' grid selection, so Alt can restore it.
    ''' </summary>
    Private Sub GridControl1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragEnter
        ' A new drag starts with no cell behind it, so its first drag-over sets the effect even on
        ' the cell where the last drag ended.
        mLastRangeForDrop = Nothing
        Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        If Not GridControl1.Selections Is Nothing AndAlso GridControl1.Selections.Ranges.Count <> 0 Then
            ' The copy lives in its own GridModelSelections over a new GridModel, so the
            ' GridControl1.Selections.Clear calls during DragOver do not empty it.
            pLastSelection = New Syncfusion.Windows.Forms.Grid.GridModelSelections(New Syncfusion.Windows.Forms.Grid.GridModel)
            Dim lRange As Syncfusion.Windows.Forms.Grid.GridRangeInfo
            For Each lRange In GridControl1.Selections.Ranges
                pLastSelection.Add(lRange)
            Next
        End If
        RDCommon.SuppressEvents = lSuppressEvents
        Log.Push(Log.Level.Moderate, "DragEnter", Nothing)
    End Sub

#End Region

#Region "Drag Leave"

    ''' <summary>
    ''' Clears SuppressEvents outright rather than restoring an earlier value.
    ''' </summary>
    Private Sub GridControl1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.DragLeave
        RDCommon.SuppressEvents = False
    End Sub

#End Region

#Region "Drag Over"

    ''' <summary>
    ''' Called repeatedly while something is dragged over the grid. Without Alt, the cell under the
    ''' pointer becomes the only selected cell; with Alt, the selection saved on DragEnter is shown.
    ''' The effect then follows the dragged object: formats are allowed anywhere, and a cell
    ''' component only on a data cell whose CanPasteInto accepts it, with the exact effect from
    ''' SetDDEffect. Every other model type is refused. When the pointer is not over a row and
    ''' column, nothing changes.
    ''' </summary>
    Private Sub GridControl1_DerivedDragOver(ByRef DrgEvent As System.Windows.Forms.DragEventArgs) Handles GridControl1.DerivedDragOver
        Try
            Dim lPoint As System.Drawing.Point
            With Me
                ' The event's screen coordinates are turned into this control's client coordinates
                ' before the grid maps them to a row and column.
                lPoint = .PointToClient(New Point(DrgEvent.X, DrgEvent.Y))
            End With
            Dim lRow As Integer
            Dim lColumn As Integer

            'Asignes the actual cell the mousepointer is highlighting to rRow and rColumn
            If GridControl1.PointToRowCol(lPoint, lRow, lColumn, 1) Then
                'Component component DQ in actual cell or DQ on drag-over-cell?

                'checks for ALT-Taste Event. If ALT- and was Selectionpointer before, set this selectionpointer else select LAst selected position
                If (Control.ModifierKeys And Keys.Alt) <> Keys.Alt Then
                    Dim lrangeToSelect As Syncfusion.Windows.Forms.Grid.GridRangeInfo
                    lrangeToSelect = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(lRow, lColumn, lRow, lColumn)

                    ' Same cell as the previous drag-over: the handler returns before the
                    ' selection or Effect is touched.
                    If Not (mLastRangeForDrop Is Nothing) AndAlso lrangeToSelect.Info = mLastRangeForDrop.Info Then
                        'Otherwise there can be huge frequlative "Repaints" which causes high CPU load
                        Exit Sub
                    End If

                    ' Highlighting runs with events suppressed, so SelectionChanged does not build
                    ' a model selection for every cell passed over.
                    GridControl1.Selections.Clear()
                    DrgEvent.Effect = DragDropEffects.All
                    Dim lOldSupressEvents As Boolean = RDCommon.SuppressEvents
                    RDCommon.SuppressEvents = True
                    GridControl1.Selections.SelectRange(lrangeToSelect, True)
                    mLastRangeForDrop = lrangeToSelect
                    RDCommon.SuppressEvents = lOldSupressEvents
                Else
                    ' With Alt held, each drag-over re-selects the snapshot's ranges. Without a
                    ' snapshot nothing is done, and an empty one is reported.
                    If Not pLastSelection Is Nothing Then
                        If pLastSelection.Ranges.Count <> 0 Then
                            GridControl1.Selections.Clear()
                            DrgEvent.Effect = DragDropEffects.All
                            Dim lOldSupressEvents As Boolean = RDCommon.SuppressEvents
                            RDCommon.SuppressEvents = True
                            Dim lLastSelectionRange As Syncfusion.Windows.Forms.Grid.GridRangeInfo
                            For Each lLastSelectionRange In pLastSelection.Ranges
                                GridControl1.Selections.SelectRange(lLastSelectionRange, True)
                            Next
                            RDCommon.SuppressEvents = lOldSupressEvents
                        Else
                            Log.Debug.Fail("count = 0", "")
                        End If
                    End If
                End If

                Dim RDDragObj As IRD_DragableObject
                'Describes the draggable object
                If TypeOf DrgEvent.Data.GetData(DrgEvent.Data.GetFormats.GetValue(0), False) Is IRD_DragableObject Then
                    ' Only the data's first format is examined; data that is not an
                    ' IRD_DragableObject refuses the drop.
                    RDDragObj = DrgEvent.Data.GetData(DrgEvent.Data.GetFormats.GetValue(0), False)
                Else
                    DrgEvent.Effect = DragDropEffects.None
                    Exit Sub
                End If


                ' Format objects are accepted over any cell, headers included.
                If TypeOf RDDragObj Is RDbFormat Then
                    DrgEvent.Effect = DragDropEffects.All

                ElseIf TypeOf RDDragObj Is RDCellComponent Then

                    ' Header cells and the corner cell refuse components; a data cell accepts one
                    ' only if it can take it.
                    If lRow > 0 And lColumn = 0 Then
                        'drop on rowheader
                        DrgEvent.Effect = DragDropEffects.None
                    ElseIf lRow = 0 And lColumn > 0 Then
                        'drop on columnheader
                        DrgEvent.Effect = DragDropEffects.None
                    ElseIf lRow = 0 And lColumn = 0 Then
                        'drop on top left cell in grid
                        DrgEvent.Effect = DragDropEffects.None
                    ElseIf lRow > 0 And lColumn > 0 Then
                        'drop on data cell
                        Dim lRowObj As RDRow = RDReportCommon.cRDRow(Rows.Item(lRow))
                        If lRowObj Is Nothing Then
                            DrgEvent.Effect = DragDropEffects.None
                        Else
                            Dim lcell As RDCell = RDReportCommon.cRDCell(lRowObj.getCells.Item(lColumn))

                            If lcell Is Nothing Then
                                DrgEvent.Effect = DragDropEffects.None
                            Else
                                Dim lDragComp As RDCellComponent = RDReportCommon.cRDCellComponent(RDDragObj)

                                If lcell.CanPasteInto(lDragComp) Then
                                    'Copy and Move
                                    SetDDEffect(DrgEvent)
                                Else
                                    'Not possible to drop there
                                    DrgEvent.Effect = DragDropEffects.None
                                End If
                            End If
                        End If
                    End If
                ElseIf TypeOf RDDragObj Is RDCell Then
                    ' Cells, rows, row patterns, sections, groups, blocks, columns and grids
                    ' cannot be dropped here.
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDRow Then
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDRowpattern Then
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDSection Then
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDGroup Then
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDBlock Then
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDColumn Then
                    DrgEvent.Effect = DragDropEffects.None
                ElseIf TypeOf RDDragObj Is RDGrid Then
                    DrgEvent.Effect = DragDropEffects.None
                Else
                    ' Unknown draggable types are reported and refused.
                    Log.Debug.Fail("not supported object", "")
                    DrgEvent.Effect = DragDropEffects.None
                End If

            End If
        Catch eDragOver As Exception
            Log.Debug.Exception(eDragOver, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The KeyState bits used below are: left button 1, right button 2, Shift 4, Ctrl 8, Alt 32.
    ''' Left button alone (1) moves, and Shift plus left (5) links. Ctrl plus left (9), right button
    ''' (2), Shift alone (4), Shift plus right (6), Shift plus both buttons (7), Ctrl alone (8) and
    ''' both buttons (3) copy. Example: Ctrl plus Alt plus left gives 41, which is not listed, so
    ''' Effect keeps its value. Drags from outside the grid get All.
    ''' </summary>
    Private Sub SetDDEffect(ByRef DrgEvent As System.Windows.Forms.DragEventArgs)
        ' Only drags that start in the grid pick an effect from KeyState. A KeyState value not
        ' listed leaves Effect unchanged. Mono builds every drag event with KeyState 0; the same
        ' state is then read from the mouse buttons and modifier keys.
        If RDReportCommon.DragSource = RDReportCommon.eDragSource.Grid Then
            Dim lKeyState As Integer = DrgEvent.KeyState
            If lKeyState = 0 Then
                If (Control.MouseButtons And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then lKeyState += 1
                If (Control.MouseButtons And Windows.Forms.MouseButtons.Right) = Windows.Forms.MouseButtons.Right Then lKeyState += 2
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then lKeyState += 4
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then lKeyState += 8
                If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then lKeyState += 32
            End If
            Select Case lKeyState
                Case 1
                    DrgEvent.Effect = DragDropEffects.Move
                Case 5
                    DrgEvent.Effect = DragDropEffects.Link
                Case 9, 2, 4, 6, 7, 8, 3
                    DrgEvent.Effect = DragDropEffects.Copy
                Case Else
            End Select
        Else
            'from ChaTa -> Report
            DrgEvent.Effect = DragDropEffects.All
        End If
    End Sub

#End Region

#Region "DragDrop"
    ''' <summary>
    ''' Applies a drop, taking the target from where the pointer is. A row header gives that row, a
    ''' column header that column, the corner cell the block of row 1, and a data cell the cell from
    ''' RealCellForUpdate. With Alt held, the target is the grid's current selection, that is, the
    ''' snapshot restored by DragOver. A cell component is then inserted into the target cell, and a
    ''' format is applied to the target. Errors are caught and logged.
    ''' </summary>
    Private Sub GridControl1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragDrop
        Try
            Dim lTargetElement As IRD_Element = Nothing
            Dim lMultipleTargetCells As New RDCells
            Dim lSingleTargetCell As RDCell = Nothing

            Dim lPoint As System.Drawing.Point
            With Me
                lPoint = .PointToClient(New Point(e.X, e.Y))
            End With
            Dim lRow As Integer
            Dim lColumn As Integer
            ' A drop outside any row and column only clears SuppressEvents and ends.
            If GridControl1.PointToRowCol(lPoint, lRow, lColumn, 1) Then
                'check for ALT-Taste Event. If ALT- and was Selectionpointer before, set this selectionpointer else select LAst selected position
                If (Control.ModifierKeys And Keys.Alt) <> Keys.Alt Then
                    If lRow > 0 And lColumn = 0 Then
                        'drop on rowheader
                        lTargetElement = New RDSelection(RDReportCommon.cRDRow(Rows.Item(lRow)).GetCoordinates, Rows)
                    ElseIf lRow = 0 And lColumn > 0 Then
                        'drop on columnheader
                        Dim lCol As New RDColumn(Rows, lColumn)
                        ' RDColumn is built on the fly from the shown rows and a grid column
                        ' index.
                        lTargetElement = New RDSelection(lCol.GetCoordinates, Rows)
                    ElseIf lRow = 0 And lColumn = 0 Then
                        'drop on top left cell in grid
                        If Rows.Count > 0 Then
                            ' With at least one row, a corner drop targets the block the first row
                            ' belongs to; an empty grid ends the drop.
                            lTargetElement = New RDSelection(RDReportCommon.cRDRow(Rows.Item(1)).GetCorrespondingBlock.GetCoordinates, Rows)
                        Else
                            lTargetElement = Nothing
                            Exit Sub
                        End If
                    ElseIf lRow > 0 And lColumn > 0 Then
                        'drop on data cell
                        lSingleTargetCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(Rows.Item(lRow)).getCells.Item(lColumn))
                        If lSingleTargetCell Is Nothing Then
                            Exit Sub
                        End If
                        ' The target is wrapped as a selection; for components, the cell is taken
                        ' back out of that selection below.
                        lTargetElement = New RDSelection(lSingleTargetCell.RealCellForUpdate.GetCoordinates, Rows)
                        lSingleTargetCell = Nothing
                    End If
                Else
                    'Selection from before (s. DragEnter)
                    lTargetElement = New RDSelection(GridControl1.Selections.Ranges, Rows)
                End If
            Else
                'nothing hits
                RDCommon.SuppressEvents = False
                Exit Sub
            End If

            Dim RDDragObj As IRD_DragableObject
            'Describes the draggable object
            If TypeOf e.Data.GetData(e.Data.GetFormats.GetValue(0), False) Is IRD_DragableObject Then
                RDDragObj = DirectCast(e.Data.GetData(e.Data.GetFormats.GetValue(0), False), IRD_DragableObject)
            Else
                RDDragObj = Nothing
                Exit Sub
            End If

            ' For components only a cell target is used: a nested selection is reported and
            ' ignored, and a range target ends the drop.
            If TypeOf RDDragObj Is RDCellComponent Then
                Dim lDragComp As RDCellComponent = RDReportCommon.cRDCellComponent(RDDragObj)

                If TypeOf CType(lTargetElement, RDSelection).RDElement Is RDSelection Then
                    Log.Debug.Fail("should not happend", "")
                    Return
                ElseIf TypeOf CType(lTargetElement, RDSelection).RDElement Is RDCell Then
                    lSingleTargetCell = RDReportCommon.cRDCell(CType(lTargetElement, RDSelection).RDElement)
                ElseIf TypeOf CType(lTargetElement, RDSelection).RDElement Is RDRange Then
                    Return
                End If

                ' A catalog field is never moved. A clone with IsCatalogField cleared is inserted,
                ' leaving the dragged object untouched, and the target becomes the selected cell.
                If lDragComp.IsCatalogField Then
                    lDragComp = RDReportCommon.cRDCellComponent(lDragComp.Clone(False))
                    lDragComp.IsCatalogField = False
                    lSingleTargetCell.InsertComponent(lDragComp, True)
                    RDCommon.SuppressEvents = False
                    lSingleTargetCell.RaiseEventCellSelected()
                    RDReportCommon.OnElementChanged(CType(14, RDCommon.RedrawMode), lSingleTargetCell, Nothing)
                ElseIf Not lDragComp.Parent Is Nothing AndAlso lSingleTargetCell.Guid <> lDragComp.Parent.Guid Then

                    ' A component from another cell; dropping it back onto its own cell does
                    ' nothing. Move removes it from the source. Any other effect (Copy, Link, All)
                    ' inserts a clone and leaves the source as it is.
                    Dim lSourceCell As RDCell = RDReportCommon.cRDCell(lDragComp.Parent)

                    If e.Effect = DragDropEffects.Move Then
                        lSourceCell.RemoveComponentFromCollection(lDragComp)
                    Else
                        lDragComp = RDReportCommon.cRDCellComponent(lDragComp.Clone(False))
                    End If

                    lSingleTargetCell.InsertComponent(lDragComp, True)
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats, Nothing, Nothing)

                    ' Source and target each get a deselect or select event and a change
                    ' notification, the source first.
                    lSourceCell.RaiseEventCellDeselected()
                    RDReportCommon.OnElementChanged(CType(518, RDCommon.RedrawMode), lSourceCell, Nothing)

                    lSingleTargetCell.RaiseEventCellSelected()
                    RDReportCommon.OnElementChanged(CType(6, RDCommon.RedrawMode), lSingleTargetCell, Nothing)
                End If

            ElseIf TypeOf RDDragObj Is RDFormat Then
                ' A dropped format is set on the whole target element, which then becomes the
                ' current selection and is announced.
                Dim lFormat As RDFormat = RDReportCommon.cRDFormat(RDDragObj)
                lTargetElement.Format = lFormat
                'Necessary for multi-moves.
                RDCommon.SuppressEvents = False
                If TypeOf lTargetElement Is RDSelection Then
                    pCurSelection = RDReportCommon.cRDSelection(lTargetElement)
                Else
                    pCurSelection = New RDSelection(lTargetElement)
                End If
                OnCurrentSelectionChanged()
                RDReportCommon.OnElementChanged(CType(12, RDCommon.RedrawMode), pCurSelection, Nothing)
            Else

                Log.Debug.Fail("Other Object to drop?", "")
            End If

            ' Paths that reach this point reset the drag source to the grid; early exits leave it
            ' as it was.
            RDReportCommon.DragSource = RDReportCommon.eDragSource.Grid
        Catch eDragDrop As Exception
            Log.Debug.Exception(eDragDrop, Nothing)
        End Try
    End Sub
#End Region

#End Region

#Region "Resize"

    ''' <summary>
    ''' After the user changes a column width, copies the new width of the first changed column to
    ''' every column from e.From to e.To in the model. Example: columns 2 to 4 are resized together
    ''' and column 2 is now 0 pixels wide. The width is clamped to 1, and each of the three
    ''' RDColumns that differs is set to 1. The block is reported as changed only if some width
    ''' actually differed.
    ''' </summary>
    Private Sub GridControl1_ColWidthsChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColSizeChangedEventArgs) Handles GridControl1.ColWidthsChanged
        Try
            If pUpdating Then
                Exit Sub
            End If

            ' Header column 0 has no model column.
            If e.From = 0 Then
                Exit Sub
            End If

            Log.Push(Log.Level.Moderate, "Col-Range: " & e.From & ", " & e.To, Nothing)

            Dim lWidth As Integer = GridControl1.ColWidths.Item(e.From)
            If lWidth < 1 Then
                lWidth = 1
            End If

            Dim lSuppressEventsSave As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            Dim lChanged As Boolean = False

            Dim lColumn As RDColumn
            ' Check how many columns are selected and resize all selected columns
            Dim i As Integer
            For i = e.From To e.To
                lColumn = New RDColumn(Rows, i)

                If lColumn.Width <> lWidth Then
                    lColumn.Width = lWidth
                    lChanged = True
                End If
            Next

            RDCommon.SuppressEvents = lSuppressEventsSave

            ' Sizes changed, so the recorded selection range is dropped and the next selection is
            ' handled as new.
            mLastRangeForSelectionChanged = Nothing

            If lChanged Then
                RDReportCommon.OnElementChanged(CType(1028, RDCommon.RedrawMode), Block, Nothing)
            End If
        Catch eColWidthChanged As Exception
            Log.Debug.Exception(eColWidthChanged, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For whole-table resizes with the reason checked below, the new width (at least 1 pixel) goes
    ''' to every column from 1 to ColCount, and the block is always reported as changed. Other
    ''' resizes that start at header column 0 are cancelled.
    ''' </summary>
    Private Sub GridControl1_ResizingColumns(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingColumnsEventArgs) Handles GridControl1.ResizingColumns
        Try
            If pUpdating Then
                Exit Sub
            End If
            Dim lColumn As RDColumn
            If e.Reason = CType(2, Syncfusion.Windows.Forms.Grid.GridResizeCellsReason) Then
                If e.Columns.IsTable Then
                    Log.Push(Log.Level.Moderate, "Width: " & e.Width & ", Range: " & e.Columns.Left & ", " & e.Columns.Width, Nothing)
                    Try
                        Dim lOldSuppressEvents As Boolean = RDCommon.SuppressEvents
                        RDCommon.SuppressEvents = True

                        Dim lWidth As Integer = e.Width
                        If lWidth < 1 Then
                            lWidth = 1
                        End If

                        Dim i As Integer
                        For i = 1 To GridControl1.ColCount
                            lColumn = New RDColumn(Rows, i)
                            lColumn.Width = lWidth
                        Next

                        RDCommon.SuppressEvents = lOldSuppressEvents

                        mLastRangeForSelectionChanged = Nothing

                        RDReportCommon.OnElementChanged(CType(1028, RDCommon.RedrawMode), Block, Nothing)
                    Catch eColResizing As Exception
                        Log.Trace.Exception(eColResizing, Nothing)
                    End Try
                Else
                    'Sends on doubleckick the cursor (oneside-arrows) to the RDSelection. Gut, aber damit / dadurch auch die Toolbar angepasst wird!
                    'Acts like a cancel-event
                    If e.Columns.Left = 0 Then
                        e.Cancel = True
                    End If
                End If
            End If
        Catch eResizingColumns As Exception
            Log.Debug.Exception(eResizingColumns, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Row counterpart of ColWidthsChanged. The first changed row's height, at least 1, is copied
    ''' to each model row from e.From to e.To, and the block is reported only when some height
    ''' differed.
    ''' </summary>
    Private Sub GridControl1_RowHeightsChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColSizeChangedEventArgs) Handles GridControl1.RowHeightsChanged
        Try
            If pUpdating Then
                Exit Sub
            End If

            If e.From = 0 Then
                Exit Sub
            End If
            Log.Push(Log.Level.Moderate, "Row-Range: " & e.From & ", " & e.To, Nothing)

            Dim lHeight As Integer = GridControl1.RowHeights.Item(e.From)
            If lHeight < 1 Then
                lHeight = 1
            End If

            Dim lSuppressEventsSave As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            Dim lChanged As Boolean = False

            Dim lRow As RDRow
            ' Check how many rows are selected and resize all selected rows
            Dim i As Integer
            For i = e.From To e.To
                lRow = Rows.Item(i)

                If lRow.Height <> lHeight Then
                    lRow.Height = lHeight
                    lChanged = True
                End If
            Next

            RDCommon.SuppressEvents = lSuppressEventsSave

            mLastRangeForSelectionChanged = Nothing

            'Notify controller about the Element that got changed
            If lChanged Then
                RDReportCommon.OnElementChanged(CType(1156, RDCommon.RedrawMode), Block, Nothing)
            End If
        Catch eRowHeightChanged As Exception
            Log.Debug.Exception(eRowHeightChanged, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Row counterpart of ResizingColumns: a whole-table resize sets every row's height, and
    ''' resizes that start at header row 0 are cancelled.
    ''' </summary>
    Private Sub GridControl1_ResizingRows(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles GridControl1.ResizingRows
        If pUpdating Then
            Exit Sub
        End If

        Try
            'Breaks method and go to GridControl1_RowHeightsChanged
            If e.Reason = CType(2, Syncfusion.Windows.Forms.Grid.GridResizeCellsReason) Then
                If e.Rows.IsTable Then
                    Log.Push(Log.Level.Moderate, "Height: " & e.Height & ", Range: " & e.Rows.Top & ", " _
                              & e.Rows.Height, Nothing)
                    Try
                        Dim lOldSuppressEvents As Boolean = RDCommon.SuppressEvents
                        RDCommon.SuppressEvents = True

                        Dim lHeight As Integer = e.Height
                        If lHeight < 1 Then
                            lHeight = 1
                        End If

                        Dim lRow As RDRow
                        Dim i As Integer
                        For i = 1 To GridControl1.RowCount
                            lRow = Rows.Item(i)
                            lRow.Height = lHeight
                        Next

                        RDCommon.SuppressEvents = lOldSuppressEvents

                        mLastRangeForSelectionChanged = Nothing

                        RDReportCommon.OnElementChanged(CType(1156, RDCommon.RedrawMode), Block, Nothing)
                    Catch eRowResizing As Exception
                        Log.Trace.Exception(eRowResizing, Nothing)
                    End Try
                Else
                    'Sends on doubleckick the cursor (oneside-arrows) to the RDSelection. Gut, aber damit / dadurch auch die Toolbar angepasst wird!
                    'Acts as a cancel-event
                    If e.Rows.Top = 0 Then
                        e.Cancel = True

                    End If
                End If
            End If
        Catch eResizingRows As Exception
            Log.Debug.Exception(eResizingRows, Nothing)
        End Try
    End Sub

#End Region

#Region "others"

    ''' <summary>
    ''' Keeps the grid control larger than its content by a fixed margin: 150 pixels below the rows
    ''' and 200 pixels to the right of the columns. Nothing is resized while events are suppressed,
    ''' but the log line is written either way.
    ''' </summary>
    Private Sub GridControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.Resize
        Log.Push(Log.Level.Moderate, "RDGrid_Resize: RemoveAllControlsOnGrid", Nothing)
        If RDCommon.SuppressEvents Then
            Exit Sub
        End If
        GridControl1.Height = GridHeight + 150
        GridControl1.Width = GridWidth + 200
    End Sub

    ''' <summary>
    ''' Every attempt to change the first visible column is cancelled, so the grid never scrolls
    ''' sideways by itself.
    ''' </summary>
    Private Sub GridControl1_LeftColChanging(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColIndexChangingEventArgs) Handles GridControl1.LeftColChanging
        Log.Push(Log.Level.Moderate, "RdGrid: LeftColChanging", Nothing)

        e.Cancel = True
        Exit Sub
    End Sub

    ''' <summary>
    ''' The same for the top row: vertical scrolling inside the grid is cancelled.
    ''' </summary>
    Private Sub GridControl1_TopRowChanging(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColIndexChangingEventArgs) Handles GridControl1.TopRowChanging
        Log.Push(Log.Level.Moderate, "RdGrid: TopRowChanging", Nothing)
        e.Cancel = True
        Exit Sub
    End Sub

    Private Sub GridControl1_ColsHiding(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColHidingEventArgs) Handles GridControl1.ColsHiding
    End Sub

    ''' <summary>
    ''' Columns are not allowed to stay hidden. The grid columns are shown again at width 1 while
    ''' pUpdating is set, so ColWidthsChanged ignores the change. The model columns then get width 1
    ''' with events suppressed, and a change is reported with no element.
    ''' </summary>
    Private Sub GridControl1_ColsHidden(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColHiddenEventArgs) Handles GridControl1.ColsHidden

        If pUpdating Then
            Exit Sub
        End If

        pUpdating = True
        Dim grid As Syncfusion.Windows.Forms.Grid.GridControlBase = sender

        Dim i As Integer
        For i = e.From To e.To
            grid.Model.Cols.Hidden(i) = False
            grid.Model.ColWidths(i) = 1
        Next

        pUpdating = False

        Dim lSuppresEventsSave As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        Dim lColumn As RDColumn
        For i = e.From To e.To
            lColumn = New RDColumn(Rows, i)
            lColumn.Width = 1
        Next

        RDCommon.SuppressEvents = lSuppresEventsSave

        mLastRangeForSelectionChanged = Nothing

        RDReportCommon.OnElementChanged(CType(1028, RDCommon.RedrawMode), Nothing, Nothing)

    End Sub

    Private Sub GridControl1_RowsHiding(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColHidingEventArgs) Handles GridControl1.RowsHiding
    End Sub

    ''' <summary>
    ''' Row counterpart of ColsHidden: hidden rows come back with height 1, in both the grid and the
    ''' model.
    ''' </summary>
    Private Sub GridControl1_RowsHidden(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColHiddenEventArgs) Handles GridControl1.RowsHidden
        If pUpdating Then
            Exit Sub
        End If

        pUpdating = True
        Dim grid As Syncfusion.Windows.Forms.Grid.GridControlBase = sender

        Dim i As Integer
        For i = e.From To e.To
            grid.Model.Rows.Hidden(i) = False
            grid.Model.RowHeights(i) = 1
        Next

        pUpdating = False

        Dim lSuppresEventsSave As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        Dim lRow As RDRow
        For i = e.From To e.To
            lRow = Rows.Item(i)
            lRow.Height = 1
        Next

        RDCommon.SuppressEvents = lSuppresEventsSave

        mLastRangeForSelectionChanged = Nothing

        RDReportCommon.OnElementChanged(CType(1028, RDCommon.RedrawMode), Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Detaches this control's handlers from every cached RDHierCellLabel and calls KillControls on
    ''' it, then empties the cache so the next render creates new labels. Grid text boxes in the
    ''' cache are left alone; other types and Nothing entries are reported. mControlListHash must
    ''' exist, and UpdateView checks for it before calling.
    ''' </summary>
    Public Sub RemoveAllControlsOnGrid()
        'Removes all controls from Cell on grid
        Dim lCoord As New RDCommon.GridCordinates
        For Each lControl As Control In mControlListHash.Values
            If Not lControl Is Nothing Then
                If TypeOf lControl Is RDHierCellLabel Then
                    CType(lControl, RDHierCellLabel).KillControls()
                    RemoveHandler CType(lControl, RDHierCellLabel).CellSelected, AddressOf ProcessCellSelectedEvent
                    RemoveHandler CType(lControl, RDHierCellLabel).CellDeselected, AddressOf ProcessCellDeselectedEvent
                    RemoveHandler CType(lControl, RDHierCellLabel).CellRerender, AddressOf ProcessCellRerenderEvent
                ElseIf TypeOf lControl Is Syncfusion.Windows.Forms.Grid.GridTextBoxControl Then
                    ' don't remove these!
                Else
                    Log.Trace.Fail("no more supported", "")
                End If
            Else
                Log.Debug.Fail("Control is Nothing?", "")
            End If
        Next
        mControlListHash.Clear()
    End Sub

#End Region

#Region "Updates Controls on Grid"
    ''' <summary>
    ''' Selects an element of this grid's block in the grid, after clearing the current selection;
    ''' elements of other blocks return False. Components select their parent cell. Selections
    ''' recurse on their element, or, when non-contiguous, on each child. Ranges select their
    ''' coordinates. Rows, row patterns, groups and sections extend one column to the left, into the
    ''' row header when they start at column 1. A column extends one row up, and a block reaches to
    ''' the grid's last row and column. Example: a row at row 3 spanning columns 1 to 5 selects
    ''' (3,0)-(3,5).
    ''' </summary>
    Public Function SelectElement(ByVal iElement As IRD_Element) As Boolean
        Dim lCell As RDCell
        ClearSelection()

        Log.Trace.Assert(Not Block Is Nothing, "No information provided")

        If iElement.GetCorrespondingBlock IsNot Block Then
            Exit Function
        End If

        ' Return Value
        SelectElement = True

        If TypeOf iElement Is RDCellComponent Then
            iElement = iElement.Parent
        End If

        If TypeOf iElement Is RDSelection Then
            Dim lSelection As RDSelection = RDReportCommon.cRDSelection(iElement)
            Select Case lSelection.Type
                Case RDSelection.myType.Singleonly
                    Return SelectElement(lSelection.RDElement)
                Case RDSelection.myType.Range
                    Return SelectElement(lSelection.RDElement)
                Case RDSelection.myType.NonContiguous
                    Dim lElement As IRD_Element
                    For Each lCol As DictionaryEntry In lSelection.GetChildCollection
                        lElement = CType(lCol.Value, IRD_Element)
                        ' And rather than AndAlso, so every child is selected even after one
                        ' fails.
                        SelectElement = (SelectElement And SelectElement(lElement))
                    Next
                    Return SelectElement
                Case Else
                    Log.Debug.Fail("try to optimize!", "")
                    Return False
            End Select
        ElseIf TypeOf iElement Is RDRange Then
            Dim lRange As RDRange = RDReportCommon.cRDRange(iElement)
            Return SelectElementInGrid(lRange.GetCoordinates.Top, lRange.GetCoordinates.Left, lRange.GetCoordinates.Bottom, lRange.GetCoordinates.Right)
        End If

        Log.Trace.Assert(Not iElement Is Nothing, "No information provided")

        ' In unit-test mode, events stay on while the grid selection changes.
        Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
        If Not Log.Trace.UnitTestsMode Then
            RDCommon.SuppressEvents = True
        End If


        ' Only the single-element path suspends layout and painting; the selection and range cases
        ' returned above.
        pUpdating = True
        ' New Layout during Add/Update to have no sideeffect
        GridControl1.SuspendLayout()
        'Method for adding and updating all elements
        GridControl1.BeginUpdate()

        Dim lGridCoord As RDCommon.GridCordinates = iElement.GetCoordinates
        If TypeOf iElement Is RDCell Then
            SelectElement = SelectElementInGrid(lGridCoord.Top, lGridCoord.Left, lGridCoord.Bottom, lGridCoord.Right)
            'Everntuell noch mal prüfen Wert ggf. aufarbeiten
        ElseIf TypeOf iElement Is RDCellComponent Then

        ElseIf TypeOf iElement Is RDRow Then
            SelectElement = SelectElementInGrid(lGridCoord.Top, lGridCoord.Left - 1, lGridCoord.Bottom, lGridCoord.Right)
        ElseIf TypeOf iElement Is RDRowpattern Then
            SelectElement = SelectElementInGrid(lGridCoord.Top, lGridCoord.Left - 1, lGridCoord.Bottom, lGridCoord.Right)
        ElseIf TypeOf iElement Is RDColumn Then
            SelectElement = SelectElementInGrid(lGridCoord.Top - 1, lGridCoord.Left, lGridCoord.Bottom, lGridCoord.Right)
        ElseIf TypeOf iElement Is RDGroup Then
            SelectElement = SelectElementInGrid(lGridCoord.Top, lGridCoord.Left - 1, lGridCoord.Bottom, lGridCoord.Right)
        ElseIf TypeOf iElement Is RDSection Then
            SelectElement = SelectElementInGrid(lGridCoord.Top, lGridCoord.Left - 1, lGridCoord.Bottom, lGridCoord.Right)
        ElseIf TypeOf iElement Is RDBlock Then
            SelectElement = SelectElementInGrid(lGridCoord.Top, lGridCoord.Left, GridControl1.RowCount, GridControl1.ColCount)
        Else
            Log.Debug.Fail("not supported element", "")
            SelectElement = False
        End If

        GridControl1.EndUpdate()
        GridControl1.ResumeLayout()
        GridControl1.Refresh()
        pUpdating = False
        RDCommon.SuppressEvents = lSuppressEvents

        Return SelectElement


    End Function


    ' Update von selektierten Elementen
    '================================================================
    Public Overloads Function UpdateGridElement(ByVal iElement As IRD_Element, Optional ByVal iCallNumber As Integer = 0) As Boolean
        ' Re-renders the grid cells of an element of this block. iCallNumber counts recursion
        ' depth: only the outermost call (0) suspends events, layout and painting, and only it
        ' restores them through FreeGrid, so a section that updates each row in turn redraws once.
        ' Selections and ranges recurse on their parts. Rows, row patterns and columns re-render
        ' their cells, and groups and sections recurse on their rows. A failed re-render rebuilds
        ' the whole block through UpdateView.
        Dim lCell As RDCell

        Log.Trace.Assert(Not Block Is Nothing, "No information provided")

        ' Elements of other blocks return False before anything is suspended.
        If iElement.GetCorrespondingBlock IsNot Block Then
            Exit Function
        End If

        ' Saves SupressEvents before Supressing Paintevents avoids tons of Excess repaints
        Dim lSuppressEventsSaveForFreeGrid As Boolean = RDCommon.SuppressEvents
        ' SupressEvents to avoid Excess repaints
        If iCallNumber = 0 Then
            RDCommon.SuppressEvents = True
            ' avoid that itemCollection can be changed when updating the list
            pUpdating = True
            ' New Layout during Add/Update to have no sideeffect
            GridControl1.SuspendLayout()
            'Method for adding and updating all elements
            GridControl1.BeginUpdate()
        End If

        ' Return Value
        UpdateGridElement = True

        If TypeOf iElement Is RDCellComponent Then
            iElement = iElement.Parent
        End If
        If TypeOf iElement Is RDSelection Then
            Dim lSelection As RDSelection = RDReportCommon.cRDSelection(iElement)
            Select Case lSelection.Type
                Case RDSelection.myType.Singleonly
                    Dim lResult As Boolean = UpdateGridElement(lSelection.RDElement, iCallNumber + 1)
                    FreeGrid(iCallNumber, lSuppressEventsSaveForFreeGrid)
                    Return lResult
                Case RDSelection.myType.Range
                    Dim lResult As Boolean = UpdateGridElement(lSelection.RDElement, iCallNumber + 1)
                    FreeGrid(iCallNumber, lSuppressEventsSaveForFreeGrid)
                    Return lResult
                Case RDSelection.myType.NonContiguous
                    Dim lElement As IRD_Element
                    For Each lCol As DictionaryEntry In lSelection.GetChildCollection
                        lElement = CType(lCol.Value, IRD_Element)
                        ' And rather than AndAlso, so every child is re-rendered even after a
                        ' failure.
                        UpdateGridElement = UpdateGridElement And UpdateGridElement(lElement, iCallNumber + 1)
                    Next
                    FreeGrid(iCallNumber, lSuppressEventsSaveForFreeGrid)
                    Return UpdateGridElement
                Case Else
                    Log.Debug.Fail("try to optimize!", "")
                    ' Unknown selection types rebuild the whole block and report False.
                    UpdateView(Block, True)
                    FreeGrid(iCallNumber, lSuppressEventsSaveForFreeGrid)
                    Return False
            End Select
        ElseIf TypeOf iElement Is RDRange Then
            Dim lRange As RDRange = RDReportCommon.cRDRange(iElement)
            Dim lElement As IRD_Element
            For Each lCol As DictionaryEntry In lRange.GetChildCollection
                lElement = CType(lCol.Value, IRD_Element)
                UpdateGridElement = UpdateGridElement And UpdateGridElement(lElement, iCallNumber + 1)
            Next
            FreeGrid(iCallNumber, lSuppressEventsSaveForFreeGrid)
            Return UpdateGridElement
        End If

        Log.Trace.Assert(Not iElement Is Nothing, "No information provided")

        If TypeOf iElement Is RDCell Then
            UpdateGridElement = FindCellAndReRender(iElement)
        ElseIf TypeOf iElement Is RDCellComponent Then

        ElseIf TypeOf iElement Is RDRow Then
            Dim lRow As RDRow = RDReportCommon.cRDRow(iElement)
            For Each lCell In lRow.getCells.Values
                UpdateGridElement = UpdateGridElement And FindCellAndReRender(lCell)
            Next
        ElseIf TypeOf iElement Is RDRowpattern Then
            Dim lRowpat As RDRowpattern = RDReportCommon.cRDRowPattern(iElement)
            Dim lRow As RDRow
            For Each lRow In lRowpat.GetRows.Values
                For Each lCell In lRow.getCells.Values
                    UpdateGridElement = UpdateGridElement And FindCellAndReRender(lCell)
                Next
            Next
        ElseIf TypeOf iElement Is RDColumn Then
            Dim lColumn As RDColumn = RDReportCommon.cRDColumn(iElement)
            For Each lCell In lColumn.getCells.Values
                UpdateGridElement = UpdateGridElement And FindCellAndReRender(lCell)
            Next
        ElseIf TypeOf iElement Is RDGroup Then
            Dim lGroup As RDGroup = RDReportCommon.cRDGroup(iElement)
            Dim lRow As RDRow
            For Each lRow In lGroup.GetRows.Values
                UpdateGridElement = UpdateGridElement And UpdateGridElement(lRow, iCallNumber + 1)
            Next
        ElseIf TypeOf iElement Is RDSection Then
            Dim lSection As RDSection = RDReportCommon.cRDSection(iElement)
            Dim lRow As RDRow
            For Each lRow In lSection.GetRows.Values
                UpdateGridElement = UpdateGridElement And UpdateGridElement(lRow, iCallNumber + 1)
            Next
        Else
            Log.Debug.Fail("not supported element", "")
            UpdateGridElement = False
        End If

        ' A failed or unsupported element triggers a full rebuild of the block with iInitial True,
        ' which replaces all cell labels.
        If UpdateGridElement = False Then
            Log.Debug.Fail("not a case!", "")
            UpdateView(Block, True)
        End If

        FreeGrid(iCallNumber, lSuppressEventsSaveForFreeGrid)
        Return UpdateGridElement
    End Function

    ' Restauriert die System-Var
    '================================================================
    Private Sub FreeGrid(ByVal iCallNumber As Integer, ByVal lLastSuppressEvents As Boolean)
        ' Only the outermost UpdateGridElement call (depth 0) restores the grid and puts back the
        ' SuppressEvents value it saved; nested calls do nothing here.
        If iCallNumber = 0 Then
            GridControl1.EndUpdate()
            GridControl1.ResumeLayout()
            GridControl1.Refresh()
            pUpdating = False
            RDCommon.SuppressEvents = lLastSuppressEvents
        End If
    End Sub


    ''' <summary>
    ''' True only for an RDCell found in the grid, which is then re-rendered in place.
    ''' </summary>
    Private Function FindCellAndReRender(ByVal iElement As IRD_Element) As Boolean
        Dim lRow As Integer = -1
        Dim lCol As Integer = -1
        If TypeOf iElement Is RDCell Then
            If FindCellWithElementInGrid(iElement, lRow, lCol) Then
                RenderCellInGrid(RDReportCommon.cRDCell(iElement), lRow, lCol)
                Return True
            Else
                Return False
            End If
        Else
            Log.Debug.Fail("not supported", "")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Finds a cell's grid position, normally from mCellLinkHash: an entry of {3, 2} gives row 3,
    ''' column 2. An unknown Guid is reported, and the grid cells' Tags are then searched for the
    ''' same object by reference. On a hit, lRow and lColumn hold that position.
    ''' </summary>
    Private Function FindCellWithElementInGrid(ByVal iElement As IRD_Element, ByRef lRow As Integer, ByRef lColumn As Integer) As Boolean
        Log.Trace.Assert(TypeOf iElement Is RDCell, "No information provided")
        If mCellLinkHash.Contains(iElement.Guid) Then
            Dim lCoord() As Integer = mCellLinkHash(iElement.Guid)
            lRow = lCoord(0)
            lColumn = lCoord(1)
            Return True
        Else
            Log.Trace.Fail("unknown cell?", "")

            For lRow = 1 To GridControl1.RowCount
                For lColumn = 1 To GridControl1.ColCount

                    Dim lObj As Object = GridControl1.Item(lRow, lColumn).Tag
                    If lObj IsNot Nothing Then
                        If TypeOf lObj Is RDCell Then
                            Dim lRDCell As RDCell = RDReportCommon.cRDCell(lObj)
                            If lRDCell Is iElement Then
                                Return True
                            End If
                        Else
                            Log.Debug.Fail("wrong type", "")
                        End If
                    End If
                Next lColumn
            Next lRow

            Return False
        End If
    End Function


    ''' <summary>
    ''' Shows the given rows without a block (header and footer row patterns).
    ''' </summary>
    Public Sub UpdateView(ByVal iRows As RDRows)
        ' Assigning Rows sets mRows, and the Nothing block passed next makes the Rows getter
        ' return these rows.
        Rows = iRows
        UpdateView(Nothing, True)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid from the block's rows, or from mRows when iBlock is Nothing. Covered
    ''' ranges, selections and data are cleared, and the row and column counts and sizes come from
    ''' the model. Every cell is rendered at its position in collection order, and each position
    ''' goes into a fresh mCellLinkHash. With iInitial True the cached labels are discarded and
    ''' recreated; with False they are reused. Selection is disabled, and pUpdating and
    ''' SuppressEvents are set, during the rebuild.
    ''' </summary>
    Public Sub UpdateView(ByVal iBlock As RDBlock, ByVal iInitial As Boolean)
        Log.Push(Log.Level.Moderate, "RDGrid.UpdateView", Nothing)
        Block = iBlock
        ' Nothing to show, neither a block nor rows: the grid keeps its old contents.
        If pBlock Is Nothing AndAlso mRows Is Nothing Then
            Exit Sub
        End If
        Dim lRow, lCol As Integer
        Dim lRDRow As RDRow
        Dim lRDCell As RDCell

        Dim lFlag As Boolean

        Dim lRows As RDRows = Rows
        ' A block without rows also leaves the grid unchanged.
        If Rows Is Nothing Then
            Exit Sub
        End If

        ' avoid that itemCollection can be changed when updating the List
        pUpdating = True
        ' Saves Supress events to avoid that style update cause spurious events
        lFlag = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        ' New layout so that adding elements or changing style update have no sideeffect
        GridControl1.SuspendLayout()
        ' Experimental
        GridControl1.BeginUpdate()

        'fast initialization (resetting)
        GridControl1.CoveredRanges.Clear()
        GridControl1.Selections.Clear()
        GridControl1.Data.Clear()
        ' prevent selection because of performance
        GridControl1.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.None
        GridControl1.Properties.ColHeaders = True

        ' One grid row per model row, numbered from 1 in the order of lRows.Values.
        GridControl1.Data.RowCount = lRows.Count
        If lRows.Count > 0 Then
            ' The column count comes from the first row's cells, so all rows are expected to have
            ' as many cells. With no rows, the column count is not set here.
            GridControl1.Data.ColCount = RDReportCommon.cRDRow(Rows.GetByIndex(0)).getCells.Count
        End If

        ' loading grid.ImageList with icons 1-based not 0-based
        GridControl1.TableStyle.ImageList = imgGridIcons

        For lCol = 1 To GridControl1.ColCount

            ' Column widths are taken from the cells of row 1.
            GridControl1.ColWidths.Item(lCol) = RDReportCommon.cRDCell(RDReportCommon.cRDRow(lRows.Item(1)).getCells.Item(lCol)).Width

        Next
        ' Rendering of all cells in the grid
        ' create a repository
        pRepository = New RDGridRepository()
        ' RemoveAllControlsOnGrid is skipped on the first build, when no cache exists yet.
        If iInitial Then
            If Not mControlListHash Is Nothing Then
                RemoveAllControlsOnGrid()
            End If
            mControlListHash = New Hashtable
        End If
        ' The position table is rebuilt on every call, initial or not.
        mCellLinkHash = New Hashtable

        ' Render all cells.
        lRow = 1
        lCol = 1
        For Each lRDRow In lRows.Values
            ' A Nothing entry is reported but still takes a grid row, so later rows keep their
            ' positions.
            If Not lRDRow Is Nothing Then
                ' Set the height from the model
                GridControl1.RowHeights.Item(lRow) = lRDRow.Height
                ' Now render all cells in the row

                For Each lRDCell In lRDRow.getCells.Values
                    RenderCellInGrid(lRDCell, lRow, lCol)
                    ' Hashtable.Add throws on a Guid already present, so each cell may appear only
                    ' once in the shown rows.
                    mCellLinkHash.Add(lRDCell.Guid, New Integer() {lRow, lCol})
                    lCol += 1
                Next lRDCell
                lCol = 1
            Else
                Log.Debug.Fail("Row is, but nothing?", "")
            End If
            lRow += 1
        Next lRDRow

        ' restore selection-ability
        GridControl1.AllowSelection = CType(255, Syncfusion.Windows.Forms.Grid.GridSelectionFlags)


        ' restore events
        RDCommon.SuppressEvents = lFlag

        If Not pCurSelection Is Nothing AndAlso pCurSelection.Type = RDSelection.myType.Singleonly Then
        End If

        ' The grid does not scroll to bring the current cell into view.
        GridControl1.AllowScrollCurrentCellInView = Syncfusion.Windows.Forms.Grid.GridScrollCurrentCellReason.None
        GridControl1.EndUpdate()
        ' Layout activate
        GridControl1.ResumeLayout()
        ' Force Grid refresh. Unfortunately we can not have one LayoutManager perform Invalidate because defined syncfusion.windows.forms.SizingGripControl as child.
        GridControl1.Refresh()
        ' SuppressEvents was restored before layout and painting resumed; pUpdating is released
        ' last.
        pUpdating = False

    End Sub

    ''' <summary>
    ''' Renders one model cell into the grid cell at lCurRow, lCurCol. The label comes from the grid
    ''' cell's existing control, else from the cache, else it is created with this control's three
    ''' handlers and cached by Guid. The grid cell's Tag points at the model cell. Followers of a
    ''' merge keep their label but are not rendered; a merge master renders and adds its covered
    ''' range. Failures are logged and never passed on.
    ''' </summary>
    Private Sub RenderCellInGrid(ByVal iCell As RDCell, ByVal lCurRow As Integer, ByVal lCurCol As Integer)
        Dim lHeight As Integer
        Dim lCellLabel As RDHierCellLabel
        Dim lWidth As Integer
        Try
            Log.Push(Log.Level.Moderate, "Render Cell ROW=" & lCurRow & ", COL=" & lCurCol & ", COMP.COUNT=" & iCell.Components.Count, Nothing)
            ' The label is sized from the grid's current column width and row height, so
            ' UpdateView sets those first.
            lWidth = GridControl1.ColWidths.Item(lCurCol)
            lHeight = GridControl1.RowHeights.Item(lCurRow)

            ' Save the Reference to the domain-cell in the grid cell
            Try
                ' FindCellWithElementInGrid searches this Tag when a Guid is missing from
                ' mCellLinkHash.
                GridControl1.Item(lCurRow, lCurCol).Tag = iCell
            Catch eCellTag As Exception
                Log.Trace.Exception(eCellTag, "RenderCellInGrid: Row: " & lCurRow & ", Col: " & lCurCol)
            End Try

            ' Experimental Mode
            Log.Push(Log.Level.Moderate, "Render Start", Nothing)
            If GridControl1.Item(lCurRow, lCurCol).Control Is Nothing Then
                If Not mControlListHash(iCell.Guid) Is Nothing Then
                    lCellLabel = DirectCast(mControlListHash(iCell.Guid), RDHierCellLabel)
                Else
                    ' Handlers are attached only when a label is created; reused labels keep
                    ' theirs, so no handler is attached twice.
                    lCellLabel = New RDHierCellLabel(iCell, lWidth, lHeight, True)

                    ' Anmelden am Event
                    AddHandler lCellLabel.CellSelected, AddressOf ProcessCellSelectedEvent
                    AddHandler lCellLabel.CellDeselected, AddressOf ProcessCellDeselectedEvent
                    AddHandler lCellLabel.CellRerender, AddressOf ProcessCellRerenderEvent
                    mControlListHash.Add(iCell.Guid, lCellLabel)
                End If
                ' The cell is made Static before the control is assigned and switched to Control
                ' afterwards; the same sequence runs again below with events suppressed.
                GridControl1.Item(lCurRow, lCurCol).Text = ""
                GridControl1.Item(lCurRow, lCurCol).CellType = "Static"
                GridControl1.Item(lCurRow, lCurCol).Control = lCellLabel
                GridControl1.Item(lCurRow, lCurCol).CellType = "Control"
            Else
                lCellLabel = DirectCast(GridControl1.Item(lCurRow, lCurCol).Control, RDHierCellLabel)
            End If

            ' A grid cell whose label belongs to another model cell is reported and repointed to
            ' this one.
            If lCellLabel.Cell IsNot iCell Then
                Log.Debug.Fail("is it possible?", "")
                lCellLabel.Cell = iCell
            End If
            ' A merge follower stops here; the master's covered range hides it.
            If lCellLabel.Cell.isMergedFollow Then
                Exit Sub
            End If
            lCellLabel.RenderMe()

            Dim lSuppressEventsSave As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            GridControl1.Item(lCurRow, lCurCol).Text = ""
            GridControl1.Item(lCurRow, lCurCol).CellType = "Static"
            GridControl1.Item(lCurRow, lCurCol).Control = lCellLabel
            GridControl1.Item(lCurRow, lCurCol).CellType = "Control"
            ' Only a merge master adds the covered range, so the merged area shows the master's
            ' label.
            If lCellLabel.Cell.isMerged And lCellLabel.Cell.MergeType = RDCell.eMergeType.Master Then
                GridControl1.CoveredRanges.Add(lCellLabel.Cell.MergedGridRangeInfo)
            End If
            RDCommon.SuppressEvents = lSuppressEventsSave

            Log.Push(Log.Level.Moderate, "Render End", Nothing)
        Catch eRenderCell As Exception
            Log.Debug.Exception(eRenderCell, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Renders a cell as plain grid text instead of a label. The cell style gives the background.
    ''' The first component's text style (components are indexed from 1) overrides the background
    ''' when its own is not empty, and sets the font and text color. With no components, only the
    ''' background and text are set.
    ''' </summary>
    Private Sub RenderCellWithSyncfusion(ByVal iCell As RDCell, ByVal iRow As Integer, ByVal iCol As Integer)
        ' Save the Reference to the domain-cell in the grid cell
        GridControl1.Item(iRow, iCol).Tag = iCell
        GridControl1.Item(iRow, iCol).CellType = "Static"

        ' Determining Style
        Dim lCellstyle As RDCellStyle = iCell.VisibleFormat.CellStyle
        GridControl1.Item(iRow, iCol).BackColor = lCellstyle.BackgroundColor
        GridControl1.Item(iRow, iCol).Text = iCell.DisplayString
        Dim lTextstyle As RDTextStyle
        If iCell.Components.Count > 0 Then
            lTextstyle = RDReportCommon.cRDCellComponent(iCell.Components.Item(1)).VisibleFormat.TextStyle
        End If

        If Not lTextstyle Is Nothing Then
            If Not lTextstyle.BackgroundColor.IsEmpty Then
                GridControl1.Item(iRow, iCol).BackColor = lTextstyle.BackgroundColor
            End If

            Dim lTextFont As System.Drawing.Font = lTextstyle.Font
            GridControl1.Item(iRow, iCol).Font.FontStyle = lTextFont.Style
            GridControl1.Item(iRow, iCol).Font.Facename = lTextFont.Name
            GridControl1.Item(iRow, iCol).Font.Size = lTextFont.Size
            GridControl1.Item(iRow, iCol).TextColor = lTextstyle.TextColor
        End If

    End Sub

#End Region

#Region "XPMenu"

    ''' <summary>
    ''' Builds the control's context menu: add data provider, insert report section, and, after a
    ''' separator, delete section. Each item shares RDCommon.GlobalImageList and calls a handler
    ''' that passes the action on to the controller.
    ''' </summary>
    Private Sub CreateContextMenu()
        Dim pMenu As XPMenus.PopupMenu = New XPMenus.PopupMenu
        pMenu.ParentBarItem = New XPMenus.ParentBarItem("")

        Dim pBItem As XPMenus.BarItem

        pBItem = New XPMenus.BarItem
        pBItem.Text = RDCommon.GetTextFromBW("211", "Add Data Provider", "", "", "", "") & "..."
        pBItem.ImageList = RDCommon.GlobalImageList
        pBItem.ImageIndex = 212
        AddHandler pBItem.Click, AddressOf ContextInsertDataProvider
        pMenu.ParentBarItem.Items.Add(pBItem)

        pBItem = New XPMenus.BarItem
        pBItem.Text = RDCommon.GetTextFromBW("088", "Insert Report Section", "", "", "", "")
        pBItem.ImageList = RDCommon.GlobalImageList
        pBItem.ImageIndex = 210
        AddHandler pBItem.Click, AddressOf ContextInsertStaticSection
        pMenu.ParentBarItem.Items.Add(pBItem)

        pMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))

        pBItem = New XPMenus.BarItem
        pBItem.Text = RDCommon.GetTextFromBW("075", "Delete Section...", "", "", "", "")
        pBItem.ImageList = RDCommon.GlobalImageList
        pBItem.ImageIndex = 10
        AddHandler pBItem.Click, AddressOf ContextDeleteBlock
        pMenu.ParentBarItem.Items.Add(pBItem)

        ' The menu is registered with the trace recorder before it is attached.
        RDCommon.Trace.Recorder.AddTraceListener(pMenu, "GRID", "1", "X", "X")

        RDReportCommon.Controller.RDControl.SetXPContextMenu(Me, pMenu)


    End Sub

    ''' <summary>
    ''' Deletes the section only after the user confirms with Yes.
    ''' </summary>
    Private Sub ContextDeleteBlock(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iAns As MsgBoxResult = Message.QuestionYesNo(RDCommon.GetTextFromBW("090", "Delete Section", "", "", "", ""), RDCommon.GetTextFromBW("605", "Do you really want to delete this section?", "", "", "", ""))
        If iAns = MsgBoxResult.Yes Then
            RDReportCommon.Controller.DeleteBlock(True)
        End If
    End Sub

    ''' <summary>
    ''' Passes Nothing to the controller, which decides the section and data provider.
    ''' </summary>
    Private Sub ContextInsertDataProvider(ByVal sender As Object, ByVal e As System.EventArgs)
        RDReportCommon.Controller.InsertSectionWithDataProvider(Nothing)
    End Sub

    Private Sub ContextInsertStaticSection(ByVal sender As Object, ByVal e As System.EventArgs)
        RDReportCommon.Controller.InsertStaticSection()
    End Sub
#End Region

End Class

#End Region
