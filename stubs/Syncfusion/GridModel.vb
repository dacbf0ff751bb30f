' Stand-in for the Syncfusion grid's data model (Syncfusion.Windows.Forms.Grid.GridModel and the collections it hands out).

Namespace Syncfusion.Windows.Forms.Grid

    ''' <summary>
    ''' The grid's data: row and column counts (row 0 and column 0 are the headers), sizes, hidden rows and
    ''' columns, one style per cell, covered ranges, selections and the controls hosted in cells.
    ''' </summary>
    Public Class GridModel

#Region "Fields"
        Friend Const DefaultRowHeight As Integer = 17
        Friend Const DefaultColWidth As Integer = 64
        Friend Const DefaultHeaderWidth As Integer = 35

        Private mGrid As GridControlBase
        Private mRowCount As Integer
        Private mColCount As Integer
        Private mRowHeights As New List(Of Integer)
        Private mColWidths As New List(Of Integer)
        Private mRows As New GridModelRowColOperations(Me)
        Private mCols As New GridModelRowColOperations(Me)
        Private mRowHeightIndexer As GridModelRowColSizeIndexer
        Private mColWidthIndexer As GridModelRowColSizeIndexer
        Private mCells As New Dictionary(Of Long, GridStyleInfo)
        Private mControlOwners As New Dictionary(Of Control, GridStyleInfo)
        Private mCoveredRanges As New GridModelCoveredRanges(Me)
        Private mSelections As GridModelSelections
        Private mOptions As New GridModelOptions(Me)
        Private mProperties As New GridProperties(Me)
        Private mBaseStylesMap As New GridBaseStylesMap()
        Private mTableStyle As New GridStyleInfo()
#End Region

        ''' <summary>An empty model (no rows, no columns).</summary>
        Public Sub New()
            mRowHeightIndexer = New GridModelRowColSizeIndexer(Me, True)
            mColWidthIndexer = New GridModelRowColSizeIndexer(Me, False)
            mSelections = New GridModelSelections(Me)
            mRowHeights.Add(DefaultRowHeight)
            mColWidths.Add(DefaultHeaderWidth)
        End Sub

#Region "Public members"
        ''' <summary>Row operations (hiding).</summary>
        Public ReadOnly Property Rows() As GridModelRowColOperations
            Get
                Return mRows
            End Get
        End Property

        ''' <summary>Column operations (hiding).</summary>
        Public ReadOnly Property Cols() As GridModelRowColOperations
            Get
                Return mCols
            End Get
        End Property

        ''' <summary>Row heights, index 0 (the header row) included.</summary>
        Public ReadOnly Property RowHeights() As GridModelRowColSizeIndexer
            Get
                Return mRowHeightIndexer
            End Get
        End Property

        ''' <summary>Column widths, index 0 (the header column) included.</summary>
        Public ReadOnly Property ColWidths() As GridModelRowColSizeIndexer
            Get
                Return mColWidthIndexer
            End Get
        End Property

        ''' <summary>Model-wide options.</summary>
        Public ReadOnly Property Options() As GridModelOptions
            Get
                Return mOptions
            End Get
        End Property
#End Region

