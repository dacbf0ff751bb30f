' Stand-in for the Syncfusion grid control (Syncfusion.Windows.Forms.Grid.GridControlBase and GridControl): a plain owner-drawn control over GridModel.

Namespace Syncfusion.Windows.Forms.Grid

    ''' <summary>
    ''' The grid control: paints the model's cells and headers, places the controls hosted in cells, handles
    ''' selection, header resizing, push buttons and vertical scrolling, and raises the grid events.
    ''' </summary>
    Public Class GridControlBase
        Inherits Control
        Implements ISupportInitialize

#Region "Fields"
        Private Const cResizeTolerance As Integer = 3
        Private mModel As New GridModel()
        Private mCurrentCell As GridCurrentCell
        Private mAllowSelection As GridSelectionFlags = GridSelectionFlags.Row Or GridSelectionFlags.Column Or GridSelectionFlags.Table Or GridSelectionFlags.Cell Or GridSelectionFlags.Multiple Or GridSelectionFlags.Shift
        Private mBorderStyle As BorderStyle = BorderStyle.None
        Private mVScrollBehavior As GridScrollbarMode = GridScrollbarMode.Automatic
        Private mVBar As New VScrollBar()
        Private mVScrollBarWrapper As Syncfusion.Windows.Forms.ScrollBarWrapper
        Private mTopRow As Integer = 1
        Private mUpdateCount As Integer
        Private mHosted As New HashSet(Of Control)
        Private mFrames As New List(Of Control)
        ' mouse state
        Private mResizing As Integer ' 0: none, 1: column, 2: row
        Private mResizeIndex As Integer
        Private mResizeStart As Integer
        Private mResizePos As Integer
        Private mSelecting As Boolean
        Private mSelectionDragged As Boolean
        Private mAnchor As GridRangeInfo
        Private mPressedRow As Integer = -1
        Private mPressedCol As Integer = -1
        Private mUserSelecting As Boolean
#End Region

#Region "Events"
        Public Event SelectionChanged As GridSelectionChangedEventHandler
        Public Event CellDoubleClick As GridCellClickEventHandler
        Public Event CellMouseDown As GridCellMouseEventHandler
        Public Event CellButtonClicked As GridCellButtonClickedEventHandler
        Public Event ColWidthsChanged As GridRowColSizeChangedEventHandler
        Public Event RowHeightsChanged As GridRowColSizeChangedEventHandler
        Public Event ColsHiding As GridRowColHidingEventHandler
        Public Event RowsHiding As GridRowColHidingEventHandler
        Public Event ColsHidden As GridRowColHiddenEventHandler
        Public Event RowsHidden As GridRowColHiddenEventHandler
        Public Event GridControlMouseDown As Syncfusion.Windows.Forms.CancelMouseEventHandler
        ''' <summary>Raised before a horizontal scroll; this grid never scrolls horizontally.</summary>
        Public Event LeftColChanging As GridRowColIndexChangingEventHandler
        Public Event TopRowChanging As GridRowColIndexChangingEventHandler
        Public Event ResizingColumns As GridResizingColumnsEventHandler
        Public Event ResizingRows As GridResizingRowsEventHandler
#End Region

        Public Sub New()
            mModel.Grid = Me
            mCurrentCell = New GridCurrentCell(Me)
            mVScrollBarWrapper = New Syncfusion.Windows.Forms.ScrollBarWrapper(mVBar)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            mVBar.Visible = False
            mVBar.Minimum = 1
            AddHandler mVBar.ValueChanged, AddressOf VBar_ValueChanged
            Controls.Add(mVBar)
        End Sub

#Region "Model and state"
        ''' <summary>The grid's data model.</summary>
        Public ReadOnly Property Model() As GridModel
            Get
                Return mModel
            End Get
        End Property

        ''' <summary>The current cell.</summary>
        Public ReadOnly Property CurrentCell() As GridCurrentCell
            Get
                Return mCurrentCell
            End Get
        End Property

        ''' <summary>The selected ranges.</summary>
        Public ReadOnly Property Selections() As GridModelSelections
            Get
                Return mModel.Selections
            End Get
        End Property

        ''' <summary>What the user may select (None: nothing).</summary>
        Public Property AllowSelection() As GridSelectionFlags
            Get
                Return mAllowSelection
            End Get
            Set(ByVal value As GridSelectionFlags)
                mAllowSelection = value
            End Set
        End Property

        ''' <summary>Border around the grid.</summary>
        Public Property BorderStyle() As BorderStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                mBorderStyle = value
                OnModelChanged(True)
            End Set
        End Property

        ''' <summary>When the vertical scroll bar is shown (only Automatic shows it).</summary>
        Public Property VScrollBehavior() As GridScrollbarMode
            Get
                Return mVScrollBehavior
            End Get
            Set(ByVal value As GridScrollbarMode)
                mVScrollBehavior = value
                OnModelChanged(True)
            End Set
        End Property

        ''' <summary>The vertical scroll bar (can be switched off).</summary>
        Public ReadOnly Property VScrollBar() As Syncfusion.Windows.Forms.ScrollBarWrapper
            Get
                Return mVScrollBarWrapper
            End Get
        End Property

        ''' <summary>The area the cells can use: the client area inside the border, without the scroll bar.</summary>
        Public ReadOnly Property GridBounds() As Rectangle
            Get
                Dim lBorder As Integer = BorderWidth()
                Dim lWidth As Integer = ClientSize.Width - 2 * lBorder
                If NeedsVScroll() Then lWidth -= mVBar.Width
                Return New Rectangle(lBorder, lBorder, Math.Max(0, lWidth), Math.Max(0, ClientSize.Height - 2 * lBorder))
            End Get
        End Property

        ''' <summary>Forgets the current cell.</summary>
        Public Sub ResetCurrentCellInfo()
            mCurrentCell.Reset()
            Invalidate()
        End Sub
#End Region

#Region "Stored options"
        ''' <summary>
        ''' These options are only stored: no code in this stub reads any of them, so setting one
        ''' changes nothing here, while Syncfusion's grid acts on them.
        ''' </summary>
        Public Property AccessibilityEnabled() As Boolean
        Public Property AllowDragSelectedCols() As Boolean
        Public Property AllowDragSelectedRows() As Boolean
        Public Property AllowIncreaseSmallChange() As Boolean
        Public Property AllowScrollCurrentCellInView() As GridScrollCurrentCellReason
        ''' <summary>Colour laid over selected cells.</summary>
        Public Property AlphaBlendSelectionColor() As Color = Color.FromArgb(64, 64, 64, 192)
        Public Property ActivateCurrentCellBehavior() As GridCellActivateAction
        Public Property ControllerOptions() As GridControllerOptions
        Public Property DragSelectedCellsMouseButtonsMask() As MouseButtons
        Public Property EnableIntelliMouse() As Boolean
        Public Property EnterKeyBehavior() As GridDirectionType
        Public Property ExcelLikeCurrentCell() As Boolean
        ''' <summary>Whether selected ranges get a frame.</summary>
        Public Property ExcelLikeSelectionFrame() As Boolean
        Public Property HScrollBehavior() As GridScrollbarMode
        Public Property OptimizeDrawBackground() As Boolean
        ''' <summary>Whether the user can resize columns by dragging a column-header edge (None: no).</summary>
        Public Property ResizeColsBehavior() As GridResizeCellsBehavior = CType(1, GridResizeCellsBehavior)
        ''' <summary>Whether the user can resize rows by dragging a row-header edge (None: no).</summary>
        Public Property ResizeRowsBehavior() As GridResizeCellsBehavior = CType(1, GridResizeCellsBehavior)
        Public Property ScrollFrozen() As Boolean
        Public Property ShowCurrentCellBorderBehavior() As GridShowCurrentCellBorder
        Public Property SmartSizeBox() As Boolean
        Public Property ThemesEnabled() As Boolean
