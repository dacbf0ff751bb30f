' Wraps whatever the user has selected in the report grid so it can be used like any other report
' element. The selection can be one element (a cell, cell component, row, column or block), one
' rectangular RDRange, or several RDRanges for a multi-area selection. The constructors sort grid
' coordinates into these shapes, where a Top or Left of 0 stands for a column-header or row-header
' hit, and store the result in mElement, mType, mSubType and the mCells/mRows/mColumns lists. Most
' overridden members then branch on mType: single and range selections forward to mElement, and
' multi-area selections either combine the answers of their ranges or return a neutral value. The
' context-menu commands for delete, merge and fit-width act on the stored rows, columns or range.
' They hold RDCommon.SuppressEvents while they work, restore it afterwards and then raise
' RDReportCommon.OnElementChanged with a redraw mode.
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Windows.Forms
Imports System.Drawing
Imports Syncfusion.Windows.Forms
Imports System
Imports com.sap.bi.et.common.appl

''' <summary>
''' Inherits RDbElement so a selection can be passed wherever a report element is expected. mType
''' decides whether a member forwards to mElement or works over the ranges kept in mCells.
''' </summary>
Public Class RDSelection
    Inherits RDbElement
    ''' <summary>
    ''' Singleonly wraps one element. This includes a whole block, which a corner click on a
    ''' non-empty grid produces. Range wraps one rectangular RDRange, or no element at all for a
    ''' corner click on an empty grid. NonContiguous keeps one RDRange per grid area in mCells and
    ''' leaves mElement Nothing.
    ''' </summary>
    Public Enum myType
        Singleonly = 1
        Range = 2
        NonContiguous = 3
    End Enum
    ''' <summary>
    ''' Set only for a Range built from full column headers or full row headers. It drives
    ''' MenuDeleteText, CanDelete, the context-menu entries and the delete and fit-width handlers.
    ''' It stays NotDefined for plain cell ranges and for every other shape.
    ''' </summary>
    Public Enum mySubType
        NotDefined = 1
        Rows = 2
        Columns = 3
    End Enum
    ''' <summary>
    ''' Holds the one selected cell for a single cell, and the range's children after UnifySelection
    ''' for a Range. For NonContiguous it holds the RDRange objects, one per selected area, not
    ''' cells.
    ''' </summary>
    Dim mCells As RDCells
    ''' <summary>
    ''' Rows of a multi-row header selection, taken from the grid's row collection. It is Nothing
    ''' for every other shape, and the delete handler checks for that before comparing counts.
    ''' </summary>
    Dim mRows As RDRows
    ''' <summary>
    ''' One RDColumn per column of a multi-column header selection. It is Nothing for every other
    ''' shape and is read by the delete and fit-width handlers.
    ''' </summary>
    Dim mColumns As RDColumns
    ''' <summary>
    ''' Grid index of the single row or single column chosen through its header.
    ''' </summary>
    Dim mPosition As Integer
    Dim mContextMenu As PopupMenu
    ''' <summary>
    ''' The element that most members forward to. It is Nothing for NonContiguous selections and for
    ''' a corner click on an empty grid, so the getters that guard against Nothing return defaults
    ''' in those cases.
    ''' </summary>
    Dim mElement As IRD_Element
    ''' <summary>
    ''' Coordinates of mElement, captured once by UnifySelection at the end of construction.
    ''' </summary>
    Dim pRangeCoords As RDCommon.GridCordinates
    Dim mType As myType
    Dim mSubType As mySubType = mySubType.NotDefined
    ''' <summary>
    ''' Sorts one grid rectangle by which header was hit. Top = 0 with Left = 0 is the corner (whole
    ''' grid), Top = 0 alone is a column header, Left = 0 alone is a row header, and anything else
    ''' is one cell or a block of cells. The constructor finishes with UnifySelection so that mCells
    ''' and pRangeCoords match the chosen element.
    ''' </summary>
    Public Sub New(ByVal iGridSelection As RDCommon.GridCordinates, ByVal iRows As RDRows)
        Try
            ' Removes whatever RDReportCommon keeps under the inherited pGuid before the selection
            ' is built. A failure there is only logged, so construction always goes on.
            RDReportCommon.Elements_Remove(pGuid)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
        Dim x, y As Integer
        Dim lGridSelection As RDCommon.GridCordinates
        Dim lRows As RDRows
        lGridSelection = iGridSelection
        lRows = iRows
        ' For a corner click with rows present, the whole block is wrapped. A range from (1,1) to
        ' the bottom-right of the last row is built, and its block is asked for.
        If lGridSelection.Top = 0 And lGridSelection.Left = 0 Then ' Whole Grid (Documentation)
            ' An empty grid leaves no element. UnifySelection then exits early, and the guarded
            ' getters fall back to default formats and sentinel sizes.
            If lRows.Count = 0 Then
                mElement = Nothing
                mType = myType.Range
            Else
                Dim tempGridCordinates As New RDCommon.GridCordinates
                ' The last row's coordinates give the bottom-right corner, and Top and Left are
                ' then moved to 1. For example, a last row covering row 5, columns 1 to 4, becomes
                ' the range (1,1)-(5,4).
                tempGridCordinates = cRDRow(lRows(lRows.Count)).GetCoordinates
                tempGridCordinates.Top = 1
                tempGridCordinates.Left = 1
                mElement = New RDRange(tempGridCordinates, iRows).GetCorrespondingBlock
                mType = myType.Singleonly
            End If
        ElseIf lGridSelection.Top = 0 And lGridSelection.Left > 0 Then
            ' A single column header (Left equals Right) wraps one RDColumn built over all rows,
            ' not a range.
            If lGridSelection.Left = lGridSelection.Right Then
                'One column selected
                mElement = New RDColumn(lRows, lGridSelection.Left)
                mPosition = lGridSelection.Left
                mType = myType.Singleonly
            Else
                ' Top is 0 in this branch, so an open Bottom of 0 is always filled with the row
                ' count. For example, columns 2 to 4 with Bottom 0 in a 6-row grid become
                ' (0,2)-(6,4) before the RDRange is built.
                If lGridSelection.Top = 1 OrElse lGridSelection.Top = 0 Then
                    If lGridSelection.Bottom = 0 Then lGridSelection.Bottom = lRows.Count
                End If
                'several columns 
                mElement = New RDRange(lGridSelection, iRows)
                ' Marks the range as column-based, which later enables the Fit Width and Delete
                ' Column(s) menu entries.
                mSubType = mySubType.Columns
                mColumns = New RDColumns()
                ' Builds one RDColumn per selected grid column, from Left to Right inclusive. Max
                ' keeps the start at 1 or above.
                For x = System.Math.Max(lGridSelection.Left, 1) To lGridSelection.Right
                    mColumns.Add(New RDColumn(lRows, x))
                Next
                mType = myType.Range
            End If
        ElseIf lGridSelection.Top > 0 And lGridSelection.Left = 0 Then
            'Full row(s) selected
            If lGridSelection.Top = lGridSelection.Bottom Then
                'One row selected
                mElement = cRDRow(lRows(lGridSelection.Top))
                ' A single row header wraps the row object itself, converted with cRDRow from the
                ' grid's collection.
                mPosition = lGridSelection.Top
                mType = myType.Singleonly
            Else
                ' Left is 0 in this branch, so an open Right of 0 is filled with the Right
                ' coordinate of the first row, which is taken as the grid's width.
                If lGridSelection.Left = 1 OrElse lGridSelection.Left = 0 Then
                    If lGridSelection.Right = 0 Then lGridSelection.Right = cRDRow(lRows(1)).GetCoordinates.Right
                End If
                mElement = New RDRange(lGridSelection, iRows)
                'several rows
                mSubType = mySubType.Rows
                mRows = New RDRows()
                ' Collects the row entries of lRows for Top to Bottom inclusive, so the delete
                ' handler later acts on those rows.
                For y = System.Math.Max(lGridSelection.Top, 1) To lGridSelection.Bottom
                    mRows.Add(lRows(y))
                Next
                mType = myType.Range
            End If
        ElseIf lGridSelection.Left = lGridSelection.Right And lGridSelection.Top = lGridSelection.Bottom Then
            'One Cell selected
            mType = myType.Singleonly
            ' Top picks the row and Left picks the cell inside that row. For example, (3,2)-(3,2)
            ' yields the second cell of row 3. The cell also goes into mCells because
            ' UnifySelection leaves mCells alone for single selections.
            mElement = cRDCell(cRDRow(lRows(lGridSelection.Top)).getCells.Item(lGridSelection.Left))
            mCells = New RDCells()
            mCells.Add(mElement)
        Else
            'several Cells selected
            mType = myType.Range
            ' Any other rectangle becomes a plain RDRange with mSubType left NotDefined, so it
            ' offers no row or column delete.
            mElement = New RDRange(lGridSelection, iRows)
        End If
        ' Must run after mElement and mType are final, because it reads both to fill mCells and
        ' pRangeCoords.
        UnifySelection()

    End Sub

    ''' <summary>
    ''' Wraps an element that already exists. The selection is Singleonly unless the element is an
    ''' RDRange, so a block, row or column passed here stays a single selection. Clone and
    ''' CheckIfdeleteSection build their selections this way.
    ''' </summary>
    Public Sub New(ByVal iElement As IRD_Element)
        Log.Push(Log.Level.Entry, "RDSelection Constructor: Element")
        Try
            RDReportCommon.Elements_Remove(pGuid)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
        mElement = iElement
        mType = myType.Singleonly
        ' A cell is stored in mCells too, matching what the coordinate constructor does for a
        ' single cell.
        If TypeOf mElement Is RDCell Then
            mCells = New RDCells()
            mCells.Add(mElement)
        ElseIf TypeOf mElement Is RDRange Then
            mType = myType.Range
        End If
        UnifySelection()
    End Sub

    ''' <summary>
    ''' Builds a multi-area selection. Each grid range is turned into concrete bounds and wrapped as
    ''' an RDRange inside mCells. mElement stays Nothing, and UnifySelection is not called, so every
    ''' member has to take the NonContiguous branch.
    ''' </summary>
    Public Sub New(ByVal iRanges As Syncfusion.Windows.Forms.Grid.GridRangeInfoList, ByVal iRows As RDRows)
        Try
            RDReportCommon.Elements_Remove(pGuid)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
        Dim lRows As RDRows
        Dim lGrid As RDCommon.GridCordinates
        Dim x As Integer
        mType = myType.NonContiguous
        mElement = Nothing
        mCells = New RDCells()
        lRows = iRows
        ' The grid's range list is indexed from 0, while the report collections used elsewhere in
        ' this class are indexed from 1.
        For x = 0 To iRanges.Count - 1
            Dim tempgrdgi As Syncfusion.Windows.Forms.Grid.GridRangeInfo
            tempgrdgi = iRanges(x)
            lGrid = New RDCommon.GridCordinates
            lGrid.Top = tempgrdgi.Top
            lGrid.Bottom = tempgrdgi.Bottom
            lGrid.Left = tempgrdgi.Left
            lGrid.Right = tempgrdgi.Right

            ' A corner area expands to the full grid, from (1,1) to (row count, ColumnsCount). For
            ' an empty grid it becomes an all-zero range instead.
            If lGrid.Top = 0 And lGrid.Left = 0 Then ' Whole Grid (Documentation)
                If lRows.Count = 0 Then
                    lGrid.Top = 0
                    lGrid.Left = 0
                    lGrid.Right = 0
                    lGrid.Bottom = 0
                Else
                    lGrid.Top = 1
                    lGrid.Left = 1
                    lGrid.Right = lRows.ColumnsCount
                    lGrid.Bottom = lRows.Count
                End If

            ElseIf lGrid.Top = 0 And lGrid.Left > 0 Then
                'Full column(s) selected
                If lGrid.Left = lGrid.Right Then
                    'One column selected
                    lGrid.Top = 1
                    lGrid.Bottom = lRows.Count
                Else
                    'several columns 
                    lGrid.Top = 1
                    lGrid.Bottom = lRows.Count
                End If
            ElseIf lGrid.Top > 0 And lGrid.Left = 0 Then
                'Full row(s) selected
                If lGrid.Top = lGrid.Bottom Then
                    'One row selected
                    lGrid.Left = 1
                    lGrid.Right = lRows.ColumnsCount
                Else
                    'several rows

                    lGrid.Left = 1
                    lGrid.Right = lRows.ColumnsCount
                End If
            ElseIf lGrid.Left = lGrid.Right And lGrid.Top = lGrid.Bottom Then
                'One Cell selected

            Else
                'several Cells selected
            End If
            ' The RDRange is added to mCells even though that collection is typed for cells.
            ' GetChildCollection and the aggregate properties read these entries back with
            ' cRDRange.
            Dim lRangeElement As New RDRange(lGrid, iRows)
            mCells.Add(lRangeElement)
        Next

    End Sub

    ''' <summary>
    ''' Aligns mCells and pRangeCoords with mElement once construction is done. It returns at once
    ''' when there is no element. For a block it leaves mCells alone. For a non-single selection it
    ''' replaces mCells with the element's children. For a single selection it keeps whatever the
    ''' constructor stored.
    ''' </summary>
    Private Sub UnifySelection()
        If mElement Is Nothing Then Exit Sub
        Try
            If TypeOf mElement Is RDBlock Then
            ElseIf mType <> myType.Singleonly Then
                ' A failure while reading the children is only logged, so the coordinates below
                ' are still captured.
                mCells = mElement.GetChildCollection
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
        ' This call is outside the Try, so an exception from the element's GetCoordinates
        ' propagates to the constructor's caller.
        pRangeCoords = mElement.GetCoordinates

    End Sub

    ''' <summary>
    ''' Single and range selections return the element's format. With no element, they return a new
    ''' format built from clones of the default detail styles, so a caller can change it without
    ''' touching the defaults.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                    Format = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    Format = mElement.Format
                End If
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                    Format = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    Format = mElement.Format
                End If
            ElseIf mType = myType.NonContiguous Then
                ' Inside the Get, the name Format is the return variable, so the loop builds the
                ' result in place.
                Dim de As DictionaryEntry
                Dim lformat As RDFormat
                Format = New RDFormat()
                ' Each entry's Value is one of the RDRange objects that the multi-area constructor
                ' stored.
                For Each de In Me.GetChildCollection
                    lformat = cRDRange(de.Value).Format
                    Format.AddFormat(lformat)
                    ' Only the first range that supplies a cell style or a text style fills that
                    ' slot. The styles of later ranges only go through AddFormat.
                    If Not Format.HasCellStyle Then Format.CellStyle = lformat.CellStyle
                    If Not Format.HasTextStyle Then Format.TextStyle = lformat.TextStyle
                Next
                ' The combined format is left without an owner because it belongs to no single
                ' element.
                Format.OwnerElement = Nothing
            Else
                Log.Debug.Fail("not expected type")
                Format = Nothing
            End If


        End Get
        Set(ByVal value As RDFormat)
            ' With no element, the new format is ignored. A multi-area selection assigns the same
            ' format object to each of its ranges.
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                Else
                    mElement.Format = value
                End If

            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                Else
                    mElement.Format = value
                End If

            ElseIf mType = myType.NonContiguous Then
                Dim de As DictionaryEntry
                For Each de In Me.GetChildCollection
                    cRDRange(de.Value).Format = value
                Next
            Else
                Log.Debug.Fail("not expected type")

            End If


        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as Format, but in the multi-area case the first range's cell style
    ''' and text style are cloned before they are stored in the combined result.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                    FormatForToolbarCommands = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    FormatForToolbarCommands = mElement.FormatForToolbarCommands
                End If
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                    FormatForToolbarCommands = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    FormatForToolbarCommands = mElement.FormatForToolbarCommands
                End If
            ElseIf mType = myType.NonContiguous Then
                Dim de As DictionaryEntry
                Dim lformat As RDFormat
                FormatForToolbarCommands = New RDFormat()
                For Each de In Me.GetChildCollection
                    lformat = cRDRange(de.Value).FormatForToolbarCommands
                    FormatForToolbarCommands.AddFormat(lformat)
                    If FormatForToolbarCommands.HasCellStyle = False Then FormatForToolbarCommands.CellStyle = lformat.CellStyle.Clone(False)
                    If FormatForToolbarCommands.HasTextStyle = False Then FormatForToolbarCommands.TextStyle = lformat.TextStyle.Clone
                Next
                FormatForToolbarCommands.OwnerElement = Nothing
            Else
                Log.Debug.Fail("not expected type")
                FormatForToolbarCommands = Nothing
            End If


        End Get
    End Property

    ''' <summary>
    ''' Combines the ranges' master formats the same way as FormatForToolbarCommands, cloning the
    ''' first styles found.
    ''' </summary>
    Public Overrides ReadOnly Property MasterFormat() As RDFormat
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                    MasterFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    MasterFormat = mElement.MasterFormat
                End If
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                    MasterFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    MasterFormat = mElement.MasterFormat
                End If
            ElseIf mType = myType.NonContiguous Then
                Dim de As DictionaryEntry
                Dim lformat As RDFormat
                MasterFormat = New RDFormat()
                For Each de In Me.GetChildCollection
                    lformat = cRDRange(de.Value).MasterFormat
                    MasterFormat.AddFormat(lformat)
                    If MasterFormat.HasCellStyle = False Then MasterFormat.CellStyle = lformat.CellStyle.Clone(False)
                    If MasterFormat.HasTextStyle = False Then MasterFormat.TextStyle = lformat.TextStyle.Clone
                Next
                MasterFormat.OwnerElement = Nothing
            Else
                Log.Debug.Fail("not expected type")
                MasterFormat = Nothing
            End If


        End Get
    End Property

    ''' <summary>
    ''' A selection has no format of its own, so an empty format is built on every read.
    ''' </summary>
    Public Overrides Property OwnFormat() As RDFormat
        Get
            OwnFormat = New RDFormat(Nothing)
        End Get
        Set(ByVal Value As RDFormat)
            Log.Debug.Fail("Not supported")

        End Set

    End Property

    ''' <summary>
    ''' For a multi-area selection, the combined format is owned by the selection itself. When
    ''' iWithEventing is True, AddEventsToFormat hooks it up. For single and range selections the
    ''' flag is not passed on, and the element is asked with its default.
    ''' </summary>
    Public Overrides ReadOnly Property ToolbarFormat(Optional ByVal iWithEventing As Boolean = True) As RDFormat
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                    ToolbarFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    ToolbarFormat = mElement.ToolbarFormat()
                End If
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                    ToolbarFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone())
                Else
                    ToolbarFormat = mElement.ToolbarFormat()
                End If
            ElseIf mType = myType.NonContiguous Then
                Dim de As DictionaryEntry
                Dim lformat As RDFormat
                ToolbarFormat = New RDFormat()
                For Each de In Me.GetChildCollection
                    lformat = cRDRange(de.Value).ToolbarFormat()
                    ToolbarFormat.AddFormat(lformat)
                    If ToolbarFormat.HasCellStyle = False Then ToolbarFormat.CellStyle = lformat.CellStyle.Clone(False)
                    If ToolbarFormat.HasTextStyle = False Then ToolbarFormat.TextStyle = lformat.TextStyle.Clone
                Next
                ToolbarFormat.OwnerElement = Me
                If iWithEventing Then
                    AddEventsToFormat(ToolbarFormat)
                End If

            Else
                Log.Debug.Fail("not expected type")
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Single and range selections use the element's merged format. Multi-area selections combine
    ''' the merged formats of their ranges and clone the first cell style and text style found.
    ''' </summary>
    Public Overrides ReadOnly Property MergedFormat() As RDFormat
        Get
            If mType = myType.Singleonly Then
                MergedFormat = mElement.MergedFormat
            ElseIf mType = myType.Range Then
                MergedFormat = mElement.MergedFormat
            ElseIf mType = myType.NonContiguous Then
                Dim de As DictionaryEntry
                Dim lformat As RDFormat
                MergedFormat = New RDFormat()
                For Each de In GetChildCollection()
                    lformat = cRDRange(de.Value).MergedFormat
                    MergedFormat.AddFormat(lformat)
                    If MergedFormat.HasCellStyle = False Then MergedFormat.CellStyle = lformat.CellStyle.Clone(False)
                    If MergedFormat.HasTextStyle = False Then MergedFormat.TextStyle = lformat.TextStyle.Clone
                Next
                MergedFormat.OwnerElement = Nothing
            Else
                Log.Debug.Fail("not expected type")
                MergedFormat = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sets or clears borders on the outer edge of the selection. A single element gets the
    ''' orientation applied directly to its format. For a Range, W = Right - Left + 1 cells per
    ''' line, and mCells is taken to list the cells row by row. Left-edge cells sit at positions 1,
    ''' 1+W and so on, right-edge cells at W, 2W and so on, the top row at 1 to W, and the bottom
    ''' row at Count-W+1 to Count. For example, 3 rows by 4 columns gives 12 cells: left 1,5,9;
    ''' right 4,8,12; top 1-4; bottom 9-12.
    ''' </summary>
    Public Sub ApplyBorders(ByVal iBorderOrientation As RDReportCommon.eBorderOrientation)
        Dim lPos As Integer
        Dim lCellCountPerLine As Integer
        Dim lCell As RDCell
        If Type = myType.Singleonly Then
            Dim lFormat As RDFormat
            lFormat = mElement.Format
            lFormat.SetBorder(iBorderOrientation)
        ElseIf Type = myType.Range Then

            Dim lFormat As RDFormat
            ' Me.GetCoordinates forwards to the range, so W is the range's width in columns.
            lCellCountPerLine = (GetCoordinates.Right - GetCoordinates.Left + 1)
            'First col in every row: left
            For lPos = 1 To mCells.Count Step lCellCountPerLine
                lCell = cRDCell(mCells.Item(lPos))
                ' All sets every side. A single orientation sets only the matching side. None
                ' calls SetBorder with True on each side, which the None branches use to clear the
                ' border.
                If iBorderOrientation = RDReportCommon.eBorderOrientation.All Or iBorderOrientation = RDReportCommon.eBorderOrientation.Left Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Left)
                ElseIf iBorderOrientation = RDReportCommon.eBorderOrientation.None Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Left, True)
                End If
            Next
            'Last col in every row: right
            For lPos = lCellCountPerLine To mCells.Count Step lCellCountPerLine
                lCell = cRDCell(mCells.Item(lPos))
                If iBorderOrientation = RDReportCommon.eBorderOrientation.All Or iBorderOrientation = RDReportCommon.eBorderOrientation.Right Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Right)
                ElseIf iBorderOrientation = RDReportCommon.eBorderOrientation.None Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Right, True)
                End If
            Next
            'First row: top
            For lPos = 1 To lCellCountPerLine
                lCell = cRDCell(mCells.Item(lPos))
                If iBorderOrientation = RDReportCommon.eBorderOrientation.All Or iBorderOrientation = RDReportCommon.eBorderOrientation.Top Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Top)
                ElseIf iBorderOrientation = RDReportCommon.eBorderOrientation.None Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Top, True)
                End If
            Next
            'Last row: bottom
            For lPos = mCells.Count - lCellCountPerLine + 1 To mCells.Count
                lCell = cRDCell(mCells.Item(lPos))
                If iBorderOrientation = RDReportCommon.eBorderOrientation.All Or iBorderOrientation = RDReportCommon.eBorderOrientation.Bottom Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Bottom)
                ElseIf iBorderOrientation = RDReportCommon.eBorderOrientation.None Then
                    lFormat = lCell.Format
                    lFormat.SetBorder(RDReportCommon.eBorderOrientation.Bottom, True)
                End If
            Next


        ElseIf Type = myType.NonContiguous Then
            Log.Debug.Fail("NIY")

        End If

    End Sub

    ''' <summary>
    ''' Single and range selections forward every argument to their element. A multi-area selection
    ''' applies the call to each range separately, so each range gets its own outer frame.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer,
         ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True,
         Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        If mType = myType.Singleonly Then
            If Not mElement Is Nothing Then
                mElement.ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor,
                                            lUserDefinedPadding)
            End If
        ElseIf mType = myType.Range Then
            If Not mElement Is Nothing Then
                mElement.ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor,
                                            lUserDefinedPadding)
            End If
        ElseIf mType = myType.NonContiguous Then
            Dim de As DictionaryEntry
            For Each de In Me.GetChildCollection
                cRDbElement(de.Value).ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor,
                                            lUserDefinedPadding)
            Next
        Else
            Log.Debug.Fail("not expected type")
        End If
    End Sub
    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer,
         ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer,
         Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True,
         Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)

        Log.Debug.Fail("NI")
    End Sub

    ''' <summary>
    ''' Single and range selections report the element's bounds. A multi-area selection returns lret
    ''' as declared and never filled from its ranges.
    ''' </summary>
    Public Overrides ReadOnly Property GetCoordinates() As RDCommon.GridCordinates
        Get
            Select Case mType
                Case myType.Singleonly
                    GetCoordinates = mElement.GetCoordinates
                Case myType.Range
                    GetCoordinates = mElement.GetCoordinates
                Case myType.NonContiguous
                    Dim lret As RDCommon.GridCordinates
                    GetCoordinates = lret
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Select Case mType
                Case myType.Singleonly
                    getDetailType = mElement.getDetailType()
                Case myType.Range
                    getDetailType = mElement.getDetailType()
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Only single and range selections can report rows, and they report the element's rows. The
    ''' delete handler reads this after deleting to decide how much to redraw.
    ''' </summary>
    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Select Case mType
                Case myType.Singleonly
                    GetRows = mElement.GetRows
                Case myType.Range
                    GetRows = mElement.GetRows
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property GetColumns() As RDColumns
        Get
            Select Case mType
                Case myType.Singleonly
                    GetColumns = mElement.GetColumns()
                Case myType.Range
                    GetColumns = mElement.GetColumns()
                Case myType.NonContiguous
                    Return Nothing

                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A multi-area selection takes the block of its first range, mCells(1), to stand for the whole
    ''' selection. This needs at least one range to have been added.
    ''' </summary>
    Public Overrides ReadOnly Property GetCorrespondingBlock() As RDBlock
        Get
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then Return Nothing
                    GetCorrespondingBlock = mElement.GetCorrespondingBlock
                Case myType.Range
                    If mElement Is Nothing Then Return Nothing
                    GetCorrespondingBlock = mElement.GetCorrespondingBlock
                Case myType.NonContiguous
                    Return cRDRange(mCells(1)).GetCorrespondingBlock
                Case Else
                    Log.Debug.Fail("What a type")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The children depend on the shape. A single cell or cell component is wrapped in a new
    ''' one-item collection of the matching type. Other single elements such as a row, column or
    ''' block fall through to Nothing. A range gives its element's children. A multi-area selection
    ''' gives the RDRange list in mCells, which is what the aggregate loops in this class iterate
    ''' over.
    ''' </summary>
    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            If Type = myType.Singleonly Then
                If TypeOf mElement Is RDCell Then
                    Dim lCells As New RDCells
                    lCells.Add(mElement)
                    Return lCells
                ElseIf TypeOf mElement Is RDCellComponent Then
                    Dim lCellComponents As New RDCellComponents
                    lCellComponents.Add(mElement)
                    Return lCellComponents
                Else
                End If
            ElseIf Type = myType.Range Then
                If mElement Is Nothing Then Return Nothing
                Return mElement.GetChildCollection
            ElseIf Type = myType.NonContiguous Then
                Return mCells
            Else

                Log.Debug.Fail("NIY")
            End If
            Return Nothing
        End Get
    End Property


    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Select Case mType
                Case myType.Singleonly
                    GetTreenode = mElement.GetTreenode
                Case myType.Range
                    GetTreenode = mElement.GetTreenode
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Single and range selections report the element's type. The Case Else branch reports
    ''' RDSelection itself.
    ''' </summary>
    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Select Case mType
                Case myType.Singleonly
                    GetTypeofMe = mElement.GetTypeofMe
                Case myType.Range
                    GetTypeofMe = mElement.GetTypeofMe
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    GetTypeofMe = GetType(RDSelection)
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property Guid() As String
        Get
            Select Case mType
                Case myType.Singleonly
                    Guid = mElement.Guid()
                Case myType.Range
                    Guid = mElement.Guid()
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Only reads are forwarded, and a value assigned to Level is ignored.
    ''' </summary>
    Public Overrides Property Level() As Integer
        Get
            Select Case mType
                Case myType.Singleonly
                    Level = mElement.Level
                Case myType.Range
                    Level = mElement.Level
                Case myType.NonContiguous
                    Return 0
                Case Else
            End Select
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Only a single selection has a name, taken from its element. Ranges and multi-area selections
    ''' return Nothing.
    ''' </summary>
    Public Overrides Property Name() As String
        Get
            Select Case mType
                Case myType.Singleonly
                    Name = mElement.Name
                Case myType.Range
                    Return Nothing
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Parent() As IRD_Element
        Get
            Select Case mType
                Case myType.Singleonly
                    Parent = mElement.Parent
                Case myType.Range
                    Parent = mElement.Parent
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
        Set(ByVal Value As IRD_Element)
            Log.Debug.Fail("NIY")
        End Set
    End Property

    ''' <summary>
    ''' Reads fall back to 0 when there is no element or for multi-area selections. Writes go to the
    ''' element only when one exists, and everything else is logged as a debug failure.
    ''' </summary>
    Public Overrides Property PositionInCollection() As Integer
        Get
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then
                        PositionInCollection = 0
                    Else
                        PositionInCollection = mElement.PositionInCollection
                    End If
                Case myType.Range
                    If mElement Is Nothing Then
                        PositionInCollection = 0
                    Else
                        PositionInCollection = mElement.PositionInCollection
                    End If
                Case myType.NonContiguous
                    Return 0
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
        Set(ByVal Value As Integer)
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then
                        Log.Debug.Fail("Not supported")
                    Else
                        mElement.PositionInCollection = Value
                    End If

                Case myType.Range
                    If mElement Is Nothing Then
                        Log.Debug.Fail("Not supported")
                    Else
                        mElement.PositionInCollection = Value
                    End If
                Case myType.NonContiguous
                    Log.Debug.Fail("not supported")
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Only a single selection reports a section type, and it returns an empty string when there is
    ''' no element. Every other shape logs a failure and returns the default value of String.
    ''' </summary>
    Public Overrides ReadOnly Property SectionType() As String
        Get
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then Return ""
                    SectionType = mElement.SectionType
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Only a single selection has display text. Writes on ranges and multi-area selections are
    ''' silently ignored.
    ''' </summary>
    Public Overrides Property DisplayString() As String
        Get
            Select Case mType
                Case myType.Range
                    Return Nothing
                Case myType.Singleonly
                    DisplayString = mElement.DisplayString()
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
        Set(ByVal Value As String)
            Select Case mType
                Case myType.Range
                Case myType.Singleonly
                    mElement.DisplayString = Value
                Case myType.NonContiguous
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Always -1, because a selection is not bound to a data provider.
    ''' </summary>
    Public Overrides ReadOnly Property DataProviderId() As Integer
        Get
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' -1 means the size is not known: there is no element, or the selection has several areas. The
    ''' setter is not applicable and only logs.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                    Return -1
                Else
                    Return mElement.Height
                End If
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                    Return -1
                Else
                    Return mElement.Height
                End If
            ElseIf mType = myType.NonContiguous Then
                Return -1
            End If
            Log.Debug.Fail("not expected type")
        End Get
        Set(ByVal value As Integer)
            Log.Debug.Fail("not applicable")

        End Set
    End Property
    ''' <summary>
    ''' Follows the same -1 convention as Height.
    ''' </summary>
    Public Overrides Property Width() As Integer
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then
                    Return -1
                Else
                    Return mElement.Width
                End If
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then
                    Return -1
                Else
                    Return mElement.Width
                End If
            ElseIf mType = myType.NonContiguous Then
                Return -1
            End If
            Log.Debug.Fail("not expected type")
        End Get
        Set(ByVal value As Integer)
            Log.Debug.Fail("not applicable")

        End Set
    End Property


    Public ReadOnly Property Type() As myType
        Get
            Return mType
        End Get
    End Property

    ''' <summary>
    ''' Returns the element for single and range selections, and Nothing for multi-area selections,
    ''' because their ranges live in mCells.
    ''' </summary>
    Public ReadOnly Property RDElement() As IRD_Element
        Get
            If mType = myType.Singleonly Then
                Return mElement
            ElseIf mType = myType.Range Then
                Return mElement
            ElseIf mType = myType.NonContiguous Then
                Return Nothing
            Else
                Log.Debug.Fail("NYI")
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Uses 0 when there is no element, and 1 for multi-area selections.
    ''' </summary>
    Public Overrides ReadOnly Property Maximum() As Integer
        Get
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then
                        Maximum = 0
                    Else
                        Maximum = mElement.Maximum
                    End If
                Case myType.Range
                    If mElement Is Nothing Then
                        Maximum = 0
                    Else
                        Maximum = mElement.Maximum
                    End If
                Case myType.NonContiguous
                    Return 1
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Falls back to 1 when there is no element or the selection has several areas.
    ''' </summary>
    Public Overrides ReadOnly Property Minimum() As Integer
        Get
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then
                        Minimum = 1
                    Else
                        Minimum = mElement.Minimum
                    End If
                Case myType.Range
                    If mElement Is Nothing Then
                        Minimum = 1
                    Else
                        Minimum = mElement.Minimum
                    End If
                Case myType.NonContiguous
                    Minimum = 1
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Starts from the generic delete caption and refines it by what is selected. A single cell
    ''' component, row or column gets its own caption. A header-based Range uses mSubType, so a
    ''' header selection of columns 2 to 4 shows the column caption. Plain cell ranges and
    ''' multi-area selections keep the generic text.
    ''' </summary>
    Public ReadOnly Property MenuDeleteText() As String
        Get
            Dim lText As String
            lText = RDCommon.GetTextFromBW("226", "Delete") ' BEx Global / Delete
            Select Case Type
                Case myType.Singleonly
                    If TypeOf RDElement Is RDCellComponent Then
                        lText = RDCommon.GetTextFromBW("020", "Delete Field") ' RD Detailing / Delete Field
                    ElseIf TypeOf RDElement Is RDRow Then
                        lText = RDCommon.GetTextFromBW("771", "Delete Row(s)") ' RD Global / Delete &Row(s)
                    ElseIf TypeOf RDElement Is RDColumn Then
                        lText = RDCommon.GetTextFromBW("770", "Delete Column(s)") ' RD Global / Delete &Column(s)
                    End If
                Case myType.Range
                    If mSubType = mySubType.Rows Then
                        lText = RDCommon.GetTextFromBW("771", "Delete Row(s)") ' RD Global / Delete &Row(s)
                    ElseIf mSubType = mySubType.Columns Then
                        lText = RDCommon.GetTextFromBW("770", "Delete Column(s)") ' RD Global  / Delete &Column(s) 
                    End If
            End Select
            Return lText
        End Get
    End Property

    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return True

        End Get
    End Property

    ''' <summary>
    ''' Every Range is allowed borders because ApplyBorders handles ranges itself. Single selections
    ''' ask their element, and multi-area selections are never allowed.
    ''' </summary>
    Public Overrides ReadOnly Property CanBorder As Boolean
        Get
            Select Case mType
                Case myType.Range
                    Return True
                Case myType.Singleonly
                    If mElement Is Nothing Then Return False
                    Return mElement.CanBorder
                Case myType.NonContiguous
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Checks the element's type first, whatever mType is, and lets a range, row or column decide
    ''' for itself. Any other element, or no element, ends with False: either through the explicit
    ''' check for a non-range or through the default value of lret.
    ''' </summary>
    Public ReadOnly Property CanMerge() As Boolean
        Get
            If TypeOf mElement Is RDRange Then
                Return cRDRange(mElement).CanMerge()
            ElseIf TypeOf mElement Is RDRow Then
                Return cRDRow(mElement).CanMerge()
            ElseIf TypeOf mElement Is RDColumn Then
                Return cRDColumn(mElement).CanMerge()

            End If

            If Not (mType = myType.Range) Then
                Log.Push(Log.Level.Entry, "no range: cannot merge")
                Return False
            End If
            Dim lret As Boolean
            Return lret

        End Get
    End Property

    ''' <summary>
    ''' True only for a single cell that has merged cells, matching UnmergeCells, which handles
    ''' RDCell alone.
    ''' </summary>
    Public ReadOnly Property CanUnmerge() As Boolean
        Get
            Return (Type = myType.Singleonly AndAlso TypeOf mElement Is RDCell AndAlso mElement.HasMergedCells())

        End Get
    End Property

    ''' <summary>
    ''' Multi-area selections cannot be copied, which matches Copy having no branch for them.
    ''' </summary>
    Public Overrides ReadOnly Property CanCopy() As Boolean
        Get
            Select Case mType
                Case myType.Singleonly
                    Return RDElement.CanCopy
                Case myType.Range
                    Return RDElement.CanCopy
                Case myType.NonContiguous
                    Return False
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A Range can be deleted only when it came from row headers or column headers, because the
    ''' delete handler works through mRows or mColumns. A single selection asks its element.
    ''' </summary>
    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            Select Case mType
                Case myType.Singleonly
                    Return RDElement.CanDelete
                Case myType.Range
                    Select Case mSubType
                        Case mySubType.Columns, mySubType.Rows
                            Return True
                        Case Else
                            Return False
                    End Select
                Case myType.NonContiguous
                    Return False
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            Select Case Type
                Case myType.Singleonly
                    Return RDElement.CanPasteInto(iElement)
                Case myType.Range
                    Return RDElement.CanPasteInto(iElement)
                Case myType.NonContiguous
                    Return False
                Case Else
                    Return False
            End Select
        End Get
    End Property
    
    ''' <summary>
    ''' Inserting is offered only when exactly one cell is selected.
    ''' </summary>
    Public Overrides ReadOnly Property CanInsert() As Boolean
        Get
            If (Type = myType.Singleonly AndAlso TypeOf mElement Is RDCell) Then
                Return True
            End If


            Return False

        End Get
    End Property

    ''' <summary>
    ''' True for multi-area selections and for any Range whose element is not a row or column. For
    ''' example, a 2x2 block of cells gives True, while every single selection gives False.
    ''' </summary>
    Public ReadOnly Property isNonContiguousRange() As Boolean
        Get
            If Type = myType.NonContiguous Then
                Return True
            ElseIf Type = myType.Range Then
                If TypeOf mElement Is RDRow Then
                    Return False
                ElseIf TypeOf mElement Is RDColumn Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' A multi-area selection reports True as soon as any one of its ranges lacks a cell format.
    ''' </summary>
    Public Overrides ReadOnly Property DoesNotHaveCellFormat() As Boolean
        Get
            If mType = myType.Singleonly Then
                If mElement Is Nothing Then Return False
                Return mElement.DoesNotHaveCellFormat
            ElseIf mType = myType.Range Then
                If mElement Is Nothing Then Return False
                Return mElement.DoesNotHaveCellFormat
            ElseIf mType = myType.NonContiguous Then
                Dim de As DictionaryEntry
                Dim lret As Boolean
                For Each de In Me.GetChildCollection
                    If cRDRange(de.Value).DoesNotHaveCellFormat Then Return True
                Next
                Return False
            End If
            Log.Debug.Fail("not expected type")
            Return False
        End Get
    End Property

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
    ''' lret starts False and is ORed with each answer. For a multi-area selection, one range with
    ''' components is enough. CreateContextMenu uses the result to decide whether the text style can
    ''' be edited.
    ''' </summary>
    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            Dim lret As Boolean
            If Type = myType.Singleonly Then
                lret = (lret OrElse Me.mElement.HasComponents)
            ElseIf Type = myType.Range Then
                lret = (lret OrElse Me.mElement.HasComponents)
            ElseIf Type = myType.NonContiguous Then
                Dim de As DictionaryEntry
                For Each de In Me.GetChildCollection
                    lret = (lret OrElse cRDbElement(de.Value).HasComponents)
                Next
            End If
            Return lret
        End Get
    End Property

    ''' <summary>
    ''' Single and range selections take the element's answer directly. A multi-area selection ORs
    ''' the answers of all its ranges.
    ''' </summary>
    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Dim lret As Boolean
            If Type = myType.Singleonly Then
                lret = Me.mElement.HasMergedCells
            ElseIf Type = myType.Range Then
                lret = Me.mElement.HasMergedCells
            ElseIf Type = myType.NonContiguous Then
                Dim de As DictionaryEntry
                For Each de In Me.GetChildCollection
                    lret = (lret OrElse cRDbElement(de.Value).HasMergedCells)
                Next
            End If
            Return lret
        End Get
    End Property

    Public Overrides ReadOnly Property ChangePosition() As Boolean
        Get
            Select Case mType
                Case myType.Singleonly
                    If mElement Is Nothing Then Return False
                    Return mElement.ChangePosition
                Case myType.Range
                    If mElement Is Nothing Then Return False
                    Return mElement.ChangePosition
                Case myType.NonContiguous
                    Return False
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A single selection reuses its element's menu, or returns nothing when there is no element.
    ''' Range and multi-area selections rebuild pContextMenu on every request, so the items and
    ''' their handlers match the selection at that moment.
    ''' </summary>
    Public Overrides ReadOnly Property getContextMenu() As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Get
            Select Case Type
                Case myType.Singleonly
                    If Not mElement Is Nothing Then getContextMenu = mElement.getContextMenu
                Case myType.Range, myType.NonContiguous
                    CreateContextMenu()
                    getContextMenu = pContextMenu
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Builds the menu in a fixed order. First come copy and paste, then Merge with a separator
    ''' when CanMerge holds. For header ranges come the column entries (fit width and delete) or the
    ''' row delete. Then Delete Contents with a separator, and last the text-format items borrowed
    ''' from the toolbar format's menu. When trace recording is on, a trace listener is added at the
    ''' end.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        Dim lBarItem As XPMenus.BarItem = Nothing
        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu()
        pContextMenu.ParentBarItem = New XPMenus.ParentBarItem("")

        AddCopyPasteMenu()

        If RDCommon.DebugMode Then


        End If


        ' CanMerge is False for multi-area selections, since mElement is Nothing, so they never
        ' get the merge entry.
        If CanMerge() Then
            lBarItem = New XPMenus.BarItem
            lBarItem.Text = RDCommon.GetTextFromBW("266", "Merge Cells") ' RD Global / &Merge Cells
            lBarItem.ImageList = RDCommon.GlobalImageList
            lBarItem.ImageIndex = 155
            AddHandler lBarItem.Click, AddressOf ContextMenuMergeRange_Event
            pContextMenu.ParentBarItem.Items.Add(lBarItem)
            pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))
        End If




        ' The row and column entries depend on mSubType, which is set only by the coordinate
        ' constructor for header selections of more than one row or column.
        If Type = myType.Range Then
            If mSubType = mySubType.Columns Then
                lBarItem = New XPMenus.BarItem
                lBarItem.Text = RDCommon.GetTextFromBW("800", "Fit Width to Page") ' RD Global / Fit Width to Page
                AddHandler lBarItem.Click, AddressOf ContextMenuFitWidthToPageMargins
                pContextMenu.ParentBarItem.Items.Add(lBarItem)
                pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))
                lBarItem = New XPMenus.BarItem
                lBarItem.Text = RDCommon.GetTextFromBW("770", "Delete Column(s)") & "..." ' RD Global / Delete &Column(s)
                lBarItem.ImageList = RDCommon.GlobalImageList
                lBarItem.ImageIndex = 10
                AddHandler lBarItem.Click, AddressOf ContextMenuDeleteSelectedRowsOrColumns_Event
                pContextMenu.ParentBarItem.Items.Add(lBarItem)
            ElseIf mSubType = mySubType.Rows Then
                lBarItem = New XPMenus.BarItem
                lBarItem.Text = RDCommon.GetTextFromBW("771", "Delete Row(s)") & "..." ' RD Global / Delete &Row(s)
                lBarItem.ImageList = RDCommon.GlobalImageList
                lBarItem.ImageIndex = 10
                AddHandler lBarItem.Click, AddressOf ContextMenuDeleteSelectedRowsOrColumns_Event
                pContextMenu.ParentBarItem.Items.Add(lBarItem)
            ElseIf mSubType = mySubType.NotDefined Then
            Else
                Log.Debug.Fail("not supported")
            End If
        End If
        lBarItem = New XPMenus.BarItem
        lBarItem.Text = RDCommon.GetTextFromBW("456", "Delete Contents") & "..." ' RD Global / Delete C&ontents
        AddHandler lBarItem.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lBarItem)
        pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))
        'Text Format
        With Me.ToolbarFormat
            Dim lpopupmenu As PopupMenu
            Dim litem As BarItem
            .CanEditTextStyle = True
            ' Text style editing is turned off when the selection has no components, because then
            ' there is no text to style.
            If Not Me.HasComponents Then
                .CanEditTextStyle = False
            End If

            lpopupmenu = .getContextMenuRestricted(True, .CanEditTextStyle, True)
            ' Items are moved one at a time from index 0 until the temporary menu is empty. This
            ' keeps their original order in pContextMenu.
            Do While lpopupmenu.ParentBarItem.Items.Count > 0
                litem = lpopupmenu.ParentBarItem.Items(0)
                lpopupmenu.ParentBarItem.Items.Remove(litem)
                pContextMenu.ParentBarItem.Items.Add(litem)
            Loop
        End With

        If RDCommon.Trace.Recorder.RecordTrace Then
            Select Case Type
                Case myType.Singleonly
                    ' Records the selection as "Top-Left-Bottom-Right" under the position of its
                    ' block. For example, a cell at row 3, column 2 gives "3-2-3-2".
                    RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "SELECTION", GetCorrespondingBlock.PositionInCollection.ToString, "1", GetCoordinates.Top.ToString & "-" & GetCoordinates.Left.ToString & "-" & GetCoordinates.Bottom.ToString & "-" & GetCoordinates.Right.ToString)
                Case myType.Range
                    Dim lstr1 As String = GetCoordinates.Top.ToString
                    Dim lstr2 As String = GetCoordinates.Left.ToString
                    ' Header selections are recorded with Top or Left forced to "0", so a replay
                    ' hits the header again. For example, a column range (1,2)-(6,4) is recorded
                    ' as "0-2-6-4".
                    If mSubType = mySubType.Columns Then
                        lstr1 = "0"
                    End If
                    If mSubType = mySubType.Rows Then
                        lstr2 = "0"
                    End If
                    RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "SELECTION", GetCorrespondingBlock.PositionInCollection.ToString, "1", lstr1 & "-" & lstr2 & "-" & GetCoordinates.Bottom.ToString & "-" & GetCoordinates.Right.ToString)
                Case myType.NonContiguous
                    ' A multi-area selection cannot be recorded, so the user is shown an error
                    ' instead.
                    Message.Error(RDCommon.GetTextFromBW("T??", "Trace"), RDCommon.GetTextFromBW("T??", "Trace with multiple selection is not possible")) 'TRACE
                Case Else
                    Log.Trace.Fail("NI")
            End Select
        End If


    End Sub

    ''' <summary>
    ''' Deletes the rows or columns of a header-based range. It refuses when the range holds merged
    ''' master cells, and offers to delete the whole section when every row or column of the block
    ''' is selected. Otherwise it deletes each stored row or column with events suppressed, notifies
    ''' the block, rebuilds the merge information and picks a redraw mode. Exceptions are only
    ''' logged.
    ''' </summary>
    Public Sub ContextMenuDeleteSelectedRowsOrColumns_Event(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ltxt As String
        Dim lRetval As Microsoft.VisualBasic.MsgBoxResult
        Dim lNewRowPattern As RDRowpatterns
        Dim lsuppressevents As Boolean
        Dim lrowpattern As RDRowpattern
        Dim lmerge As Boolean

        Try
            Log.Trace.Assert(Type = myType.Range, "type must be range")
            Log.Trace.Assert(TypeOf mElement Is RDRange, "type must be range")

            ' Merged master cells block the delete completely. The caption of the info message
            ' follows the column or row subtype.
            If cRDRange(mElement).HasMergedMasterCells Then
                If mSubType = mySubType.Columns Then
                    ltxt = RDCommon.GetTextFromBW("770", "Delete Column(s)") ' RD Global / Delete &Column(s)
                Else
                    ltxt = RDCommon.GetTextFromBW("771", "Delete Row(s)") ' RD Global / Delete &Row(s)
                End If
                Message.Info(ltxt, RDCommon.GetTextFromBW("767", "Action cannot be performed.") & vbNewLine & RDCommon.GetTextFromBW("768", "Area contains merged cells."))
                Exit Sub
            End If

            Select Case mSubType
                Case mySubType.NotDefined
                    Log.Debug.Fail("not defined")
                Case mySubType.Columns
                    ' Selecting all columns of the block, for example all 5 of 5, turns the delete
                    ' into a question about removing the whole section. When that is confirmed,
                    ' nothing more happens here.
                    If mColumns.Count = Me.GetCorrespondingBlock.GetColumns.Count Then
                        If CheckIfdeleteSection() Then Exit Sub
                    End If
                Case mySubType.Rows
                    If mRows.Count = Me.GetCorrespondingBlock.GetRows.Count Then
                        If CheckIfdeleteSection() Then Exit Sub
                    End If
                Case Else
                    Log.Debug.Fail("else")
            End Select
            ' The previous flag is saved and restored afterwards, so an outer caller that already
            ' suppressed events keeps its setting.
            lsuppressevents = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            Select Case mSubType
                Case mySubType.NotDefined
                    Log.Debug.Fail("not defined")

                Case mySubType.Columns
                    Dim lcolumn As RDColumn
                    ' Each column deletes itself through its own context-menu handler, with the
                    ' same sender and arguments passed on.
                    For Each lcolumn In mColumns.Values
                        lcolumn.ContextMenuDeleteColumn(sender, e)
                    Next
                Case mySubType.Rows
                    Dim lrow As RDRow
                    For Each lrow In mRows.Values
                        lrow.ContextMenuDeleteRow(sender, e)
                    Next
                Case Else
                    Log.Debug.Fail("else")
            End Select
            RDCommon.SuppressEvents = lsuppressevents
            ' One change notification with no redraw is raised for the block after all deletions,
            ' instead of one per row or column.
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me.GetCorrespondingBlock)

            'Update merge information
            lNewRowPattern = New RDRowpatterns
            Dim lblockrow As RDRow
            For Each lblockrow In Me.GetCorrespondingBlock.GetRows.Values
                ' ContainsValue keeps each row pattern only once. For example, 10 remaining rows
                ' that share 2 patterns add 2 entries, so the merge information is updated once
                ' per pattern.
                If Not lNewRowPattern.ContainsValue(lblockrow.GetRowPattern) Then
                    lNewRowPattern.Add(lblockrow.GetRowPattern)
                End If
            Next
            lsuppressevents = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            lNewRowPattern.UpdateMergeInformation()
            RDCommon.SuppressEvents = lsuppressevents


            ' Compares the selected count with the rows or columns the wrapped range reports now.
            ' When they are equal, the whole report is redrawn with no element. Otherwise column
            ' deletes redraw the block fully, and row deletes redraw it with vertical and content
            ' changes.
            If (mRows IsNot Nothing AndAlso Me.GetRows.Count = mRows.Count) _
             Or (mColumns IsNot Nothing AndAlso Me.GetColumns.Count = mColumns.Count) Then
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.TotalRedraw, Nothing)
            Else
                Select Case mSubType
                    Case mySubType.NotDefined
                        Log.Debug.Fail("not defined")
                    Case mySubType.Columns
                        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.TotalRedraw, Me.GetCorrespondingBlock)
                    Case mySubType.Rows
                        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.YChanged Or RDCommon.RedrawMode.ContentChanged, Me.GetCorrespondingBlock)
                    Case Else
                        Log.Debug.Fail("else")
                End Select
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks whether the whole section should go. On Yes, the main document's current selection is
    ''' replaced by a selection of the block, DeleteBlock(True) is called, and True is returned so
    ''' the caller stops. On any other answer it returns False and only the rows or columns are
    ''' deleted.
    ''' </summary>
    Private Function CheckIfdeleteSection() As Boolean
        Dim ltext As String
        Dim lReturn As Microsoft.VisualBasic.MsgBoxResult
        ltext = RDCommon.GetTextFromBW("???", "You want to delete all Columns / Rows in this Section")
        ltext = ltext & ". " & RDCommon.GetTextFromBW("605", "Do you really want to delete this Section?") ' BEx Global / Do you really want to delete this %1?
        lReturn = Message.QuestionYesNo(RDCommon.GetTextFromBW("???", "Delete Columns / Rows"), ltext)
        If lReturn = MsgBoxResult.Yes Then
            ' DeleteBlock works from the controller's current selection, so the current selection
            ' is pointed at the block before the call.
            RDReportCommon.Controller.RDControl.MainDocument.CurrentSelection = New RDSelection(Me.GetCorrespondingBlock)
            RDReportCommon.Controller.DeleteBlock(True)
            Return True
        End If
        Return False
    End Function

    Public Sub ContextMenuFitWidthToPageMargins(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.FitWidthToPageMargins()
    End Sub

    Private Sub ContextMenuMergeRange_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.MergeCells()
    End Sub

    ''' <summary>
    ''' Only logs a debug failure, so nothing is written to XML for a selection.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement)
        Log.Debug.Fail("NIY")

    End Sub

    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        Log.Debug.Fail("NIY")

    End Sub

    ''' <summary>
    ''' Single and range selections return their element's serialized node, and multi-area
    ''' selections return Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Select Case mType
                Case myType.Singleonly
                    Return mElement.GetSerializedNode()
                Case myType.Range
                    Return mElement.GetSerializedNode()
                Case myType.NonContiguous
                    Return Nothing
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Only a Range produces a clone. Its RDRange is cloned, with or without sub-objects, and
    ''' wrapped in a new selection, which the element constructor classifies as Range again. All
    ''' other shapes only log and return Nothing.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Select Case Type
            Case myType.Singleonly
                Log.Debug.Fail("NIY")
            Case myType.Range
                Dim lrange As RDRange
                Dim lsel As RDSelection
                lrange = cRDRange(cRDRange(Me.RDElement).Clone(iWithSubObjects))
                lsel = New RDSelection(lrange)
                Return lsel
            Case myType.NonContiguous
                Log.Debug.Fail("NIY")
            Case Else
                Log.Debug.Fail("NI")
        End Select
    End Function

    Public Overrides Sub setCoordinates(ByVal top As Integer, ByVal left As Integer)
        Log.Debug.Fail("NIY")

    End Sub

    Public Overrides Sub SetPositionInCollection(ByVal iPosition As Integer)

    End Sub

    ''' <summary>
    ''' A range merges itself, and the block is then fully redrawn here. A row or column merge is
    ''' handed this selection and raises no redraw from this method. Exceptions are only logged.
    ''' </summary>
    Public Sub MergeCells()
        Try
            If TypeOf mElement Is RDRange Then
                cRDRange(mElement).Merge()
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.TotalRedraw, Me.GetCorrespondingBlock)

            ElseIf TypeOf mElement Is RDRow Then
                cRDRow(mElement).MergeRow(Me, Nothing)
            ElseIf TypeOf mElement Is RDColumn Then
                cRDColumn(mElement).MergeColumn(Me, Nothing)
            Else
                Log.Debug.Fail("not supported")
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only a single cell can be unmerged, matching CanUnmerge. Exceptions are only logged.
    ''' </summary>
    Public Sub UnmergeCells()
        Try
            If TypeOf mElement Is RDCell Then
                cRDCell(mElement).Unmerge()
            Else
                Log.Debug.Fail("not supported")
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub


    ''' <summary>
    ''' A single element is copied through a temporary RDRange over its own coordinates and its
    ''' block's rows, so cells, rows and columns all share the range copy path. A Range copies
    ''' itself directly.
    ''' </summary>
    Public Overrides Sub Copy(ByVal iCutMode As Boolean)
        If Type = myType.Singleonly Then

            Log.Trace.Assert(Not TypeOf RDElement Is RDRange, "No information provided")

            ' The assertion above expects that a single selection never already holds a range, so
            ' building a range here does not wrap one range inside another.
            Dim lrange As New RDRange(RDElement.GetCoordinates, RDElement.GetCorrespondingBlock.GetRows)
            lrange.Copy(iCutMode)
        ElseIf Type = myType.Range Then
            RDElement.Copy(iCutMode)
        Else
            Log.Debug.Fail("NIY")
        End If
    End Sub

    ''' <summary>
    ''' iElement is the selection being pasted. Single and range selections forward it with the cut
    ''' and contents-only flags, and multi-area selections are not handled.
    ''' </summary>
    Public Overrides Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean)
        If Type = myType.Singleonly Then
            RDElement.Paste(iElement, iCut, iOnlyContents)
        ElseIf Type = myType.Range Then
            RDElement.Paste(iElement, iCut, iOnlyContents)
        ElseIf Type = myType.NonContiguous Then
            Log.Trace.Fail("NI")
        End If

    End Sub


    ''' <summary>
    ''' Shares the printable page width among the selected columns. A single column handles this
    ''' itself. For a column range, the free width is the page width minus both margins, minus the
    ''' block width, plus the current widths of the selected columns. This keeps the unselected
    ''' columns fixed. Each selected column then gets the average width, and any positive remainder
    ''' is added to the first column.
    ''' </summary>
    Public Sub FitWidthToPageMargins()
        'common for columns blocks and cell blocks
        Dim lTotalWidthWanted As Integer
        Dim lavgwidthPerColumn As Integer

        Dim lNewColwidth As Integer
        Dim llostwidth As Integer
        Dim lColumn As RDColumn

        Try
            If Type = myType.Singleonly Then
                If TypeOf RDElement Is RDColumn Then
                    cRDColumn(RDElement).FitWidthToPageMargins()
                Else
                    Log.Debug.Fail("NS")
                End If
            Else

                Log.Trace.Assert(Type = myType.Range, "type must be range")
                Log.Trace.Assert(TypeOf mElement Is RDRange, "type must be range")
                Log.Trace.Assert(mSubType = mySubType.Columns, "No information provided")
                Dim lsuppress As Boolean
                lsuppress = RDCommon.SuppressEvents
                ' Events are suppressed while the widths change, and one total redraw follows at
                ' the end.
                RDCommon.SuppressEvents = True
                lTotalWidthWanted = RDReportCommon.Report.PageSetup.WidthPixel - RDReportCommon.Report.PageSetup.MarginLeft - RDReportCommon.Report.PageSetup.MarginRight
                ' For example, a page of 800 with margins of 50 and 50 leaves 700. A block of
                ' width 600 whose three selected columns are 100 each then gives 700 - 600 + 300 =
                ' 400.
                llostwidth = lTotalWidthWanted - Me.GetCorrespondingBlock.Width
                For Each lColumn In mColumns.Values
                    llostwidth = llostwidth + lColumn.Width
                Next

                ' The division is a floating division that is rounded when stored in an Integer.
                ' In the example, 400 / 3 gives 133.
                lavgwidthPerColumn = llostwidth / mColumns.Count
                lNewColwidth = llostwidth
                For Each lColumn In mColumns.Values
                    ' Subtracts the average once per column, leaving the remainder. In the
                    ' example, 400 - 3 × 133 = 1.
                    lNewColwidth = lNewColwidth - lavgwidthPerColumn

                Next

                For Each lColumn In mColumns.Values
                    lColumn.Width = lavgwidthPerColumn
                Next
                ' Only a positive remainder is added, to column 1, so the example ends with 134,
                ' 133 and 133. When the average rounds up, for example 401 / 3 = 134, the
                ' remainder of -1 is not applied and the columns total 402.
                If lNewColwidth > 0 Then
                    cRDColumn(mColumns(1)).Width = cRDColumn(mColumns(1)).Width + lNewColwidth
                End If


                RDCommon.SuppressEvents = lsuppress
                Select Case mSubType
                    Case Is = mySubType.NotDefined
                        Log.Debug.Fail("not defined")
                    Case Is = mySubType.Columns
                        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.TotalRedraw, Me.GetCorrespondingBlock)
                    Case Else
                        Log.Debug.Fail("else")
                End Select
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try



    End Sub
End Class