#Region "Members for the grid control"
        Friend Property Grid() As GridControlBase
            Get
                Return mGrid
            End Get
            Set(ByVal value As GridControlBase)
                mGrid = value
            End Set
        End Property

        Friend Property RowCount() As Integer
            Get
                Return mRowCount
            End Get
            Set(ByVal value As Integer)
                mRowCount = Math.Max(0, value)
                Resize(mRowHeights, mRowCount, DefaultRowHeight)
                DropCells()
                Changed(True)
            End Set
        End Property

        Friend Property ColCount() As Integer
            Get
                Return mColCount
            End Get
            Set(ByVal value As Integer)
                mColCount = Math.Max(0, value)
                Resize(mColWidths, mColCount, DefaultColWidth)
                DropCells()
                Changed(True)
            End Set
        End Property

        Friend ReadOnly Property CoveredRanges() As GridModelCoveredRanges
            Get
                Return mCoveredRanges
            End Get
        End Property

        Friend ReadOnly Property Selections() As GridModelSelections
            Get
                Return mSelections
            End Get
        End Property

        Friend ReadOnly Property Properties() As GridProperties
            Get
                Return mProperties
            End Get
        End Property

        Friend ReadOnly Property BaseStylesMap() As GridBaseStylesMap
            Get
                Return mBaseStylesMap
            End Get
        End Property

        Friend ReadOnly Property TableStyle() As GridStyleInfo
            Get
                Return mTableStyle
            End Get
        End Property

        Friend ReadOnly Property HeightList() As List(Of Integer)
            Get
                Return mRowHeights
            End Get
        End Property

        Friend ReadOnly Property WidthList() As List(Of Integer)
            Get
                Return mColWidths
            End Get
        End Property

        ''' <summary>The style of cell (iRow, iCol), made on first use; it stays until the cells are cleared.</summary>
        Friend Function Cell(ByVal iRow As Integer, ByVal iCol As Integer) As GridStyleInfo
            Dim lKey As Long = CellKey(iRow, iCol)
            Dim lStyle As GridStyleInfo = Nothing
            If Not mCells.TryGetValue(lKey, lStyle) Then
                lStyle = New GridStyleInfo()
                lStyle.Owner = Me
                lStyle.SetPosition(iRow, iCol)
                mCells.Add(lKey, lStyle)
            End If
            Return lStyle
        End Function

        ''' <summary>The style of cell (iRow, iCol) if it was ever used, else Nothing.</summary>
        Friend Function FindCell(ByVal iRow As Integer, ByVal iCol As Integer) As GridStyleInfo
            Dim lStyle As GridStyleInfo = Nothing
            mCells.TryGetValue(CellKey(iRow, iCol), lStyle)
            Return lStyle
        End Function

        ''' <summary>Removes every cell's content and style, hosted controls included.</summary>
        Friend Sub ClearCells()
            For Each lStyle As GridStyleInfo In mCells.Values
                lStyle.Owner = Nothing
            Next
            mCells.Clear()
            mControlOwners.Clear()
            Changed(True)
        End Sub

        ''' <summary>Hosted controls with the cell each is shown in (the last cell it was assigned to).</summary>
        Friend ReadOnly Property ControlOwners() As Dictionary(Of Control, GridStyleInfo)
            Get
                Return mControlOwners
            End Get
        End Property

        ''' <summary>Height of row iRow as painted: 0 when hidden (a hidden header row included).</summary>
        Friend Function RowSize(ByVal iRow As Integer) As Integer
            If iRow < 0 OrElse iRow > mRowCount Then Return 0
            If iRow = 0 AndAlso Not mProperties.ColHeaders Then Return 0
            If mRows.Hidden(iRow) Then Return 0
            Return Math.Max(0, mRowHeights(iRow))
        End Function

        ''' <summary>Width of column iCol as painted: 0 when hidden (a hidden header column included).</summary>
        Friend Function ColSize(ByVal iCol As Integer) As Integer
            If iCol < 0 OrElse iCol > mColCount Then Return 0
            If iCol = 0 AndAlso Not mProperties.RowHeaders Then Return 0
            If mCols.Hidden(iCol) Then Return 0
            Return Math.Max(0, mColWidths(iCol))
        End Function
#End Region

#Region "Change reports"
        ''' <summary>Tells the grid that the model changed (iLayout: hosted controls must be placed again).</summary>
        Friend Sub Changed(ByVal iLayout As Boolean)
            If mGrid IsNot Nothing Then mGrid.OnModelChanged(iLayout)
        End Sub

        Friend Sub OnStyleChanged(ByVal iStyle As GridStyleInfo, ByVal iLayout As Boolean)
            Changed(iLayout)
        End Sub

        ''' <summary>A control was put into a cell: that cell now shows it (one control, one place).</summary>
        Friend Sub OnControlAssigned(ByVal iStyle As GridStyleInfo, ByVal iControl As Control)
            If iControl IsNot Nothing Then mControlOwners(iControl) = iStyle
        End Sub
#End Region