#End Region

#Region "Init and update"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>Holds painting and the placing of hosted controls until EndUpdate.</summary>
        Public Sub BeginUpdate()
            mUpdateCount += 1
        End Sub

        ''' <summary>Ends BeginUpdate: places the hosted controls and repaints.</summary>
        Public Sub EndUpdate()
            If mUpdateCount > 0 Then mUpdateCount -= 1
            If mUpdateCount = 0 Then
                ApplyLayout()
                Invalidate()
            End If
        End Sub

        ''' <summary>The model changed: repaint and, for iLayout, place the hosted controls again (EndUpdate does both).</summary>
        Friend Sub OnModelChanged(ByVal iLayout As Boolean)
            If mUpdateCount > 0 Then Return
            If iLayout Then ApplyLayout()
            Invalidate()
        End Sub

        ''' <summary>Raises SelectionChanged for iRange.</summary>
        Friend Sub RaiseSelectionChanged(ByVal iRange As GridRangeInfo)
            If Not mUserSelecting AndAlso Not iRange.IsEmpty Then mAnchor = iRange
            If mUpdateCount = 0 Then UpdateSelectionFrames()
            Invalidate()
            RaiseEvent SelectionChanged(Me, New GridSelectionChangedEventArgs(iRange))
        End Sub

        ''' <summary>Whether cell (iRow, iCol) exists and is enabled.</summary>
        Friend Function CanSelectCell(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            If iRow < 0 OrElse iCol < 0 OrElse iRow > mModel.RowCount OrElse iCol > mModel.ColCount Then Return False
            Dim lStyle As GridStyleInfo = mModel.FindCell(iRow, iCol)
            Return lStyle Is Nothing OrElse lStyle.Enabled
        End Function
#End Region

#Region "Geometry"
        Private Function BorderWidth() As Integer
            Select Case mBorderStyle
                Case BorderStyle.FixedSingle
                    Return 1
                Case BorderStyle.Fixed3D
                    Return 2
            End Select
            Return 0
        End Function

        Private Function NeedsVScroll() As Boolean
            If mVScrollBehavior <> GridScrollbarMode.Automatic OrElse Not mVBar.Enabled Then Return False
            Return mModel.RowHeights.GetTotal(0, mModel.RowCount) > ClientSize.Height - 2 * BorderWidth()
        End Function

        ''' <summary>Top of row iRow in client coordinates; -1 when scrolled out above.</summary>
        Private Function RowTop(ByVal iRow As Integer) As Integer
            Dim lTop As Integer = BorderWidth()
            If iRow = 0 Then Return lTop
            If iRow < mTopRow Then Return -1
            lTop += mModel.RowSize(0)
            For i As Integer = mTopRow To iRow - 1
                lTop += mModel.RowSize(i)
            Next
            Return lTop
        End Function

        ''' <summary>Left of column iCol in client coordinates.</summary>
        Private Function ColLeft(ByVal iCol As Integer) As Integer
            Return BorderWidth() + mModel.ColWidths.GetTotal(0, iCol - 1)
        End Function

        ''' <summary>Rectangle of cells (iTop, iLeft) to (iBottom, iRight); rows scrolled out above are cut off.</summary>
        Private Function RangeBounds(ByVal iTop As Integer, ByVal iLeft As Integer, ByVal iBottom As Integer, ByVal iRight As Integer) As Rectangle
            If iTop > 0 AndAlso iTop < mTopRow Then iTop = mTopRow
            If iBottom < iTop OrElse iBottom > mModel.RowCount OrElse iRight > mModel.ColCount Then Return Rectangle.Empty
            Dim lTop As Integer = RowTop(iTop)
            If lTop < 0 Then Return Rectangle.Empty
            Dim lHeight As Integer = 0
            For i As Integer = iTop To iBottom
                If i = 0 OrElse i >= mTopRow Then lHeight += mModel.RowSize(i)
            Next
            Return New Rectangle(ColLeft(iLeft), lTop, mModel.ColWidths.GetTotal(iLeft, iRight), lHeight)
        End Function

        ''' <summary>Rectangle of iRange expanded to cells.</summary>
        Private Function RangeBounds(ByVal iRange As GridRangeInfo) As Rectangle
            Dim lCells As Rectangle = iRange.Expand(mModel.RowCount, mModel.ColCount)
            Return RangeBounds(lCells.Top, lCells.Left, lCells.Bottom, lCells.Right)
        End Function

        ''' <summary>Finds the cell at iPoint (client coordinates, headers included); False when no cell is there.</summary>
        Public Function PointToRowCol(ByVal iPoint As Point, ByRef oRow As Integer, ByRef oCol As Integer) As Boolean
            oRow = -1
            oCol = -1
            Dim lX As Integer = BorderWidth()
            For c As Integer = 0 To mModel.ColCount
                Dim lWidth As Integer = mModel.ColSize(c)
                If lWidth > 0 AndAlso iPoint.X >= lX AndAlso iPoint.X < lX + lWidth Then
                    oCol = c
                    Exit For
                End If
                lX += lWidth
            Next
            For r As Integer = 0 To mModel.RowCount
                If r = 0 OrElse r >= mTopRow Then
                    Dim lTop As Integer = RowTop(r)
                    Dim lHeight As Integer = mModel.RowSize(r)
                    If lHeight > 0 AndAlso iPoint.Y >= lTop AndAlso iPoint.Y < lTop + lHeight Then
                        oRow = r
                        Exit For
                    End If
                End If
            Next
            If iPoint.X >= GridBounds.Right Then oCol = -1
            Return oRow >= 0 AndAlso oCol >= 0
        End Function

        ''' <summary>As PointToRowCol(iPoint, oRow, oCol).</summary>
        Public Function PointToRowCol(ByVal iPoint As Point, ByRef oRow As Integer, ByRef oCol As Integer, ByVal iFixOutOfRange As Integer) As Boolean
            Return PointToRowCol(iPoint, oRow, oCol)
        End Function
#End Region

#Region "Layout of hosted controls and scroll bar"
        ''' <summary>True while the size-change events run: a size set by their handlers raises them no second time.</summary>
        Private mInSizeChanged As Boolean

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            If Not mInSizeChanged Then
                mInSizeChanged = True
                Try
                    MyBase.OnSizeChanged(e)
                Finally
                    mInSizeChanged = False
                End Try
            End If
            If mUpdateCount = 0 Then ApplyLayout()
        End Sub

        ''' <summary>Places the scroll bar, the hosted controls (at their cell or covered range) and the selection frames.</summary>
        Private Sub ApplyLayout()
            UpdateScrollBar()
            Dim lWanted As New Dictionary(Of Control, Rectangle)
            For Each lPair As KeyValuePair(Of Control, GridStyleInfo) In mModel.ControlOwners
                Dim lStyle As GridStyleInfo = lPair.Value
                If lStyle.Owner IsNot mModel OrElse lStyle.Control IsNot lPair.Key OrElse lStyle.CellType <> "Control" Then Continue For
                Dim lRow As Integer = lStyle.RowIndex
                Dim lCol As Integer = lStyle.ColIndex
                If lRow > mModel.RowCount OrElse lCol > mModel.ColCount Then Continue For
                Dim lCovered As GridRangeInfo = mModel.CoveredRanges.Find(lRow, lCol)
                Dim lBounds As Rectangle
                If lCovered Is Nothing Then
                    lBounds = RangeBounds(lRow, lCol, lRow, lCol)
                ElseIf lCovered.Top = lRow AndAlso lCovered.Left = lCol Then
                    lBounds = RangeBounds(lCovered)
                Else
                    Continue For
                End If
                lWanted(lPair.Key) = lBounds
            Next
            For Each lControl As Control In New List(Of Control)(mHosted)
                If Not lWanted.ContainsKey(lControl) Then
                    If lControl.Parent Is Me Then Controls.Remove(lControl)
                    mHosted.Remove(lControl)
                    HookMouse(lControl, False)
                End If
            Next
            For Each lPair As KeyValuePair(Of Control, Rectangle) In lWanted
                Dim lControl As Control = lPair.Key
                If lControl.IsDisposed Then Continue For
                If lControl.Parent IsNot Me Then Controls.Add(lControl)
                If mHosted.Add(lControl) Then HookMouse(lControl, True)
                Dim lVisible As Boolean = lPair.Value.Width > 0 AndAlso lPair.Value.Height > 0
                If lVisible Then lControl.Bounds = lPair.Value
                lControl.Visible = lVisible
            Next
            mVBar.BringToFront()
            UpdateSelectionFrames()
        End Sub

        Private Sub UpdateScrollBar()
            Dim lNeeded As Boolean = NeedsVScroll()
            Dim lBorder As Integer = BorderWidth()
            Dim lAreaHeight As Integer = ClientSize.Height - 2 * lBorder - mModel.RowSize(0)
            ' the last top row that still shows the grid's end
            Dim lMaxTop As Integer = Math.Max(1, mModel.RowCount)
            Dim lSum As Integer = 0
            For r As Integer = mModel.RowCount To 1 Step -1
                lSum += mModel.RowSize(r)
                If lSum > lAreaHeight Then Exit For
                lMaxTop = r
            Next
            If Not lNeeded Then lMaxTop = 1
            Dim lVisibleRows As Integer = Math.Max(1, mModel.RowCount - lMaxTop + 1)
            If mTopRow > lMaxTop Then mTopRow = lMaxTop
            If mTopRow < 1 Then mTopRow = 1
            mVBar.Visible = lNeeded
            If lNeeded Then
                mVBar.SetBounds(ClientSize.Width - lBorder - mVBar.Width, lBorder, mVBar.Width, ClientSize.Height - 2 * lBorder)
                mVBar.LargeChange = lVisibleRows
                mVBar.Maximum = lMaxTop + lVisibleRows - 1
                mVBar.Value = mTopRow
            End If
        End Sub

        Private Sub VBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            ScrollToRow(mVBar.Value)
        End Sub

        ''' <summary>Makes iRow the top data row, unless a TopRowChanging handler cancels.</summary>
        Private Sub ScrollToRow(ByVal iRow As Integer)
            If iRow = mTopRow Then Return
            Dim lArgs As New GridRowColIndexChangingEventArgs(mTopRow, iRow)
            RaiseEvent TopRowChanging(Me, lArgs)
            If Not lArgs.Cancel Then mTopRow = iRow
            ApplyLayout()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If mVBar.Visible AndAlso mVBar.Enabled Then
                Dim lRow As Integer = mTopRow - Math.Sign(e.Delta) * 3
                lRow = Math.Max(mVBar.Minimum, Math.Min(mVBar.Maximum - mVBar.LargeChange + 1, lRow))
                ScrollToRow(lRow)
            End If
        End Sub

        ''' <summary>Frames the selected ranges with thin strips that lie over the hosted controls.</summary>
        Private Sub UpdateSelectionFrames()
            Dim lRects As New List(Of Rectangle)
            For Each lRange As GridRangeInfo In mModel.Selections.Ranges
                Dim lBounds As Rectangle = RangeBounds(lRange)
                If lBounds.Width > 0 AndAlso lBounds.Height > 0 Then lRects.Add(lBounds)
            Next
            While mFrames.Count < lRects.Count * 4
                Dim lStrip As New Control()
                lStrip.BackColor = SystemColors.Highlight
                lStrip.Enabled = False
                mFrames.Add(lStrip)
                Controls.Add(lStrip)
            End While
            For i As Integer = 0 To mFrames.Count - 1
                Dim lStrip As Control = mFrames(i)
                If i \ 4 >= lRects.Count Then
                    lStrip.Visible = False
                    Continue For
                End If
                Dim lR As Rectangle = lRects(i \ 4)
                Select Case i Mod 4
                    Case 0
                        lStrip.SetBounds(lR.Left, lR.Top, lR.Width, 2)
                    Case 1
                        lStrip.SetBounds(lR.Left, lR.Bottom - 2, lR.Width, 2)
                    Case 2
                        lStrip.SetBounds(lR.Left, lR.Top, 2, lR.Height)
                    Case Else
                        lStrip.SetBounds(lR.Right - 2, lR.Top, 2, lR.Height)
                End Select
                lStrip.Visible = True
                lStrip.BringToFront()
            Next
        End Sub
#End Region

#Region "Painting"
        ''' <summary>The style of the cell followed by the base styles it falls back on.</summary>
        Private Function StyleChain(ByVal iRow As Integer, ByVal iCol As Integer) As List(Of GridStyleInfo)
            Dim lChain As New List(Of GridStyleInfo)
            Dim lCell As GridStyleInfo = mModel.FindCell(iRow, iCol)
            If lCell IsNot Nothing Then lChain.Add(lCell)
            Dim lName As String = If(lCell IsNot Nothing, lCell.BaseStyle, Nothing)
            If lName Is Nothing Then
                If iRow = 0 AndAlso iCol = 0 Then
                    lName = "Header"
                ElseIf iRow = 0 Then
                    lName = "Column Header"
                ElseIf iCol = 0 Then
                    lName = "Row Header"
                Else
                    lName = "Standard"
                End If
            End If
            Do
                Dim lBase As GridStyleInfo = mModel.BaseStylesMap.Find(lName)
                If lBase Is Nothing OrElse lChain.Contains(lBase) Then Exit Do
                lChain.Add(lBase)
                lName = lBase.BaseStyle
            Loop
            Dim lStandard As GridStyleInfo = mModel.BaseStylesMap.Find("Standard")
            If lStandard IsNot Nothing AndAlso Not lChain.Contains(lStandard) Then lChain.Add(lStandard)
            Return lChain
        End Function

        Private Function EffectiveCellType(ByVal iChain As List(Of GridStyleInfo), ByVal iHeader As Boolean) As String
            For Each lStyle As GridStyleInfo In iChain
                If lStyle.CellType IsNot Nothing Then Return lStyle.CellType
            Next
            Return If(iHeader, "Header", "Static")
        End Function

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Using lBrush As New SolidBrush(mModel.Properties.BackgroundColor)
                e.Graphics.FillRectangle(lBrush, ClientRectangle)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim lGraphics As Graphics = e.Graphics
            Dim lArea As Rectangle = GridBounds
            lGraphics.SetClip(lArea)
            For r As Integer = 0 To mModel.RowCount
                If r > 0 AndAlso r < mTopRow Then Continue For
                Dim lTop As Integer = RowTop(r)
                If lTop > lArea.Bottom Then Exit For
                If mModel.RowSize(r) = 0 Then Continue For
                For c As Integer = 0 To mModel.ColCount
                    If mModel.ColSize(c) = 0 Then Continue For
                    Dim lCovered As GridRangeInfo = mModel.CoveredRanges.Find(r, c)
                    Dim lBounds As Rectangle
                    If lCovered Is Nothing Then
                        lBounds = New Rectangle(ColLeft(c), lTop, mModel.ColSize(c), mModel.RowSize(r))
                    ElseIf lCovered.Top = r AndAlso lCovered.Left = c Then
                        lBounds = RangeBounds(lCovered)
                    Else
                        Continue For
                    End If
                    If lBounds.IntersectsWith(e.ClipRectangle) Then PaintCell(lGraphics, r, c, lBounds)
                Next
            Next
            PaintSelection(lGraphics)
            If mResizing <> 0 Then
                Using lPen As New Pen(Color.Black)
                    lPen.DashStyle = Drawing2D.DashStyle.Dot
                    If mResizing = 1 Then lGraphics.DrawLine(lPen, mResizePos, lArea.Top, mResizePos, lArea.Bottom)
                    If mResizing = 2 Then lGraphics.DrawLine(lPen, lArea.Left, mResizePos, lArea.Right, mResizePos)
                End Using
            End If
            lGraphics.ResetClip()
            Select Case mBorderStyle
                Case BorderStyle.FixedSingle
                    ControlPaint.DrawBorder(lGraphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
                Case BorderStyle.Fixed3D
                    ControlPaint.DrawBorder3D(lGraphics, ClientRectangle, Border3DStyle.Sunken)
            End Select
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>Paints one cell (or a covered range) with its background, content and borders.</summary>
        Private Sub PaintCell(ByVal iGraphics As Graphics, ByVal iRow As Integer, ByVal iCol As Integer, ByVal iBounds As Rectangle)
            Dim lHeader As Boolean = iRow = 0 OrElse iCol = 0
            Dim lChain As List(Of GridStyleInfo) = StyleChain(iRow, iCol)
            Dim lCell As GridStyleInfo = mModel.FindCell(iRow, iCol)

            ' background
            Dim lPainted As Boolean = False
            For Each lStyle As GridStyleInfo In lChain
                If Not lStyle.BackColor.IsEmpty Then
                    Using lBrush As New SolidBrush(lStyle.BackColor)
                        iGraphics.FillRectangle(lBrush, iBounds)
                    End Using
                    lPainted = True
                ElseIf lStyle.Interior IsNot Nothing AndAlso Not lStyle.Interior.IsEmpty Then
                    lStyle.Interior.FillRectangle(iGraphics, iBounds)
                    lPainted = True
                End If
                If lPainted Then Exit For
            Next
            If Not lPainted Then
                Using lBrush As New SolidBrush(If(lHeader, SystemColors.Control, SystemColors.Window))
                    iGraphics.FillRectangle(lBrush, iBounds)
                End Using
            End If
            If lHeader AndAlso mModel.Properties.MarkColHeader AndAlso IsHeaderMarked(iRow, iCol) Then
                Using lBrush As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight))
                    iGraphics.FillRectangle(lBrush, iBounds)
                End Using
            End If

            ' content
            Dim lType As String = EffectiveCellType(lChain, lHeader)
            Dim lFont As Font = CellFont(lChain)
            Try
                If String.Equals(lType, "PushButton", StringComparison.OrdinalIgnoreCase) Then
                    Dim lButton As Rectangle = iBounds
                    Dim lMargins As GridMarginsInfo = If(lCell IsNot Nothing, lCell.RawMargins, Nothing)
                    If lMargins IsNot Nothing Then lButton = Rectangle.FromLTRB(iBounds.Left + lMargins.Left, iBounds.Top + lMargins.Top, iBounds.Right - lMargins.Right, iBounds.Bottom - lMargins.Bottom)
                    If lButton.Width > 2 AndAlso lButton.Height > 2 Then
                        Dim lPressed As Boolean = iRow = mPressedRow AndAlso iCol = mPressedCol
                        ControlPaint.DrawButton(iGraphics, lButton, If(lPressed, ButtonState.Pushed, ButtonState.Normal))
                        TextRenderer.DrawText(iGraphics, If(lCell IsNot Nothing, lCell.Description, ""), lFont, lButton, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPadding)
                    End If
                ElseIf Not String.Equals(lType, "Control", StringComparison.OrdinalIgnoreCase) Then
                    Dim lText As String = If(lCell IsNot Nothing, lCell.Text, "")
                    If lText = "" AndAlso lHeader Then lText = HeaderText(iRow, iCol)
                    If lText <> "" Then
                        Dim lColor As Color = If(lHeader, SystemColors.ControlText, SystemColors.WindowText)
                        For Each lStyle As GridStyleInfo In lChain
                            If Not lStyle.TextColor.IsEmpty Then
                                lColor = lStyle.TextColor
                                Exit For
                            End If
                        Next
                        Dim lTextBounds As Rectangle = iBounds
                        lTextBounds.Inflate(-2, 0)
                        TextRenderer.DrawText(iGraphics, lText, lFont, lTextBounds, lColor, TextFlags(lChain, lHeader))
                    End If
                End If
            Finally
                If lFont IsNot Font Then lFont.Dispose()
            End Try

            ' borders: the style's borders, else the grid lines at the right and bottom
            Dim lGridLines As Boolean = mModel.Options.DefaultGridBorderStyle <> GridBorderStyle.None
            Dim lLineColor As Color = If(lHeader, SystemColors.ControlDark, Color.FromArgb(208, 215, 229))
            Using lPen As New Pen(lLineColor)
                Dim lRight As Integer = iBounds.Right - 1
                Dim lBottom As Integer = iBounds.Bottom - 1
                If BorderOn(lChain, 0, lGridLines AndAlso mModel.Properties.DisplayVertLines) Then iGraphics.DrawLine(lPen, lRight, iBounds.Top, lRight, lBottom)
                If BorderOn(lChain, 1, lGridLines AndAlso mModel.Properties.DisplayHorzLines) Then iGraphics.DrawLine(lPen, iBounds.Left, lBottom, lRight, lBottom)
                If BorderOn(lChain, 2, False) Then iGraphics.DrawLine(lPen, iBounds.Left, iBounds.Top, iBounds.Left, lBottom)
                If BorderOn(lChain, 3, False) Then iGraphics.DrawLine(lPen, iBounds.Left, iBounds.Top, lRight, iBounds.Top)
            End Using
        End Sub

        ''' <summary>Whether a border side (0 right, 1 bottom, 2 left, 3 top) is drawn: the first style that sets it decides.</summary>
        Private Function BorderOn(ByVal iChain As List(Of GridStyleInfo), ByVal iSide As Integer, ByVal iDefault As Boolean) As Boolean
            For Each lStyle As GridStyleInfo In iChain
                If Not lStyle.HasBorders Then Continue For
                Dim lBorder As GridBorder
                Select Case iSide
                    Case 0
                        lBorder = lStyle.Borders.Right
                    Case 1
                        lBorder = lStyle.Borders.Bottom
                    Case 2
                        lBorder = lStyle.Borders.Left
                    Case Else
                        lBorder = lStyle.Borders.Top
                End Select
                If lBorder IsNot Nothing Then Return lBorder.Style <> GridBorderStyle.None
            Next
            Return iDefault
        End Function

        ''' <summary>The font of a cell from its style and base styles (a new Font unless it is the control's own).</summary>
        Private Function CellFont(ByVal iChain As List(Of GridStyleInfo)) As Font
            Dim lFace As String = Nothing
            Dim lSize As Single = 0
            Dim lStyle As FontStyle? = Nothing
            For Each lInfo As GridStyleInfo In iChain
                If Not lInfo.HasFont Then Continue For
                If lFace Is Nothing Then lFace = lInfo.Font.Facename
                If lSize <= 0 Then lSize = lInfo.Font.Size
                If Not lStyle.HasValue Then lStyle = lInfo.Font.RawFontStyle
            Next
            If lFace Is Nothing AndAlso lSize <= 0 AndAlso Not lStyle.HasValue Then Return Font
            Return New Font(If(lFace, Font.FontFamily.Name), If(lSize > 0, lSize, Font.Size), lStyle.GetValueOrDefault(Font.Style))
        End Function

        Private Function TextFlags(ByVal iChain As List(Of GridStyleInfo), ByVal iHeader As Boolean) As TextFormatFlags
            Dim lFlags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
            Dim lHorizontal As GridHorizontalAlignment? = If(iHeader, GridHorizontalAlignment.Center, CType(Nothing, GridHorizontalAlignment?))
            Dim lVertical As GridVerticalAlignment? = If(iHeader, GridVerticalAlignment.Middle, CType(Nothing, GridVerticalAlignment?))
            For i As Integer = iChain.Count - 1 To 0 Step -1
                If iChain(i).RawHorizontalAlignment.HasValue Then lHorizontal = iChain(i).RawHorizontalAlignment
                If iChain(i).RawVerticalAlignment.HasValue Then lVertical = iChain(i).RawVerticalAlignment
            Next
            Select Case lHorizontal.GetValueOrDefault(GridHorizontalAlignment.Left)
                Case GridHorizontalAlignment.Center
                    lFlags = lFlags Or TextFormatFlags.HorizontalCenter
                Case GridHorizontalAlignment.Right
                    lFlags = lFlags Or TextFormatFlags.Right
            End Select
            Select Case lVertical.GetValueOrDefault(GridVerticalAlignment.Top)
                Case GridVerticalAlignment.Middle
                    lFlags = lFlags Or TextFormatFlags.VerticalCenter
                Case GridVerticalAlignment.Bottom
                    lFlags = lFlags Or TextFormatFlags.Bottom
            End Select
            Return lFlags
        End Function

        ''' <summary>The numbered header text (A, B, ... / 1, 2, ...) when numbering is on.</summary>
        Protected Overridable Function HeaderText(ByVal iRow As Integer, ByVal iCol As Integer) As String
            Return ""
        End Function

        ''' <summary>Whether a header cell belongs to a selected row or column.</summary>
        Private Function IsHeaderMarked(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            For Each lRange As GridRangeInfo In mModel.Selections.Ranges
                Dim lCells As Rectangle = lRange.Expand(mModel.RowCount, mModel.ColCount)
                If iRow = 0 AndAlso iCol > 0 AndAlso iCol >= lCells.Left AndAlso iCol <= lCells.Right Then Return True
                If iCol = 0 AndAlso iRow > 0 AndAlso iRow >= lCells.Top AndAlso iRow <= lCells.Bottom Then Return True
            Next
            Return False
        End Function

        ''' <summary>Lays the selection colour over the selected cells (under the hosted controls).</summary>
        Private Sub PaintSelection(ByVal iGraphics As Graphics)
            Using lBrush As New SolidBrush(AlphaBlendSelectionColor)
                For Each lRange As GridRangeInfo In mModel.Selections.Ranges
                    Dim lBounds As Rectangle = RangeBounds(lRange)
                    If lBounds.Width > 0 AndAlso lBounds.Height > 0 Then iGraphics.FillRectangle(lBrush, lBounds)
                Next
            End Using
        End Sub
#End Region

#Region "Mouse"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If CanFocus Then Focus()
            Dim lArgs As New Syncfusion.Windows.Forms.CancelMouseEventArgs(e)
            RaiseEvent GridControlMouseDown(Me, lArgs)
            If lArgs.Cancel Then Return

            If e.Button = MouseButtons.Left AndAlso StartResize(e.Location) Then Return

            Dim lRow, lCol As Integer
            If Not PointToRowCol(e.Location, lRow, lCol) Then Return
            Dim lCellArgs As New GridCellMouseEventArgs(lRow, lCol, e)
            RaiseEvent CellMouseDown(Me, lCellArgs)
            If lCellArgs.Cancel OrElse Not CanSelectCell(lRow, lCol) Then Return

            Dim lChain As List(Of GridStyleInfo) = StyleChain(lRow, lCol)
            If e.Button = MouseButtons.Left AndAlso String.Equals(EffectiveCellType(lChain, lRow = 0 OrElse lCol = 0), "PushButton", StringComparison.OrdinalIgnoreCase) Then
                mPressedRow = lRow
                mPressedCol = lCol
                Invalidate()
                Return
            End If

            If mAllowSelection = GridSelectionFlags.None Then Return
            If e.Button = MouseButtons.Right AndAlso mModel.Selections.Contains(lRow, lCol) Then Return
            Dim lRange As GridRangeInfo = RangeAt(lRow, lCol)
            If lRange Is Nothing Then Return
            Dim lRanges As New List(Of GridRangeInfo)
            If (ModifierKeys And Keys.Control) = Keys.Control AndAlso (mAllowSelection And GridSelectionFlags.Multiple) <> 0 Then
                lRanges.AddRange(mModel.Selections.Ranges.List)
                mAnchor = lRange
            ElseIf (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso mAnchor IsNot Nothing AndAlso (mAllowSelection And GridSelectionFlags.Shift) <> 0 Then
                lRanges.AddRange(mModel.Selections.Ranges.List)
                If lRanges.Count > 0 Then lRanges.RemoveAt(lRanges.Count - 1)
                lRange = Union(mAnchor, lRange)
            Else
                mAnchor = lRange
            End If
            lRanges.Add(lRange)
            mCurrentCell.SetCurrentCellNoActivate(lRow, lCol)
            mSelecting = e.Button = MouseButtons.Left
            mSelectionDragged = False
            mUserSelecting = True
            Try
                mModel.Selections.SetByUser(lRanges, lRange)
            Finally
                mUserSelecting = False
            End Try
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If mResizing <> 0 Then
                mResizePos = Math.Max(mResizeStart, If(mResizing = 1, e.X, e.Y))
                RaiseResizing(GridResizeCellsReason.MouseMove)
                Invalidate()
                Return
            End If
            If mSelecting AndAlso e.Button = MouseButtons.Left AndAlso mAnchor IsNot Nothing Then
                Dim lRow, lCol As Integer
                If PointToRowCol(e.Location, lRow, lCol) Then
                    Dim lRange As GridRangeInfo = RangeAt(lRow, lCol)
                    If lRange IsNot Nothing Then lRange = Union(mAnchor, lRange)
                    Dim lRanges As List(Of GridRangeInfo) = mModel.Selections.Ranges.List
                    If lRange IsNot Nothing AndAlso lRanges.Count > 0 AndAlso lRanges(lRanges.Count - 1).Info <> lRange.Info Then
                        lRanges(lRanges.Count - 1) = lRange
                        mSelectionDragged = True
                        UpdateSelectionFrames()
                        Invalidate()
                    End If
                End If
                Return
            End If
            Dim lIndex, lStart As Integer
            If ResizeHit(e.Location, True, lIndex, lStart) Then
                Cursor = Cursors.VSplit
            ElseIf ResizeHit(e.Location, False, lIndex, lStart) Then
                Cursor = Cursors.HSplit
            Else
                Cursor = Cursors.Default
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If mResizing <> 0 Then
                EndResize()
                Return
            End If
            If mPressedRow >= 0 Then
                Dim lRow, lCol As Integer
                Dim lHit As Boolean = PointToRowCol(e.Location, lRow, lCol) AndAlso lRow = mPressedRow AndAlso lCol = mPressedCol
                mPressedRow = -1
                mPressedCol = -1
                Invalidate()
                If lHit Then RaiseEvent CellButtonClicked(Me, New GridCellButtonClickedEventArgs(lRow, lCol))
                Return
            End If
            If mSelecting Then
                mSelecting = False
                Dim lRanges As List(Of GridRangeInfo) = mModel.Selections.Ranges.List
                If mSelectionDragged AndAlso lRanges.Count > 0 Then
                    mUserSelecting = True
                    Try
                        RaiseSelectionChanged(lRanges(lRanges.Count - 1))
                    Finally
                        mUserSelecting = False
                    End Try
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim lRow, lCol As Integer
            If e.Button = MouseButtons.Left AndAlso PointToRowCol(e.Location, lRow, lCol) AndAlso CanSelectCell(lRow, lCol) Then
                RaiseEvent CellDoubleClick(Me, New GridCellClickEventArgs(lRow, lCol))
            End If
        End Sub

        ''' <summary>The range a click on (iRow, iCol) selects: corner = table, headers = rows/columns, cells = cell or its merge.</summary>
        Private Function RangeAt(ByVal iRow As Integer, ByVal iCol As Integer) As GridRangeInfo
            If iRow = 0 AndAlso iCol = 0 Then
                If (mAllowSelection And GridSelectionFlags.Table) <> 0 Then Return GridRangeInfo.Table()
            ElseIf iRow = 0 Then
                If (mAllowSelection And GridSelectionFlags.Column) <> 0 Then Return GridRangeInfo.Cols(iCol, iCol)
            ElseIf iCol = 0 Then
                If (mAllowSelection And GridSelectionFlags.Row) <> 0 Then Return GridRangeInfo.Rows(iRow, iRow)
            ElseIf (mAllowSelection And GridSelectionFlags.Cell) <> 0 Then
                Dim lCovered As GridRangeInfo = mModel.CoveredRanges.Find(iRow, iCol)
                If lCovered IsNot Nothing Then Return GridRangeInfo.Cells(lCovered.Top, lCovered.Left, lCovered.Bottom, lCovered.Right)
                Return GridRangeInfo.Cells(iRow, iCol, iRow, iCol)
            End If
            Return Nothing
        End Function

        ''' <summary>The range spanning iAnchor and iRange, of the anchor's kind, widened over the merges it cuts.</summary>
        Private Function Union(ByVal iAnchor As GridRangeInfo, ByVal iRange As GridRangeInfo) As GridRangeInfo
            Select Case iAnchor.RangeType
                Case GridRangeInfoType.Table
                    Return iAnchor
                Case GridRangeInfoType.Rows
                    Return GridRangeInfo.Rows(Math.Min(iAnchor.Top, Math.Max(1, iRange.Top)), Math.Max(iAnchor.Bottom, Math.Max(1, iRange.Bottom)))
                Case GridRangeInfoType.Cols
                    Return GridRangeInfo.Cols(Math.Min(iAnchor.Left, Math.Max(1, iRange.Left)), Math.Max(iAnchor.Right, Math.Max(1, iRange.Right)))
            End Select
            Dim lTop As Integer = Math.Max(1, Math.Min(iAnchor.Top, iRange.Top))
            Dim lLeft As Integer = Math.Max(1, Math.Min(iAnchor.Left, iRange.Left))
            Dim lBottom As Integer = Math.Max(iAnchor.Bottom, iRange.Bottom)
            Dim lRight As Integer = Math.Max(iAnchor.Right, iRange.Right)
            Dim lGrown As Boolean = True
            While lGrown
                lGrown = False
                For r As Integer = lTop To lBottom
                    For c As Integer = lLeft To lRight
                        Dim lCovered As GridRangeInfo = mModel.CoveredRanges.Find(r, c)
                        If lCovered Is Nothing Then Continue For
                        If lCovered.Top < lTop OrElse lCovered.Left < lLeft OrElse lCovered.Bottom > lBottom OrElse lCovered.Right > lRight Then
                            lTop = Math.Min(lTop, lCovered.Top)
                            lLeft = Math.Min(lLeft, lCovered.Left)
                            lBottom = Math.Max(lBottom, lCovered.Bottom)
                            lRight = Math.Max(lRight, lCovered.Right)
                            lGrown = True
                        End If
                    Next
                Next
            End While
            Return GridRangeInfo.Cells(lTop, lLeft, lBottom, lRight)
        End Function
#End Region

#Region "Clicks and keys in hosted controls"
        ''' <summary>Watches (iOn) or stops watching the mouse-downs of a hosted control and its children.</summary>
        Private Sub HookMouse(ByVal iControl As Control, ByVal iOn As Boolean)
            RemoveHandler iControl.MouseDown, AddressOf Hosted_MouseDown
            RemoveHandler iControl.ControlAdded, AddressOf Hosted_ControlAdded
            If iOn Then
                ' The grid takes a press before the control's own handlers, as the real grid does: its handler
                ' goes to the front of the control's MouseDown list (Mono and .NET name the event's key apart).
                Dim lFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
                Dim lKey As Object = If(GetType(Control).GetField("MouseDownEvent", lFlags), GetType(Control).GetField("EventMouseDown", lFlags)).GetValue(Nothing)
                Dim lEvents As EventHandlerList = CType(GetType(Component).GetProperty("Events", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(iControl, Nothing), EventHandlerList)
                Dim lOwn As [Delegate] = lEvents(lKey)
                lEvents.RemoveHandler(lKey, lOwn)
                AddHandler iControl.MouseDown, AddressOf Hosted_MouseDown
                lEvents.AddHandler(lKey, lOwn)
                AddHandler iControl.ControlAdded, AddressOf Hosted_ControlAdded
            End If
            For Each lChild As Control In iControl.Controls
                HookMouse(lChild, iOn)
            Next
        End Sub

        Private Sub Hosted_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
            HookMouse(e.Control, True)
        End Sub

        ''' <summary>
        ''' A click on a hosted control focuses and selects in the grid as a click on its cell would, before the control's
        ''' own handlers run (they may take the focus then); a plain click on the cell that alone is selected changes nothing.
        ''' </summary>
        Private Sub Hosted_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            If mAllowSelection = GridSelectionFlags.None Then Return
            Dim lPoint As Point = PointToClient(CType(sender, Control).PointToScreen(e.Location))
            Dim lPlainClick As Boolean = (ModifierKeys And (Keys.Control Or Keys.Shift)) = Keys.None
            Dim lRow, lCol As Integer
            Dim lRange As GridRangeInfo = If(PointToRowCol(lPoint, lRow, lCol), RangeAt(lRow, lCol), Nothing)
            Dim lOnlySelected As Boolean = lRange IsNot Nothing AndAlso mModel.Selections.Count = 1 AndAlso mModel.Selections.Ranges(0).Info = lRange.Info
            If Not (lPlainClick AndAlso lOnlySelected) Then OnMouseDown(New MouseEventArgs(e.Button, 1, lPoint.X, lPoint.Y, e.Delta))
            mSelecting = False
        End Sub

        ''' <summary>A key pressed in a hosted control goes first up to the form (the menu's shortcuts), then is raised as the grid's KeyDown; a key handled there goes no further.</summary>
        Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
            If MyBase.ProcessKeyPreview(m) Then Return True
            Return (m.Msg = &H100 OrElse m.Msg = &H104) AndAlso ProcessKeyEventArgs(m)
        End Function
#End Region

#Region "Resizing by the user"
        ''' <summary>Whether iPoint lies on the trailing edge of a column (iCols) or row in the headers; gives its index and start.</summary>
        Private Function ResizeHit(ByVal iPoint As Point, ByVal iCols As Boolean, ByRef oIndex As Integer, ByRef oStart As Integer) As Boolean
            oIndex = -1
            If iCols Then
                If ResizeColsBehavior = GridResizeCellsBehavior.None OrElse mModel.RowSize(0) = 0 Then Return False
                If iPoint.Y < RowTop(0) OrElse iPoint.Y >= RowTop(0) + mModel.RowSize(0) Then Return False
                For c As Integer = 0 To mModel.ColCount
                    Dim lEdge As Integer = ColLeft(c) + mModel.ColSize(c)
                    If Math.Abs(iPoint.X - lEdge) <= cResizeTolerance Then
                        oIndex = c
                        oStart = ColLeft(c)
                    End If
                Next
            Else
                If ResizeRowsBehavior = GridResizeCellsBehavior.None OrElse mModel.ColSize(0) = 0 Then Return False
                If iPoint.X < ColLeft(0) OrElse iPoint.X >= ColLeft(0) + mModel.ColSize(0) Then Return False
                For r As Integer = 0 To mModel.RowCount
                    If r > 0 AndAlso r < mTopRow Then Continue For
                    Dim lEdge As Integer = RowTop(r) + mModel.RowSize(r)
                    If Math.Abs(iPoint.Y - lEdge) <= cResizeTolerance Then
                        oIndex = r
                        oStart = RowTop(r)
                    End If
                Next
            End If
            Return oIndex >= 0
        End Function

        Private Function StartResize(ByVal iPoint As Point) As Boolean
            Dim lIndex, lStart As Integer
            If ResizeHit(iPoint, True, lIndex, lStart) Then
                mResizing = 1
                mResizePos = iPoint.X
            ElseIf ResizeHit(iPoint, False, lIndex, lStart) Then
                mResizing = 2
                mResizePos = iPoint.Y
            Else
                Return False
            End If
            mResizeIndex = lIndex
            mResizeStart = lStart
            Capture = True
            RaiseResizing(GridResizeCellsReason.MouseDown)
            Return True
        End Function

        ''' <summary>The rows or columns a resize applies to: the selected ones when the dragged one is selected.</summary>
        Private Function ResizeRange() As GridRangeInfo
            For Each lRange As GridRangeInfo In mModel.Selections.Ranges
                If lRange.IsTable Then Return lRange
                Dim lCells As Boolean = lRange.RangeType = GridRangeInfoType.Cells
                If mResizing = 1 AndAlso (lRange.RangeType = GridRangeInfoType.Cols OrElse (lCells AndAlso lRange.Top = 0)) AndAlso mResizeIndex >= Math.Max(1, lRange.Left) AndAlso mResizeIndex <= lRange.Right Then
                    Return GridRangeInfo.Cols(Math.Max(1, lRange.Left), lRange.Right)
                End If
                If mResizing = 2 AndAlso (lRange.RangeType = GridRangeInfoType.Rows OrElse (lCells AndAlso lRange.Left = 0)) AndAlso mResizeIndex >= Math.Max(1, lRange.Top) AndAlso mResizeIndex <= lRange.Bottom Then
                    Return GridRangeInfo.Rows(Math.Max(1, lRange.Top), lRange.Bottom)
                End If
            Next
            If mResizing = 1 Then Return GridRangeInfo.Cols(mResizeIndex, mResizeIndex)
            Return GridRangeInfo.Rows(mResizeIndex, mResizeIndex)
        End Function

        Private Function RaiseResizing(ByVal iReason As GridResizeCellsReason) As CancelEventArgs
            Dim lSize As Integer = mResizePos - mResizeStart
            If mResizing = 1 Then
                Dim lArgs As New GridResizingColumnsEventArgs(ResizeRange(), lSize, iReason)
                RaiseEvent ResizingColumns(Me, lArgs)
                Return lArgs
            End If
            Dim lRowArgs As New GridResizingRowsEventArgs(ResizeRange(), lSize, iReason)
            RaiseEvent ResizingRows(Me, lRowArgs)
            Return lRowArgs
        End Function

        ''' <summary>Ends a user resize: asks the handlers, then sets or hides the rows/columns and reports it.</summary>
        Private Sub EndResize()
            Capture = False
            Dim lSize As Integer = mResizePos - mResizeStart
            Dim lRange As GridRangeInfo = ResizeRange()
            Dim lCancel As Boolean = RaiseResizing(GridResizeCellsReason.MouseUp).Cancel
            Dim lCols As Boolean = mResizing = 1
            mResizing = 0
            Invalidate()
            If lCancel Then Return
            Dim lFrom, lTo As Integer
            If lRange.IsTable Then
                lFrom = 1
                lTo = If(lCols, mModel.ColCount, mModel.RowCount)
            Else
                lFrom = If(lCols, lRange.Left, lRange.Top)
                lTo = If(lCols, lRange.Right, lRange.Bottom)
            End If
            If lSize <= 0 Then
                Dim lHiding As New GridRowColHidingEventArgs(lFrom, lTo)
                If lCols Then RaiseEvent ColsHiding(Me, lHiding) Else RaiseEvent RowsHiding(Me, lHiding)
                If lHiding.Cancel Then Return
                BeginUpdate()
                For i As Integer = lFrom To lTo
                    If lCols Then mModel.Cols.Hidden(i) = True Else mModel.Rows.Hidden(i) = True
                Next
                EndUpdate()
                If lCols Then RaiseEvent ColsHidden(Me, New GridRowColHiddenEventArgs(lFrom, lTo)) Else RaiseEvent RowsHidden(Me, New GridRowColHiddenEventArgs(lFrom, lTo))
                Return
            End If
            BeginUpdate()
            For i As Integer = lFrom To lTo
                If lCols Then mModel.ColWidths(i) = lSize Else mModel.RowHeights(i) = lSize
            Next
            EndUpdate()
            If lCols Then RaiseEvent ColWidthsChanged(Me, New GridRowColSizeChangedEventArgs(lFrom, lTo)) Else RaiseEvent RowHeightsChanged(Me, New GridRowColSizeChangedEventArgs(lFrom, lTo))
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' The grid control with the model's members at hand: counts, sizes, cells by (row, column), merges.
    ''' </summary>
    Public Class GridControl
        Inherits GridControlBase

        Private mData As GridData
        Private mColWidthEntries As GridColWidthEntries
        Private mNumberedColHeaders As Boolean = True
        Private mNumberedRowHeaders As Boolean = True

        Public Sub New()
            mData = New GridData(Model)
            mColWidthEntries = New GridColWidthEntries(Model)
        End Sub

#Region "Model shortcuts"
        ''' <summary>Number of data rows (row 0 is the header row).</summary>
        Public Property RowCount() As Integer
            Get
                Return Model.RowCount
            End Get
            Set(ByVal value As Integer)
                Model.RowCount = value
            End Set
        End Property

        ''' <summary>Number of data columns (column 0 is the header column).</summary>
        Public Property ColCount() As Integer
            Get
                Return Model.ColCount
            End Get
            Set(ByVal value As Integer)
                Model.ColCount = value
            End Set
        End Property

        Public ReadOnly Property RowHeights() As GridModelRowColSizeIndexer
            Get
                Return Model.RowHeights
            End Get
        End Property

        Public ReadOnly Property ColWidths() As GridModelRowColSizeIndexer
            Get
                Return Model.ColWidths
            End Get
        End Property

        ''' <summary>Column widths as painted (0 for a hidden column).</summary>
        Public ReadOnly Property ColWidthEntries() As GridColWidthEntries
            Get
                Return mColWidthEntries
            End Get
        End Property

        Public ReadOnly Property CoveredRanges() As GridModelCoveredRanges
            Get
                Return Model.CoveredRanges
            End Get
        End Property

        Public ReadOnly Property Data() As GridData
            Get
                Return mData
            End Get
        End Property

        Public ReadOnly Property Properties() As GridProperties
            Get
                Return Model.Properties
            End Get
        End Property

        Public ReadOnly Property BaseStylesMap() As GridBaseStylesMap
            Get
                Return Model.BaseStylesMap
            End Get
        End Property

        ''' <summary>The style shared by the whole table.</summary>
        Public ReadOnly Property TableStyle() As GridStyleInfo
            Get
                Return Model.TableStyle
            End Get
        End Property

        ''' <summary>The style of cell (iRow, iCol); changes to it stick.</summary>
        Default Public ReadOnly Property Item(ByVal iRow As Integer, ByVal iCol As Integer) As GridStyleInfo
            Get
                Return Model.Cell(iRow, iCol)
            End Get
        End Property

        ''' <summary>Grid lines between cells.</summary>
        Public Property DefaultGridBorderStyle() As GridBorderStyle
            Get
                Return Model.Options.DefaultGridBorderStyle
            End Get
            Set(ByVal value As GridBorderStyle)
                Model.Options.DefaultGridBorderStyle = value
            End Set
        End Property

        ''' <summary>Sets the height of rows iFrom to iTo.</summary>
        Public Sub SetRowHeight(ByVal iFrom As Integer, ByVal iTo As Integer, ByVal iHeight As Integer)
            BeginUpdate()
            For i As Integer = iFrom To iTo
                Model.RowHeights(i) = iHeight
            Next
            EndUpdate()
        End Sub

        ''' <summary>Removes all cell contents (and styles).</summary>
        Public Sub Clear(ByVal iClearStyles As Boolean)
            Model.ClearCells()
        End Sub
#End Region

#Region "Headers and stored options"
        ''' <summary>Column headers read A, B, C, ... (else they are blank).</summary>
        Public Property NumberedColHeaders() As Boolean
            Get
                Return mNumberedColHeaders
            End Get
            Set(ByVal value As Boolean)
                mNumberedColHeaders = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Row headers read 1, 2, 3, ... (else they are blank).</summary>
        Public Property NumberedRowHeaders() As Boolean
            Get
                Return mNumberedRowHeaders
            End Get
            Set(ByVal value As Boolean)
                mNumberedRowHeaders = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Only stored: nothing in this stub reads ReadOnly or FloatCellsMode, so text never floats
        ''' into empty neighbouring cells as Syncfusion's float modes allow.
        ''' </summary>
        Public Property [ReadOnly]() As Boolean
        Public Property FloatCellsMode() As GridFloatCellsMode

        Protected Overrides Function HeaderText(ByVal iRow As Integer, ByVal iCol As Integer) As String
            If iRow = 0 AndAlso iCol > 0 AndAlso mNumberedColHeaders Then
                Dim lText As String = ""
                Dim lCol As Integer = iCol
                While lCol > 0
                    lText = ChrW(AscW("A"c) + (lCol - 1) Mod 26) & lText
                    lCol = (lCol - 1) \ 26
                End While
                Return lText
            End If
            If iCol = 0 AndAlso iRow > 0 AndAlso mNumberedRowHeaders Then Return CStr(iRow)
            Return ""
        End Function
#End Region

    End Class

End Namespace
