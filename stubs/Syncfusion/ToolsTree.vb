' Stand-in for the Syncfusion tree control (Syncfusion.Windows.Forms.Tools.TreeViewAdv, TreeNodeAdv and the drag highlight tracker), owner-drawn on WinForms.
Imports System.Drawing.Drawing2D
Imports System.Linq

Namespace Syncfusion.Windows.Forms.Tools

    ''' <summary>
    ''' What the children of a node are sorted by.
    ''' </summary>
    Public Enum TreeNodeAdvSortType
        Text
    End Enum

    ''' <summary>
    ''' Where a dragged object may be dropped relative to a node.
    ''' </summary>
    <Flags()> Public Enum TreeViewDropPositions
        None = 0
        AboveNode = 1
        BelowNode = 2
        OnNode = 4
    End Enum

    ''' <summary>
    ''' Style of a group of nodes; stored only.
    ''' </summary>
    Public Class TreeNodeAdvStyleInfo
        Public Property EnsureDefaultOptionedChild() As Boolean
        Public Property ThemesEnabled() As Boolean
    End Class

    ''' <summary>
    ''' A named node style; stored only.
    ''' </summary>
    Public Class StyleNamePair
        Public Sub New(ByVal iName As String, ByVal iStyle As TreeNodeAdvStyleInfo)
            Name = iName
            Style = iStyle
        End Sub

        Public Property Name() As String
        Public Property Style() As TreeNodeAdvStyleInfo
    End Class

    ''' <summary>
    ''' The named node styles of a tree.
    ''' </summary>
    Public Class StyleNamePairCollection
        Inherits List(Of StyleNamePair)
    End Class

    ''' <summary>
    ''' Arguments naming a node of the tree.
    ''' </summary>
    Public Class TreeViewAdvNodeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal iNode As TreeNodeAdv)
            Node = iNode
        End Sub

        Public Property Node() As TreeNodeAdv
    End Class

    Public Delegate Sub QueryAllowedPositionsEventHandler(ByVal sender As Object, ByVal e As QueryAllowedPositionsEventArgs)

    ''' <summary>
    ''' Asks which drop positions the node under a drag allows.
    ''' </summary>
    Public Class QueryAllowedPositionsEventArgs
        Inherits EventArgs

        Private mHighlightNode As TreeNodeAdv

        Public Sub New(ByVal iNode As TreeNodeAdv)
            mHighlightNode = iNode
            AllowedPositions = TreeViewDropPositions.AboveNode Or TreeViewDropPositions.BelowNode Or TreeViewDropPositions.OnNode
            ShowSelectionHighlight = True
        End Sub

        ''' <summary>
        ''' The node under the pointer.
        ''' </summary>
        Public ReadOnly Property HighlightNode() As TreeNodeAdv
            Get
                Return mHighlightNode
            End Get
        End Property

        Public Property AllowedPositions() As TreeViewDropPositions
        Public Property ShowSelectionHighlight() As Boolean
    End Class

    ''' <summary>
    ''' A node: text, tag, images, children; it may be built before it joins a tree.
    ''' </summary>
    Public Class TreeNodeAdv

#Region "Fields"
        Private mText As String = ""
        Private mNodes As TreeNodeAdvCollection
        Private mExpanded As Boolean
        Private mFont As Font
        Private mNoChildrenImgIndex As Integer = -1
        Private mOpenImgIndex As Integer = -1
        Private mClosedImgIndex As Integer = -1
        Friend mParent As TreeNodeAdv
        ''' <summary>Set on the root node of a tree only.</summary>
        Friend mTree As TreeViewAdv
#End Region

#Region "Constructors"
        Public Sub New()
            mNodes = New TreeNodeAdvCollection(Me)
            ShowPlusMinus = True
        End Sub

        Public Sub New(ByVal iText As String)
            Me.New()
            mText = If(iText, "")
        End Sub
#End Region

