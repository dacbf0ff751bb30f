' Wraps the InternalTreeView control, forwards its selection, drag and context-menu events, and
' handles drag and drop of formats and cell components between nodes. Starting a drag stores the
' node's tag in the shared RDReportCommon.DragObject and DragSource. The highlight tracker's
' QueryAllowedPositionsForNode handler reads that same DragObject to choose which drop positions
' to show. DragDrop then applies the format or inserts the component into the target cell, and
' clears DragObject. The last selected node is cached in pSelectedNode for the expand-all and
' collapse commands.
Imports Syncfusion.Windows.Forms.Tools
Public Class RDTreeEnhanced

    ''' <summary>
    ''' Hosts subscribe to these instead of reaching into InternalTreeView;
    ''' NodeChangedBeforeContextmenu carries the node about to show its context menu.
    ''' </summary>
    Public Event AfterSelect(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
    Public Event AfterExpand(ByVal sender As Object, ByVal e As TreeViewAdvNodeEventArgs)
    Public Event AfterCollapse(ByVal sender As Object, ByVal e As TreeViewAdvNodeEventArgs)
    Public Event NodeChangedBeforeContextmenu(ByVal iNode As TreeNodeAdv)

    ''' <summary>
    ''' Created in the constructor; its DropPosition is read in DragDrop to decide where a dropped
    ''' component goes.
    ''' </summary>
    Dim treeViewDragHighlightTracker As TreeViewAdvDragHighlightTracker = Nothing

    ''' <summary>
    ''' Set only by the AfterSelect handler; while it is Nothing the expand and collapse commands
    ''' act on the tree as a whole.
    ''' </summary>
    Private pSelectedNode As TreeNodeAdv

    ''' <summary>
    ''' InitializeComponent must run first, because the tracker is attached to InternalTreeView,
    ''' which it creates.
    ''' </summary>
    Sub New()

        InitializeComponent()

        ' Initializes the tracker with the TreeViewAdv control
        treeViewDragHighlightTracker = New TreeViewAdvDragHighlightTracker(Me.InternalTreeView)

        ' Hooks the QueryAllowedPositionsForNode event to the treeview
        AddHandler treeViewDragHighlightTracker.QueryAllowedPositionsForNode, AddressOf TreeDragDrop_QueryAllowedPositionsForNode

    End Sub

    ''' <summary>
    ''' Pair BeginUpdate with EndUpdate around bulk node changes so the inner tree redraws once at
    ''' the end.
    ''' </summary>
    Public Sub BeginUpdate()
        InternalTreeView.BeginUpdate()
    End Sub

    Public Sub EndUpdate()
        InternalTreeView.EndUpdate()
    End Sub

    Public Property StateImageList() As System.Windows.Forms.ImageList
        Get
            Return Me.InternalTreeView.StateImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            Me.InternalTreeView.StateImageList = Value
        End Set
    End Property


    Public Property LeftImageList() As System.Windows.Forms.ImageList
        Get
            Return Me.InternalTreeView.LeftImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            Me.InternalTreeView.LeftImageList = Value
        End Set
    End Property

    Public ReadOnly Property Nodes() As TreeNodeAdvCollection
        Get
            Return Me.InternalTreeView.Nodes

        End Get
    End Property

    ''' <summary>
    ''' Any exception from the inner assignment is swallowed, so a rejected node leaves the previous
    ''' selection in place without notice.
    ''' </summary>
    Public Property SelectedNode() As TreeNodeAdv
        Get
            Return Me.InternalTreeView.SelectedNode
        End Get
        Set(ByVal Value As TreeNodeAdv)
            Try
                Me.InternalTreeView.SelectedNode = Value
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Expands the cached node's subtree, or every node when no selection has been cached yet.
    ''' </summary>
    Private Sub cmdExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If pSelectedNode Is Nothing Then
            Me.InternalTreeView.ExpandAll()
        Else
            pSelectedNode.ExpandAll()
        End If
    End Sub

    ''' <summary>
    ''' With no cached node, only the first root's subtree is collapsed; the count check keeps an
    ''' empty tree from throwing.
    ''' </summary>
    Private Sub cmdColpase_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If pSelectedNode Is Nothing Then
            If Me.InternalTreeView.Nodes.Count > 0 Then Me.InternalTreeView.Nodes(0).CollapseAll()
        Else
            pSelectedNode.CollapseAll()
        End If
    End Sub

    Public ReadOnly Property HelptextControl() As Syncfusion.Windows.Forms.ToolTipAdv
        Get
            Return Me.InternalTreeView.HelpTextControl
        End Get
    End Property

    Public ReadOnly Property ToolTipControl() As Syncfusion.Windows.Forms.ToolTipAdv
        Get
            Return Me.InternalTreeView.ToolTipControl
        End Get
    End Property

    ''' <summary>
    ''' Re-entrancy guard: true while AfterSelect subscribers run, so a subscriber that changes the
    ''' selection does not trigger a nested raise.
    ''' </summary>
    Private mAfterSelectExecuting As Boolean = False

    Private Sub InternalTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles InternalTreeView.AfterSelect
        If mAfterSelectExecuting Then
            Return
        End If
        mAfterSelectExecuting = True
        ' Cached before raising, so subscribers and the expand/collapse commands already see the
        ' new node.
        pSelectedNode = Me.InternalTreeView.SelectedNode


        RaiseEvent AfterSelect(sender, e)
        mAfterSelectExecuting = False
    End Sub

    Private Sub InternalTreeView_AfterExpand(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs)
        RaiseEvent AfterExpand(sender, e)
    End Sub


    Private Sub InternalTreeView_AfterCollapse(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs)
        RaiseEvent AfterCollapse(sender, e)
    End Sub

    ''' <summary>
    ''' A drag starts only for a selected node whose tag is neither Nothing nor a String. A tag that
    ''' is not an IRD_DragableObject makes the cast throw, and the exception is logged.
    ''' </summary>
    Private Sub InternalTreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles InternalTreeView.ItemDrag
        Try
            If Me.InternalTreeView.SelectedNode Is Nothing Then Exit Sub
            If Me.InternalTreeView.SelectedNode.Tag Is Nothing Then Exit Sub
            If TypeOf (Me.InternalTreeView.SelectedNode.Tag) Is String Then Exit Sub

            ' Shared state read by TreeDragDrop_QueryAllowedPositionsForNode while the drag is in
            ' progress.
            RDReportCommon.DragObject = CType(Me.InternalTreeView.SelectedNode.Tag, IRD_DragableObject)
            RDReportCommon.DragSource = RDReportCommon.eDragSource.GroupLevelTree

            ' DoDragDrop blocks until the drop completes or is cancelled, so the ItemDrag event
            ' below is raised only after the drag has ended.
            Me.InternalTreeView.DoDragDrop(CType(Me.InternalTreeView.SelectedNode.Tag, Object), DragDropEffects.Move)
            RaiseEvent ItemDrag(sender, e)
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The drop point arrives in screen coordinates and is converted to client coordinates to find
    ''' the target node.
    ''' </summary>
    Private Sub InternalTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InternalTreeView.DragDrop
        Try
            Dim hNode As TreeNodeAdv = Nothing
            hNode = Me.InternalTreeView.GetNodeAtPoint(Me.InternalTreeView.PointToClient(New Point(e.X, e.Y)))
            Dim hDraggableObject As IRD_DragableObject
            ' Reads the payload under the first format the data object advertises, which is
            ' whatever type DoDragDrop was given.
            hDraggableObject = e.Data.GetData(CStr(e.Data.GetFormats.GetValue(0)), False)
            ' A dropped format replaces the target element's Format and forces a full buffer
            ' redraw.
            If TypeOf hDraggableObject Is RDFormat Then
                Dim hDragFormat As RDFormat = e.Data.GetData(GetType(RDFormat))
                CType(hNode.Tag, IRD_Element).Format = hDragFormat
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RDBufferChangedFull, Nothing, Nothing)
            ElseIf TypeOf hDraggableObject Is RDbElement Then
                Select Case treeViewDragHighlightTracker.DropPosition
                    Case TreeViewDropPositions.OnNode, TreeViewDropPositions.AboveNode
                        If TypeOf hNode.Tag Is RDCell Then
                            CType(hDraggableObject.GetObject, RDCellComponent).PositionInCollection = CType(hNode.Tag, RDCell).PositionInCollection
                            CType(hNode.Tag, RDCell).Components.InsertAt(hDraggableObject.GetObject, CType(hDraggableObject.GetObject, RDCellComponent).PositionInCollection)
                            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RDBufferChangedAndContent, hDraggableObject.GetObject, Nothing)
                        ElseIf TypeOf hNode.Tag Is RDCellComponent Then
                            CType(hNode.Tag, RDCell).Components.InsertAt(hDraggableObject.GetObject, CType(hNode.Tag, RDCellComponent).PositionInCollection + 1)
                            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RDBufferChangedAndContent, hDraggableObject.GetObject, Nothing)
                        End If

                    Case TreeViewDropPositions.BelowNode
                        If TypeOf hNode.Tag Is RDCell Then
                            CType(hDraggableObject.GetObject, RDCellComponent).PositionInCollection = CType(hNode.Tag, RDCell).PositionInCollection
                            CType(hNode.Tag, RDCell).Components.InsertAt(hDraggableObject.GetObject, CType(hDraggableObject.GetObject, RDCellComponent).PositionInCollection)
                            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RDBufferChangedAndContent, hDraggableObject.GetObject, Nothing)
                        ElseIf TypeOf hNode.Tag Is RDCellComponent Then
                            CType(hNode.Tag, RDCell).Components.InsertAt(hDraggableObject.GetObject, CType(hNode.Tag, RDCellComponent).PositionInCollection + 1)
                            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RDBufferChangedAndContent, hDraggableObject.GetObject, Nothing)
                        End If
                    ' Any other drop position is reported through Debug.Fail and nothing is
                    ' inserted.
                    Case Else
                        com.sap.bi.et.common.appl.Log.Debug.Fail("Case Else", "")
                End Select
            End If
            ' Cleared so later highlight queries do not see a finished drag's object.
            RDReportCommon.DragObject = Nothing

        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Formats may only be dropped onto a node. Components may be dropped onto a cell, or above or
    ''' below another component, and nowhere else. For any other drag object, the event arguments
    ''' are left untouched.
    ''' </summary>
    Private Sub TreeDragDrop_QueryAllowedPositionsForNode(ByVal sender As Object, ByVal e As QueryAllowedPositionsEventArgs)
        If TypeOf RDReportCommon.DragObject.GetObject Is RDbFormat Then

            e.ShowSelectionHighlight = True

            e.AllowedPositions = TreeViewDropPositions.OnNode

        ElseIf TypeOf RDReportCommon.DragObject.GetObject Is RDCellComponent Then
            e.ShowSelectionHighlight = True
            'if it's a cell    
            If TypeOf e.HighlightNode.Tag Is RDCell Then
                e.AllowedPositions = TreeViewDropPositions.OnNode
                'if it's a component
            ElseIf TypeOf e.HighlightNode.Tag Is RDCellComponent Then
                '' only for another components allow drop before or after
                e.AllowedPositions = TreeViewDropPositions.AboveNode Or TreeViewDropPositions.BelowNode

            Else
                e.AllowedPositions = TreeViewDropPositions.None
            End If

        End If
    End Sub

    Private Sub InternalTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InternalTreeView.DragOver
        Try

            ' Set to None on every drag-over pass.
            e.Effect = DragDropEffects.None

        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for a cell or component target whose Level is at least the component's;
    ''' for example, a level-2 component over a level-1 cell gives False.
    ''' </summary>
    Private Function CanDropFieldonNode(ByVal iComp As RDCellComponent, ByVal irdObject As IRD_Element) As Boolean
        If TypeOf irdObject Is RDCell _
            Or TypeOf irdObject Is RDCellComponent Then

            If CType(iComp, RDCellComponent).Level > irdObject.Level Then Return False
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub InternalTreeView_NodeChangedBeforeContextmenu(ByVal iNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv) Handles InternalTreeView.NodeChangedBeforeContextmenu
        RaiseEvent NodeChangedBeforeContextmenu(iNode)
    End Sub

    ''' <summary>
    ''' Selecting the node under the pointer on any mouse press makes the context menu act on the
    ''' clicked node rather than the previous selection.
    ''' </summary>
    Private Sub InternalTreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InternalTreeView.MouseDown
        'select the node to which the contextmenu belongs
        Me.InternalTreeView.SelectedNode = Me.InternalTreeView.GetNodeAtPoint(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' This and the next two functions hand text renderings and coordinate lookup straight to the
    ''' inner tree.
    ''' </summary>
    Public Function TreeToString() As String
        Return Me.InternalTreeView.TreeToString
    End Function

    Public Function ContextMenuToString() As String
        Return Me.InternalTreeView.ContextMenuToString
    End Function

    Public Function GetElementForTreeCoordinates(ByVal lCoordinates() As String) As Object
        Return Me.InternalTreeView.GetElementForTreeCoordinates(lCoordinates)
    End Function

End Class