#Region "Helpers"
        Private Shared Function CellKey(ByVal iRow As Integer, ByVal iCol As Integer) As Long
            Return (CLng(iRow) << 20) Or (CLng(iCol) And &HFFFFF)
        End Function

        Private Shared Sub Resize(ByVal iList As List(Of Integer), ByVal iCount As Integer, ByVal iDefault As Integer)
            While iList.Count < iCount + 1
                iList.Add(iDefault)
            End While
        End Sub

        ''' <summary>Drops the cells beyond the row and column counts.</summary>
        Private Sub DropCells()
            Dim lDrop As New List(Of Long)
            For Each lPair As KeyValuePair(Of Long, GridStyleInfo) In mCells
                If (lPair.Key >> 20) > mRowCount OrElse (lPair.Key And &HFFFFF) > mColCount Then lDrop.Add(lPair.Key)
            Next
            For Each lKey As Long In lDrop
                mCells(lKey).Owner = Nothing
                mCells.Remove(lKey)
            Next
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Row or column heights/widths by index; writes stick and are painted.
    ''' </summary>
    Public Class GridModelRowColSizeIndexer
        Private mModel As GridModel
        Private mIsRow As Boolean

        Friend Sub New(ByVal iModel As GridModel, ByVal iIsRow As Boolean)
            mModel = iModel
            mIsRow = iIsRow
        End Sub

        Private ReadOnly Property List() As List(Of Integer)
            Get
                Return If(mIsRow, mModel.HeightList, mModel.WidthList)
            End Get
        End Property

        ''' <summary>Size of row/column iIndex.</summary>
        Default Public Property Item(ByVal iIndex As Integer) As Integer
            Get
                If iIndex >= 0 AndAlso iIndex < List.Count Then Return List(iIndex)
                Return If(mIsRow, GridModel.DefaultRowHeight, GridModel.DefaultColWidth)
            End Get
            Set(ByVal value As Integer)
                If iIndex < 0 Then Return
                While List.Count <= iIndex
                    List.Add(If(mIsRow, GridModel.DefaultRowHeight, GridModel.DefaultColWidth))
                End While
                List(iIndex) = value
                mModel.Changed(True)
            End Set
        End Property

        ''' <summary>Sum of the painted sizes from iFrom to iTo, both included (hidden ones count 0).</summary>
        Public Function GetTotal(ByVal iFrom As Integer, ByVal iTo As Integer) As Integer
            Dim lTotal As Integer = 0
            For i As Integer = Math.Max(0, iFrom) To iTo
                lTotal += If(mIsRow, mModel.RowSize(i), mModel.ColSize(i))
            Next
            Return lTotal
        End Function
    End Class

    ''' <summary>
    ''' Hidden state of rows or columns by index.
    ''' </summary>
    Public Class GridModelHideRowColsIndexer
        Private mModel As GridModel
        Private mHidden As New HashSet(Of Integer)

        Friend Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        Default Public Property Item(ByVal iIndex As Integer) As Boolean
            Get
                Return mHidden.Contains(iIndex)
            End Get
            Set(ByVal value As Boolean)
                If value Then mHidden.Add(iIndex) Else mHidden.Remove(iIndex)
                mModel.Changed(True)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Operations on all rows or all columns.
    ''' </summary>
    Public Class GridModelRowColOperations
        Private mHidden As GridModelHideRowColsIndexer

        Friend Sub New(ByVal iModel As GridModel)
            mHidden = New GridModelHideRowColsIndexer(iModel)
        End Sub

        Public ReadOnly Property Hidden() As GridModelHideRowColsIndexer
            Get
                Return mHidden
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The grid's cell data: counts and contents.
    ''' </summary>
    Public Class GridData
        Private mModel As GridModel

        Friend Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        ''' <summary>Removes all cell contents and styles (hosted controls included); counts and sizes stay.</summary>
        Public Sub Clear()
            mModel.ClearCells()
        End Sub

        Public Property RowCount() As Integer
            Get
                Return mModel.RowCount
            End Get
            Set(ByVal value As Integer)
                mModel.RowCount = value
            End Set
        End Property

        Public Property ColCount() As Integer
            Get
                Return mModel.ColCount
            End Get
            Set(ByVal value As Integer)
                mModel.ColCount = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Model-wide options.
    ''' </summary>
    Public Class GridModelOptions
        Private mModel As GridModel
        Private mDefaultGridBorderStyle As GridBorderStyle = GridBorderStyle.Solid

        Friend Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        ''' <summary>Grid lines between cells: Solid or None.</summary>
        Public Property DefaultGridBorderStyle() As GridBorderStyle
            Get
                Return mDefaultGridBorderStyle
            End Get
            Set(ByVal value As GridBorderStyle)
                mDefaultGridBorderStyle = value
                mModel.Changed(False)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Display properties: headers, grid lines, background.
    ''' </summary>
    Public Class GridProperties
        Private mModel As GridModel
        Private mColHeaders As Boolean = True
        Private mRowHeaders As Boolean = True
        Private mBackgroundColor As Color = SystemColors.Window
        Private mDisplayHorzLines As Boolean = True
        Private mDisplayVertLines As Boolean = True
        Private mMarkColHeader As Boolean = True

        Friend Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        ''' <summary>Whether the column-header row (row 0) is shown.</summary>
        Public Property ColHeaders() As Boolean
            Get
                Return mColHeaders
            End Get
            Set(ByVal value As Boolean)
                mColHeaders = value
                mModel.Changed(True)
            End Set
        End Property

        ''' <summary>Whether the row-header column (column 0) is shown.</summary>
        Public Property RowHeaders() As Boolean
            Get
                Return mRowHeaders
            End Get
            Set(ByVal value As Boolean)
                mRowHeaders = value
                mModel.Changed(True)
            End Set
        End Property

        ''' <summary>Colour of the area outside the cells.</summary>
        Public Property BackgroundColor() As Color
            Get
                Return mBackgroundColor
            End Get
            Set(ByVal value As Color)
                mBackgroundColor = value
                mModel.Changed(False)
            End Set
        End Property

        Public Property DisplayHorzLines() As Boolean
            Get
                Return mDisplayHorzLines
            End Get
            Set(ByVal value As Boolean)
                mDisplayHorzLines = value
                mModel.Changed(False)
            End Set
        End Property

        Public Property DisplayVertLines() As Boolean
            Get
                Return mDisplayVertLines
            End Get
            Set(ByVal value As Boolean)
                mDisplayVertLines = value
                mModel.Changed(False)
            End Set
        End Property

        ''' <summary>Whether the headers of selected columns are highlighted.</summary>
        Public Property MarkColHeader() As Boolean
            Get
                Return mMarkColHeader
            End Get
            Set(ByVal value As Boolean)
                mMarkColHeader = value
                mModel.Changed(False)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Merged ranges: the top-left cell is drawn over the whole range.
    ''' </summary>
    Public Class GridModelCoveredRanges
        Private mModel As GridModel
        Private mRanges As New List(Of GridRangeInfo)

        Friend Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        ''' <summary>Merges iRange; ranges it overlaps are replaced, adding it again changes nothing.</summary>
        Public Sub Add(ByVal iRange As GridRangeInfo)
            If iRange Is Nothing OrElse iRange.IsEmpty Then Return
            Dim lNew As Rectangle = iRange.Expand(mModel.RowCount, mModel.ColCount)
            For i As Integer = mRanges.Count - 1 To 0 Step -1
                If mRanges(i).Info = iRange.Info Then Return
                Dim lOld As Rectangle = mRanges(i).Expand(mModel.RowCount, mModel.ColCount)
                If lOld.Left <= lNew.Right AndAlso lNew.Left <= lOld.Right AndAlso lOld.Top <= lNew.Bottom AndAlso lNew.Top <= lOld.Bottom Then mRanges.RemoveAt(i)
            Next
            mRanges.Add(iRange)
            mModel.Changed(True)
        End Sub

        ''' <summary>Removes all merges.</summary>
        Public Sub Clear()
            mRanges.Clear()
            mModel.Changed(True)
        End Sub

        ''' <summary>The merge that holds cell (iRow, iCol), or Nothing.</summary>
        Friend Function Find(ByVal iRow As Integer, ByVal iCol As Integer) As GridRangeInfo
            For Each lRange As GridRangeInfo In mRanges
                If lRange.Contains(iRow, iCol) Then Return lRange
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' The selected ranges. SelectRange and Clear raise the grid's SelectionChanged.
    ''' </summary>
    Public Class GridModelSelections
        Private mModel As GridModel
        Private mRanges As New GridRangeInfoList()

        ''' <summary>Selections of iModel (a list of its own when the model has no grid).</summary>
        Public Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        Public ReadOnly Property Ranges() As GridRangeInfoList
            Get
                Return mRanges
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return mRanges.Count
            End Get
        End Property

        ''' <summary>Adds iRange without raising an event.</summary>
        Public Sub Add(ByVal iRange As GridRangeInfo)
            mRanges.List.Add(iRange)
            mModel.Changed(False)
        End Sub

        ''' <summary>Removes all ranges; raises SelectionChanged with an empty range when something was selected.</summary>
        Public Sub Clear()
            If mRanges.Count = 0 Then Return
            mRanges.List.Clear()
            mModel.Changed(False)
            Raise(New GridRangeInfo())
        End Sub

        ''' <summary>Adds (iSelect) or removes iRange and raises SelectionChanged.</summary>
        Public Sub SelectRange(ByVal iRange As GridRangeInfo, ByVal iSelect As Boolean)
            If iRange Is Nothing Then Return
            Dim lIndex As Integer = IndexOf(iRange)
            If iSelect AndAlso lIndex < 0 Then
                mRanges.List.Add(iRange)
            ElseIf Not iSelect AndAlso lIndex >= 0 Then
                mRanges.List.RemoveAt(lIndex)
            End If
            mModel.Changed(False)
            Raise(iRange)
        End Sub

        ''' <summary>Replaces the selection by the user's ranges and raises SelectionChanged once for iRange.</summary>
        Friend Sub SetByUser(ByVal iRanges As IEnumerable(Of GridRangeInfo), ByVal iRange As GridRangeInfo)
            mRanges.List.Clear()
            mRanges.List.AddRange(iRanges)
            mModel.Changed(False)
            Raise(iRange)
        End Sub

        ''' <summary>Whether cell (iRow, iCol) is selected.</summary>
        Friend Function Contains(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            For Each lRange As GridRangeInfo In mRanges.List
                If lRange.Contains(iRow, iCol) Then Return True
            Next
            Return False
        End Function

        Private Function IndexOf(ByVal iRange As GridRangeInfo) As Integer
            For i As Integer = 0 To mRanges.Count - 1
                If mRanges(i).Info = iRange.Info Then Return i
            Next
            Return -1
        End Function

        Private Sub Raise(ByVal iRange As GridRangeInfo)
            If mModel.Grid IsNot Nothing Then mModel.Grid.RaiseSelectionChanged(iRange)
        End Sub
    End Class

    ''' <summary>
    ''' The current cell: where it is and whether it is active.
    ''' </summary>
    Public Class GridCurrentCell
        Private mGrid As GridControlBase
        Private mRowIndex As Integer = -1
        Private mColIndex As Integer = -1

        Friend Sub New(ByVal iGrid As GridControlBase)
            mGrid = iGrid
        End Sub

        Public ReadOnly Property RowIndex() As Integer
            Get
                Return mRowIndex
            End Get
        End Property

        Public ReadOnly Property ColIndex() As Integer
            Get
                Return mColIndex
            End Get
        End Property

        ''' <summary>Moves the current cell without activating it.</summary>
        Public Sub SetCurrentCellNoActivate(ByVal iRow As Integer, ByVal iCol As Integer)
            mRowIndex = iRow
            mColIndex = iCol
            mGrid.Invalidate()
        End Sub

        ''' <summary>Moves the current cell to (iRow, iCol) and activates it; False for a disabled or missing cell.</summary>
        Public Function Activate(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            SetCurrentCellNoActivate(iRow, iCol)
            Return mGrid.CanSelectCell(iRow, iCol)
        End Function

        ''' <summary>Forgets the current cell, leaving its activation as it is.</summary>
        Public Sub ResetCurrentCellWithoutDeactivate()
            mRowIndex = -1
            mColIndex = -1
            mGrid.Invalidate()
        End Sub

        ''' <summary>Deactivates the current cell; no editing state is kept here, so always True.</summary>
        Public Function Deactivate(ByVal iDiscardChanges As Boolean) As Boolean
            Return True
        End Function

        Friend Sub Reset()
            mRowIndex = -1
            mColIndex = -1
        End Sub
    End Class

    ''' <summary>
    ''' The width of one column.
    ''' </summary>
    Public Class GridColWidth
        Private mWidth As Integer

        Friend Sub New(ByVal iWidth As Integer)
            mWidth = iWidth
        End Sub

        Public ReadOnly Property Width() As Integer
            Get
                Return mWidth
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Column widths as painted, by column index.
    ''' </summary>
    Public Class GridColWidthEntries
        Private mModel As GridModel

        Friend Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        Default Public ReadOnly Property Item(ByVal iCol As Integer) As GridColWidth
            Get
                Return New GridColWidth(mModel.ColSize(iCol))
            End Get
        End Property
    End Class

End Namespace