#Region "Properties"
        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Tag() As Object

        Public ReadOnly Property Nodes() As TreeNodeAdvCollection
            Get
                Return mNodes
            End Get
        End Property

        ''' <summary>
        ''' The node holding this one (a tree's Root for its top nodes).
        ''' </summary>
        Public ReadOnly Property Parent() As TreeNodeAdv
            Get
                Return mParent
            End Get
        End Property

        ''' <summary>
        ''' The tree this node is shown in, or Nothing.
        ''' </summary>
        Public ReadOnly Property TreeView() As TreeViewAdv
            Get
                Dim lNode As TreeNodeAdv = Me
                While lNode.mParent IsNot Nothing
                    lNode = lNode.mParent
                End While
                Return lNode.mTree
            End Get
        End Property

        Public Property Expanded() As Boolean
            Get
                Return mExpanded
            End Get
            Set(ByVal value As Boolean)
                If mExpanded = value Then Return
                mExpanded = value
                If value Then ExpandedOnce = True
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' The node's font; the tree's font (never Nothing) when none is set.
        ''' </summary>
        Public Property Font() As Font
            Get
                If mFont IsNot Nothing Then Return mFont
                Dim lTree As TreeViewAdv = TreeView
                If lTree IsNot Nothing Then Return lTree.Font
                Return Control.DefaultFont
            End Get
            Set(ByVal value As Font)
                mFont = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Image (in the tree's LeftImageList) of a node without children.
        ''' </summary>
        Public Property NoChildrenImgIndex() As Integer
            Get
                Return mNoChildrenImgIndex
            End Get
            Set(ByVal value As Integer)
                mNoChildrenImgIndex = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Image of an expanded node.
        ''' </summary>
        Public Property OpenImgIndex() As Integer
            Get
                Return mOpenImgIndex
            End Get
            Set(ByVal value As Integer)
                mOpenImgIndex = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Image of a collapsed node.
        ''' </summary>
        Public Property ClosedImgIndex() As Integer
            Get
                Return mClosedImgIndex
            End Get
            Set(ByVal value As Integer)
                mClosedImgIndex = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Order that Nodes.Sort() gives the children.
        ''' </summary>
        Public Property SortOrder() As SortOrder
        Public Property SortType() As TreeNodeAdvSortType
        Public Property ExpandedOnce() As Boolean
        Public Property Optioned() As Boolean
        Public Property ShowPlusMinus() As Boolean
#End Region

#Region "Methods"
        ''' <summary>
        ''' A deep copy of the node and its children, not in any tree.
        ''' </summary>
        Public Function Clone() As Object
            Dim lCopy As New TreeNodeAdv(mText)
            lCopy.Tag = Tag
            lCopy.mExpanded = mExpanded
            lCopy.mFont = mFont
            lCopy.mNoChildrenImgIndex = mNoChildrenImgIndex
            lCopy.mOpenImgIndex = mOpenImgIndex
            lCopy.mClosedImgIndex = mClosedImgIndex
            lCopy.SortOrder = SortOrder
            lCopy.SortType = SortType
            lCopy.ShowPlusMinus = ShowPlusMinus
            For Each lChild As TreeNodeAdv In mNodes
                lCopy.Nodes.Add(CType(lChild.Clone(), TreeNodeAdv))
            Next
            Return lCopy
        End Function

        ''' <summary>
        ''' Expands this node and all below it.
        ''' </summary>
        Public Sub ExpandAll()
            SetExpandedDeep(True)
            Changed()
        End Sub

        ''' <summary>
        ''' Collapses this node and all below it.
        ''' </summary>
        Public Sub CollapseAll()
            SetExpandedDeep(False)
            Changed()
        End Sub

        Private Sub SetExpandedDeep(ByVal iValue As Boolean)
            mExpanded = iValue
            For Each lChild As TreeNodeAdv In mNodes
                lChild.SetExpandedDeep(iValue)
            Next
        End Sub

        ''' <summary>
        ''' Sizes are measured at each paint; nothing to do.
        ''' </summary>
        Public Sub RecalculateAllDimensions()
            Changed()
        End Sub

        ''' <summary>
        ''' Tells the tree (if any) to lay out and paint again.
        ''' </summary>
        Friend Sub Changed()
            Dim lTree As TreeViewAdv = TreeView
            If lTree IsNot Nothing Then lTree.NodesChanged()
        End Sub

        Public Overrides Function ToString() As String
            Return mText
        End Function
#End Region

    End Class

    ''' <summary>
    ''' The children of a node.
    ''' </summary>
    Public Class TreeNodeAdvCollection
        Implements IEnumerable

        Private mOwner As TreeNodeAdv
        Private mList As New List(Of TreeNodeAdv)

        Friend Sub New(ByVal iOwner As TreeNodeAdv)
            mOwner = iOwner
        End Sub

        ''' <summary>
        ''' Appends iNode (taking it out of its former parent) and returns its index.
        ''' </summary>
        Public Function Add(ByVal iNode As TreeNodeAdv) As Integer
            If iNode.mParent IsNot Nothing Then iNode.mParent.Nodes.Remove(iNode)
            iNode.mParent = mOwner
            mList.Add(iNode)
            mOwner.Changed()
            Return mList.Count - 1
        End Function

        Public Sub AddRange(ByVal iNodes As TreeNodeAdv())
            For Each lNode As TreeNodeAdv In iNodes
                Add(lNode)
            Next
        End Sub

        Public Sub Remove(ByVal iNode As TreeNodeAdv)
            If mList.Remove(iNode) Then
                iNode.mParent = Nothing
                mOwner.Changed()
            End If
        End Sub

        Public Sub Clear()
            For Each lNode As TreeNodeAdv In mList
                lNode.mParent = Nothing
            Next
            mList.Clear()
            mOwner.Changed()
        End Sub

        ''' <summary>
        ''' Sorts the nodes by text in the owner's SortOrder (ascending unless Descending).
        ''' </summary>
        Public Sub Sort()
            Dim lSorted As List(Of TreeNodeAdv) = mList.OrderBy(Function(n) n.Text, StringComparer.CurrentCultureIgnoreCase).ToList()
            If mOwner.SortOrder = SortOrder.Descending Then lSorted.Reverse()
            mList = lSorted
            mOwner.Changed()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As TreeNodeAdv
            Get
                Return mList(iIndex)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' An owner-drawn tree: rows of expanded nodes with plus/minus boxes, images from
    ''' LeftImageList, selection by mouse and keys, ItemDrag on a drag from a node.
    ''' </summary>
    Public Class TreeViewAdv
        Inherits ScrollableControl
        Implements ISupportInitialize

#Region "Fields"
        Private mRoot As TreeNodeAdv
        Private mSelectedNode As TreeNodeAdv
        Private mRows As New List(Of TreeNodeAdv)
        Private mDepths As New List(Of Integer)
        Private mLayoutValid As Boolean
        Private mUpdateCount As Integer
        Private mLeftImageList As ImageList
        Private mIndent As Integer = 16
        Private mHelpTextControl As New Syncfusion.Windows.Forms.ToolTipAdv()
        Private mToolTipControl As New Syncfusion.Windows.Forms.ToolTipAdv()
        Private mToolTip As New ToolTip()
        Private mBaseStylePairs As New StyleNamePairCollection()
        Private mDragNode As TreeNodeAdv
        Private mDragStart As Point
        Private mDropNode As TreeNodeAdv
        Private mDropPosition As TreeViewDropPositions
#End Region

        ''' <summary>
        ''' Raised after the selected node changed.
        ''' </summary>
        Public Event AfterSelect As EventHandler

        ''' <summary>
        ''' Raised when the user starts dragging a node.
        ''' </summary>
        Public Event ItemDrag As ItemDragEventHandler

        Public Sub New()
            mRoot = New TreeNodeAdv("root")
            mRoot.mTree = Me
            mRoot.Expanded = True
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            AutoScroll = True
            AddHandler mToolTipControl.TextChanged, AddressOf ToolTipControl_TextChanged
        End Sub

#Region "Properties"
        ''' <summary>
        ''' The invisible node holding the top nodes.
        ''' </summary>
        Public ReadOnly Property Root() As TreeNodeAdv
            Get
                Return mRoot
            End Get
        End Property

        Public ReadOnly Property Nodes() As TreeNodeAdvCollection
            Get
                Return mRoot.Nodes
            End Get
        End Property

        ''' <summary>
        ''' The selected node of this tree, or Nothing; setting raises AfterSelect on a change.
        ''' </summary>
        Public Property SelectedNode() As TreeNodeAdv
            Get
                If mSelectedNode IsNot Nothing AndAlso mSelectedNode.TreeView IsNot Me Then mSelectedNode = Nothing
                Return mSelectedNode
            End Get
            Set(ByVal value As TreeNodeAdv)
                If value IsNot Nothing AndAlso value.TreeView IsNot Me Then value = Nothing
                If value Is SelectedNode Then Return
                mSelectedNode = value
                If value IsNot Nothing Then EnsureVisible(value)
                Invalidate()
                RaiseEvent AfterSelect(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Images of the nodes.
        ''' </summary>
        Public Property LeftImageList() As ImageList
            Get
                Return mLeftImageList
            End Get
            Set(ByVal value As ImageList)
                mLeftImageList = value
                NodesChanged()
            End Set
        End Property

        Public Property Indent() As Integer
            Get
                Return mIndent
            End Get
            Set(ByVal value As Integer)
                mIndent = value
                NodesChanged()
            End Set
        End Property

        ''' <summary>
        ''' Its Text is shown as the tree's tooltip.
        ''' </summary>
        Public ReadOnly Property ToolTipControl() As Syncfusion.Windows.Forms.ToolTipAdv
            Get
                Return mToolTipControl
            End Get
        End Property

        Public ReadOnly Property HelpTextControl() As Syncfusion.Windows.Forms.ToolTipAdv
            Get
                Return mHelpTextControl
            End Get
        End Property

        Public ReadOnly Property BaseStylePairs() As StyleNamePairCollection
            Get
                Return mBaseStylePairs
            End Get
        End Property

        ''' <summary>
        ''' Background brush (BackColor when Nothing).
        ''' </summary>
        Public Property BackgroundColor() As Syncfusion.Drawing.BrushInfo
        Public Property BorderColor() As Color
        Public Property HideSelection() As Boolean
        Public Property StateImageList() As ImageList
        Public Property HorizontalThumbTrack() As Boolean
        Public Property VerticalThumbTrack() As Boolean
        Public Property KeepDottedSelection() As Boolean
        Public Property KeepDragCapturePoint() As Boolean
        Public Property LineStyle() As DashStyle
        Public Property PathSeparator() As String = "\"
        Public Property ShowLines() As Boolean = True
        Public Property SmartSizeBox() As Boolean
        Public Property ThemesEnabled() As Boolean
        Public Property VScrollPos() As Integer
#End Region

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            NodesChanged()
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Holds painting until the matching EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
            mUpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            If mUpdateCount > 0 Then mUpdateCount -= 1
            If mUpdateCount = 0 Then NodesChanged()
        End Sub

        Public Sub ExpandAll()
            mRoot.ExpandAll()
        End Sub

        ''' <summary>
        ''' The node in the row at iPoint (client coordinates), or Nothing.
        ''' </summary>
        Public Function GetNodeAtPoint(ByVal iPoint As Point) As TreeNodeAdv
            Dim lRow As Integer = RowAt(iPoint.Y)
            If lRow < 0 Then Return Nothing
            Return mRows(lRow)
        End Function

        Public Function GetNodeAtPoint(ByVal iX As Integer, ByVal iY As Integer) As TreeNodeAdv
            Return GetNodeAtPoint(New Point(iX, iY))
        End Function

        Public Function PointToNode(ByVal iPoint As Point) As TreeNodeAdv
            Return GetNodeAtPoint(iPoint)
        End Function

        ''' <summary>
        ''' The row of iNode in client coordinates (empty if the node is not shown).
        ''' </summary>
        Friend Function GetNodeBounds(ByVal iNode As TreeNodeAdv) As Rectangle
            EnsureLayout()
            Dim lRow As Integer = mRows.IndexOf(iNode)
            If lRow < 0 Then Return Rectangle.Empty
            Return New Rectangle(0, lRow * RowHeight + AutoScrollPosition.Y, Math.Max(ClientSize.Width, AutoScrollMinSize.Width), RowHeight)
        End Function

        ''' <summary>
        ''' Marks iNode as the drop target at iPosition (Nothing: no mark).
        ''' </summary>
        Friend Sub SetDropHighlight(ByVal iNode As TreeNodeAdv, ByVal iPosition As TreeViewDropPositions)
            If iNode Is mDropNode AndAlso iPosition = mDropPosition Then Return
            mDropNode = iNode
            mDropPosition = iPosition
            Invalidate()
        End Sub

        ''' <summary>
        ''' The node model changed: lay out and paint again.
        ''' </summary>
        Friend Sub NodesChanged()
            mLayoutValid = False
            If mUpdateCount = 0 Then Invalidate()
        End Sub

        Private ReadOnly Property RowHeight() As Integer
            Get
                Dim lHeight As Integer = Font.Height
                If mLeftImageList IsNot Nothing Then lHeight = Math.Max(lHeight, mLeftImageList.ImageSize.Height)
                Return lHeight + 4
            End Get
        End Property

        ''' <summary>
        ''' Lists the shown rows and sizes the scroll area.
        ''' </summary>
        Private Sub EnsureLayout()
            If mLayoutValid Then Return
            mLayoutValid = True
            mRows.Clear()
            mDepths.Clear()
            AddRows(mRoot, 0)
            Dim lWidth As Integer = 0
            For lRow As Integer = 0 To mRows.Count - 1
                Dim lRight As Integer = TextLeft(lRow) + TextRenderer.MeasureText(mRows(lRow).Text, mRows(lRow).Font).Width + 4
                lWidth = Math.Max(lWidth, lRight)
            Next
            AutoScrollMinSize = New Size(lWidth, mRows.Count * RowHeight)
        End Sub

        Private Sub AddRows(ByVal iNode As TreeNodeAdv, ByVal iDepth As Integer)
            For Each lChild As TreeNodeAdv In iNode.Nodes
                mRows.Add(lChild)
                mDepths.Add(iDepth)
                If lChild.Expanded Then AddRows(lChild, iDepth + 1)
            Next
        End Sub

        ''' <summary>
        ''' The row at client height iY, or -1.
        ''' </summary>
        Private Function RowAt(ByVal iY As Integer) As Integer
            EnsureLayout()
            Dim lY As Integer = iY - AutoScrollPosition.Y
            If lY < 0 Then Return -1
            Dim lRow As Integer = lY \ RowHeight
            If lRow >= mRows.Count Then Return -1
            Return lRow
        End Function

        ''' <summary>
        ''' Left edge of the plus/minus box of a row (in scrolled coordinates).
        ''' </summary>
        Private Function BoxLeft(ByVal iRow As Integer) As Integer
            Return 4 + mDepths(iRow) * mIndent
        End Function

        Private Function TextLeft(ByVal iRow As Integer) As Integer
            Dim lLeft As Integer = BoxLeft(iRow) + 14
            If mLeftImageList IsNot Nothing Then lLeft += mLeftImageList.ImageSize.Width + 2
            Return lLeft
        End Function

        ''' <summary>
        ''' The image index for iNode's state.
        ''' </summary>
        Private Function ImageIndexOf(ByVal iNode As TreeNodeAdv) As Integer
            If iNode.Nodes.Count = 0 AndAlso iNode.NoChildrenImgIndex >= 0 Then Return iNode.NoChildrenImgIndex
            If iNode.Expanded AndAlso iNode.OpenImgIndex >= 0 Then Return iNode.OpenImgIndex
            If iNode.ClosedImgIndex >= 0 Then Return iNode.ClosedImgIndex
            Return iNode.NoChildrenImgIndex
        End Function

        ''' <summary>
        ''' Expands the parents of iNode and scrolls its row into view.
        ''' </summary>
        Private Sub EnsureVisible(ByVal iNode As TreeNodeAdv)
            Dim lParent As TreeNodeAdv = iNode.Parent
            While lParent IsNot Nothing AndAlso lParent IsNot mRoot
                lParent.Expanded = True
                lParent = lParent.Parent
            End While
            EnsureLayout()
            Dim lRow As Integer = mRows.IndexOf(iNode)
            If lRow < 0 Then Return
            Dim lTop As Integer = lRow * RowHeight
            Dim lScroll As Integer = -AutoScrollPosition.Y
            If lTop < lScroll Then
                AutoScrollPosition = New Point(-AutoScrollPosition.X, lTop)
            ElseIf lTop + RowHeight > lScroll + ClientSize.Height Then
                AutoScrollPosition = New Point(-AutoScrollPosition.X, lTop + RowHeight - ClientSize.Height)
            End If
        End Sub

        Private Sub ToolTipControl_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            mToolTip.SetToolTip(Me, mToolTipControl.Text)
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            EnsureLayout()
            Dim lGraphics As Graphics = e.Graphics
            If BackgroundColor IsNot Nothing AndAlso Not BackgroundColor.IsEmpty Then BackgroundColor.FillRectangle(lGraphics, ClientRectangle)
            Dim lHeight As Integer = RowHeight
            Dim lOffset As Point = AutoScrollPosition
            Dim lFirst As Integer = Math.Max(0, -lOffset.Y \ lHeight)
            For lRow As Integer = lFirst To mRows.Count - 1
                Dim lTop As Integer = lRow * lHeight + lOffset.Y
                If lTop > ClientSize.Height Then Exit For
                PaintRow(lGraphics, lRow, lTop, lOffset.X, lHeight)
            Next
            If BorderColor <> Color.Empty AndAlso BorderColor <> Color.Transparent Then ControlPaint.DrawBorder(lGraphics, ClientRectangle, BorderColor, ButtonBorderStyle.Solid)
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintRow(ByVal iGraphics As Graphics, ByVal iRow As Integer, ByVal iTop As Integer, ByVal iX As Integer, ByVal iHeight As Integer)
            Dim lNode As TreeNodeAdv = mRows(iRow)
            Dim lBox As Integer = BoxLeft(iRow) + iX
            If lNode.Nodes.Count > 0 AndAlso lNode.ShowPlusMinus Then
                Dim lRect As New Rectangle(lBox, iTop + (iHeight - 9) \ 2, 8, 8)
                iGraphics.FillRectangle(SystemBrushes.Window, lRect)
                iGraphics.DrawRectangle(SystemPens.ControlDark, lRect)
                iGraphics.DrawLine(SystemPens.ControlText, lRect.Left + 2, lRect.Top + 4, lRect.Right - 2, lRect.Top + 4)
                If Not lNode.Expanded Then iGraphics.DrawLine(SystemPens.ControlText, lRect.Left + 4, lRect.Top + 2, lRect.Left + 4, lRect.Bottom - 2)
            End If
            If mLeftImageList IsNot Nothing Then
                Dim lIndex As Integer = ImageIndexOf(lNode)
                If lIndex >= 0 AndAlso lIndex < mLeftImageList.Images.Count Then
                    mLeftImageList.Draw(iGraphics, lBox + 14, iTop + (iHeight - mLeftImageList.ImageSize.Height) \ 2, lIndex)
                End If
            End If
            Dim lFont As Font = lNode.Font
            Dim lTextLeft As Integer = TextLeft(iRow) + iX
            Dim lTextSize As Size = TextRenderer.MeasureText(iGraphics, lNode.Text, lFont)
            Dim lTextRect As New Rectangle(lTextLeft, iTop + 1, lTextSize.Width + 4, iHeight - 2)
            Dim lColor As Color = ForeColor
            Dim lHighlight As Boolean = lNode Is mDropNode AndAlso mDropPosition = TreeViewDropPositions.OnNode
            If lNode Is mSelectedNode AndAlso (Focused OrElse Not HideSelection) OrElse lHighlight Then
                iGraphics.FillRectangle(If(Focused OrElse lHighlight, SystemBrushes.Highlight, SystemBrushes.ControlLight), lTextRect)
                If Focused OrElse lHighlight Then lColor = SystemColors.HighlightText
            End If
            TextRenderer.DrawText(iGraphics, lNode.Text, lFont, lTextRect, lColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
            If lNode Is mDropNode AndAlso mDropPosition <> TreeViewDropPositions.OnNode AndAlso mDropPosition <> TreeViewDropPositions.None Then
                Dim lY As Integer = If(mDropPosition = TreeViewDropPositions.AboveNode, iTop, iTop + iHeight - 1)
                Using lPen As New Pen(SystemColors.Highlight, 2)
                    iGraphics.DrawLine(lPen, lTextLeft, lY, lTextRect.Right + 20, lY)
                End Using
            End If
        End Sub
#End Region

#Region "Input"
        ''' <summary>
        ''' Selects the node under the pointer, or toggles the node whose plus/minus box is hit
        ''' (after the MouseDown handlers, which may rebuild the nodes: the node is the one that
        ''' was under the pointer when pressed).
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If Not Focused Then Focus()
            mDragNode = Nothing
            Dim lNode As TreeNodeAdv = BoxNodeAt(e)
            If lNode Is Nothing Then
                lNode = GetNodeAtPoint(e.Location)
                MyBase.OnMouseDown(e)
                If lNode IsNot Nothing Then SelectedNode = lNode
                If lNode IsNot Nothing AndAlso e.Button = MouseButtons.Left Then
                    mDragNode = lNode
                    mDragStart = e.Location
                End If
                Return
            End If
            MyBase.OnMouseDown(e)
            lNode = BoxNodeAt(e)
            If lNode IsNot Nothing Then lNode.Expanded = Not lNode.Expanded
        End Sub

        ''' <summary>
        ''' The node whose plus/minus box a left click at e hits, or Nothing.
        ''' </summary>
        Private Function BoxNodeAt(ByVal e As MouseEventArgs) As TreeNodeAdv
            Dim lRow As Integer = RowAt(e.Y)
            If lRow < 0 OrElse e.Button <> MouseButtons.Left OrElse mRows(lRow).Nodes.Count = 0 Then Return Nothing
            Dim lX As Integer = e.X - AutoScrollPosition.X
            If lX < BoxLeft(lRow) - 2 OrElse lX >= BoxLeft(lRow) + 11 Then Return Nothing
            Return mRows(lRow)
        End Function

        ''' <summary>
        ''' Raises ItemDrag once the pointer leaves the drag rectangle with the button held.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If mDragNode Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim lSize As Size = SystemInformation.DragSize
            If Math.Abs(e.X - mDragStart.X) > lSize.Width \ 2 OrElse Math.Abs(e.Y - mDragStart.Y) > lSize.Height \ 2 Then
                Dim lNode As TreeNodeAdv = mDragNode
                mDragNode = Nothing
                RaiseEvent ItemDrag(Me, New ItemDragEventArgs(MouseButtons.Left, lNode))
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            mDragNode = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            Dim lNode As TreeNodeAdv = GetNodeAtPoint(e.Location)
            If lNode IsNot Nothing AndAlso lNode.Nodes.Count > 0 Then lNode.Expanded = Not lNode.Expanded
            MyBase.OnMouseDoubleClick(e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal iKeyData As Keys) As Boolean
            Select Case iKeyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(iKeyData)
        End Function

        ''' <summary>
        ''' Arrow keys move the selection and expand or collapse.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            EnsureLayout()
            If mRows.Count = 0 Then Return
            Dim lNode As TreeNodeAdv = SelectedNode
            Dim lRow As Integer = If(lNode Is Nothing, -1, mRows.IndexOf(lNode))
            Select Case e.KeyCode
                Case Keys.Up
                    SelectedNode = mRows(Math.Max(0, lRow - 1))
                Case Keys.Down
                    SelectedNode = mRows(Math.Min(mRows.Count - 1, lRow + 1))
                Case Keys.Home
                    SelectedNode = mRows(0)
                Case Keys.End
                    SelectedNode = mRows(mRows.Count - 1)
                Case Keys.Right
                    If lNode IsNot Nothing AndAlso lNode.Nodes.Count > 0 Then lNode.Expanded = True
                Case Keys.Left
                    If lNode Is Nothing Then Return
                    If lNode.Expanded AndAlso lNode.Nodes.Count > 0 Then
                        lNode.Expanded = False
                    ElseIf lNode.Parent IsNot Nothing AndAlso lNode.Parent IsNot mRoot Then
                        SelectedNode = lNode.Parent
                    End If
                Case Else
                    Return
            End Select
            e.Handled = True
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            NodesChanged()
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Follows a drag over a tree: asks which positions the node under the pointer allows, works
    ''' out the drop position, marks it and sets the drag effect.
    ''' </summary>
    Public Class TreeViewAdvDragHighlightTracker

        Private mTree As TreeViewAdv
        Private mDropPosition As TreeViewDropPositions = TreeViewDropPositions.None

        ''' <summary>
        ''' Raised for the node under the pointer during a drag.
        ''' </summary>
        Public Event QueryAllowedPositionsForNode As QueryAllowedPositionsEventHandler

        Public Sub New(ByVal iTree As TreeViewAdv)
            mTree = iTree
            AddHandler iTree.DragOver, AddressOf Tree_DragOver
            AddHandler iTree.DragLeave, AddressOf Tree_DragEnd
            AddHandler iTree.DragDrop, AddressOf Tree_DragEnd
        End Sub

        ''' <summary>
        ''' Where the last drag over the tree would drop.
        ''' </summary>
        Public ReadOnly Property DropPosition() As TreeViewDropPositions
            Get
                Return mDropPosition
            End Get
        End Property

        Private Sub Tree_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
            Dim lPoint As Point = mTree.PointToClient(New Point(e.X, e.Y))
            Dim lNode As TreeNodeAdv = mTree.GetNodeAtPoint(lPoint)
            mDropPosition = TreeViewDropPositions.None
            Dim lShow As Boolean = False
            If lNode IsNot Nothing Then
                Dim lArgs As New QueryAllowedPositionsEventArgs(lNode)
                Try
                    RaiseEvent QueryAllowedPositionsForNode(mTree, lArgs)
                Catch ex As Exception
                    lArgs.AllowedPositions = TreeViewDropPositions.None
                End Try
                Dim lBounds As Rectangle = mTree.GetNodeBounds(lNode)
                mDropPosition = ChoosePosition(lArgs.AllowedPositions, lPoint.Y - lBounds.Top, lBounds.Height)
                lShow = lArgs.ShowSelectionHighlight
            End If
            If mDropPosition = TreeViewDropPositions.None Then
                e.Effect = DragDropEffects.None
                mTree.SetDropHighlight(Nothing, TreeViewDropPositions.None)
            Else
                If (e.AllowedEffect And DragDropEffects.Move) <> 0 Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = e.AllowedEffect And (DragDropEffects.Copy Or DragDropEffects.Link)
                End If
                mTree.SetDropHighlight(If(lShow, lNode, Nothing), mDropPosition)
            End If
        End Sub

        ''' <summary>
        ''' The allowed position nearest to height iY in a row of height iHeight: the upper quarter
        ''' means above, the lower quarter below, the middle on the node.
        ''' </summary>
        Private Function ChoosePosition(ByVal iAllowed As TreeViewDropPositions, ByVal iY As Integer, ByVal iHeight As Integer) As TreeViewDropPositions
            Dim lWanted As TreeViewDropPositions = TreeViewDropPositions.OnNode
            If iY < iHeight \ 4 Then
                lWanted = TreeViewDropPositions.AboveNode
            ElseIf iY >= iHeight - iHeight \ 4 Then
                lWanted = TreeViewDropPositions.BelowNode
            End If
            If (iAllowed And lWanted) <> 0 Then Return lWanted
            If (iAllowed And TreeViewDropPositions.OnNode) <> 0 Then Return TreeViewDropPositions.OnNode
            Dim lUpper As Boolean = iY < iHeight \ 2
            If lUpper AndAlso (iAllowed And TreeViewDropPositions.AboveNode) <> 0 Then Return TreeViewDropPositions.AboveNode
            If (iAllowed And TreeViewDropPositions.BelowNode) <> 0 Then Return TreeViewDropPositions.BelowNode
            If (iAllowed And TreeViewDropPositions.AboveNode) <> 0 Then Return TreeViewDropPositions.AboveNode
            Return TreeViewDropPositions.None
        End Function

        Private Sub Tree_DragEnd(ByVal sender As Object, ByVal e As EventArgs)
            mTree.SetDropHighlight(Nothing, TreeViewDropPositions.None)
        End Sub
    End Class

End Namespace
