Imports System.Linq
Imports System.Reflection
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools

''' <summary>
''' Drag and drop jobs in the designer's window.
''' </summary>
Public Class DragTests

    ''' <summary>
    ''' Flattens the node tree in pre-order: each node comes before its children, and siblings keep
    ''' their order, so a search with First finds the highest matching node of the earliest branch.
    ''' </summary>
    Private Shared Function Nodes(ByVal iNodes As TreeNodeAdvCollection) As IEnumerable(Of TreeNodeAdv)
        Return iNodes.Cast(Of TreeNodeAdv).SelectMany(Function(iNode) {iNode}.Concat(Nodes(iNode.Nodes)))
    End Function

    ''' <summary>
    ''' The data cells of the page's grids, each with a point inside it, as the pointer finds them.
    ''' </summary>
    Private Shared Function CellPoints(ByVal iControl As RDControl) As List(Of Tuple(Of RDGrid, System.Drawing.Point, RDCell))
        ' Holds one entry per cell: the grid, the first point the scan found in it, and the cell.
        Dim lFound As New List(Of Tuple(Of RDGrid, System.Drawing.Point, RDCell))
        ' Searches the whole window of iControl, not just iControl's own children, so it finds
        ' every page grid that is shown.
        For Each lGrid As RDGrid In Descendants(iControl.FindForm).OfType(Of RDGrid)()
            ' Samples each grid every 4 pixels down and 8 across, from 3. For a grid 20 high and
            ' 40 wide, that is Y 3, 7, 11, 15, 19 and X 3, 11, 19, 27, 35, which gives 25 points.
            For lY As Integer = 3 To lGrid.Height - 1 Step 4
                For lX As Integer = 3 To lGrid.Width - 1 Step 8
                    Dim lRow, lCol As Integer
                    ' Skips points that hit no cell and points on row 0 or column 0, which are the
                    ' headers, so only data cells are kept.
                    If Not lGrid.GridControl1.PointToRowCol(New System.Drawing.Point(lX, lY), lRow, lCol, 1) OrElse lRow < 1 OrElse lCol < 1 Then Continue For
                    Dim lCell As RDCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(lGrid.Rows.Item(lRow)).getCells.Item(lCol))
                    ' Cells are compared by reference, so each cell keeps the first point that hit
                    ' it: the one from the topmost scan row, leftmost within that row.
                    If lCell IsNot Nothing AndAlso Not lFound.Any(Function(iFound) iFound.Item3 Is lCell) Then lFound.Add(Tuple.Create(lGrid, New System.Drawing.Point(lX, lY), lCell))
                Next
            Next
        Next
        Return lFound
    End Function

    ''' <summary>
    ''' Drags iData over the grid as Windows Forms raises it: DragEnter at the first point, DragOver
    ''' at the others (each event starting with the effect the last one left, the left button held),
    ''' then DragDrop if the last effect lets the drop happen.
    ''' </summary>
    Private Shared Sub DragOverGrid(ByVal iGrid As RDGrid, ByVal iData As Object, ByVal iAllowed As DragDropEffects, ByVal ParamArray iPoints As System.Drawing.Point())
        ' A single DataObject wraps iData for every event, as in one real drag.
        Dim lData As New DataObject(iData)
        Dim lArgs As DragEventArgs = Nothing
        ' The first event, DragEnter, starts with no effect.
        Dim lEffect As DragDropEffects = DragDropEffects.None
        For lIndex As Integer = 0 To iPoints.Length - 1
            Dim lScreen As System.Drawing.Point = iGrid.PointToScreen(iPoints(lIndex))
            ' DragEventArgs take screen coordinates, so each grid point is converted. Key state 1
            ' is the left mouse button.
            lArgs = New DragEventArgs(lData, 1, lScreen.X, lScreen.Y, iAllowed, lEffect)
            ' Calls the grid control's protected handlers through reflection, so the designer's
            ' drag code runs without a real drag loop.
            GetType(Control).GetMethod(If(lIndex = 0, "OnDragEnter", "OnDragOver"), BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(iGrid.GridControl1, New Object() {lArgs})
            ' Passes on the effect the handlers chose, so the next event starts from it.
            lEffect = lArgs.Effect
        Next
        ' The drop reuses the last event's arguments, at the last point, and happens only if the
        ' handlers left an effect.
        If lEffect <> DragDropEffects.None Then GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(iGrid.GridControl1, New Object() {lArgs})
        ' Lets queued window messages run, so their results are visible to the caller's checks.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Moves a query field from one cell to another cell of the same grid by a simulated press on
    ''' its button and a drag.
    ''' </summary>
    <Fact>
    Public Sub FieldIsMovedToAnotherCellByDraggingItsButton()
        Dim lDesigner As New RDbReportDesigner
        ' Set inside the job and checked only after WhileShown returns, so a failed check is not
        ' caught and rethrown as a job failure.
        Dim lMoved As Boolean = False
        Dim lSourceAlive As Boolean = False
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCells As List(Of Tuple(Of RDGrid, System.Drawing.Point, RDCell)) = CellPoints(iController.RDControl)
                                                                 ' a cell holding one query field, and another cell of its grid that takes the field
                                                                 Dim lSource = lCells.First(Function(iCell) iCell.Item3.Components.Count = 1 AndAlso iCell.Item3.Components.Values.Cast(Of RDCellComponent).First.Type = RDCellComponent.eComponentType.BWField)
                                                                 Dim lField As RDCellComponent = lSource.Item3.Components.Values.Cast(Of RDCellComponent).First
                                                                 ' The target must be in the source's grid, must not
                                                                 ' be the source cell, and must accept the field
                                                                 ' according to CanPasteInto.
                                                                 Dim lTarget = lCells.First(Function(iCell) iCell.Item1 Is lSource.Item1 AndAlso iCell.Item3 IsNot lSource.Item3 AndAlso iCell.Item3.CanPasteInto(lField))
                                                                 ' a click beside the field selects the cell and shows its field as a button; a press on the button arms the drag
                                                                 Dim lLabel As RDHierCellLabel = Descendants(lSource.Item1).OfType(Of RDHierCellLabel).First(Function(iLabel) iLabel.Cell Is lSource.Item3)
                                                                 ' Mouse presses are raised through the protected
                                                                 ' OnMouseDown, as the drag events are.
                                                                 Dim lMouseDown As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic)
                                                                 ' The press is at x 3, halfway down the label,
                                                                 ' relative to the label's picture box.
                                                                 lMouseDown.Invoke(lLabel.Controls.OfType(Of PictureBox).First, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 3, lLabel.Height \ 2, 0)})
                                                                 Dim lBar As RDCellButtonBar = lLabel.Controls.OfType(Of RDCellButtonBar).First
                                                                 ' The field's button is the one whose Tag is that
                                                                 ' same field object.
                                                                 lMouseDown.Invoke(lBar.Controls.OfType(Of Button).First(Function(iButton) iButton.Tag Is lField), New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                                                                 ' the drag leaves the source cell for the target, as the last drop left the drag source
                                                                 RDReportCommon.DragSource = RDReportCommon.eDragSource.Grid
                                                                 ' DragEnter and a first DragOver happen on the
                                                                 ' source cell, then a DragOver on the target, which
                                                                 ' is where the drop lands.
                                                                 DragOverGrid(lSource.Item1, lField, DragDropEffects.Copy Or DragDropEffects.Move, lSource.Item2, lSource.Item2, lTarget.Item2)
                                                                 ' A move needs both: the field object is now in the
                                                                 ' target and no longer in the source.
                                                                 lMoved = lTarget.Item3.Components.Values.Cast(Of Object).Contains(lField) AndAlso Not lSource.Item3.Components.Values.Cast(Of Object).Contains(lField)
                                                                 ' Checks that the source cell's button bar was not
                                                                 ' disposed during the drop.
                                                                 lSourceAlive = Not lBar.IsDisposed
                                                             End Sub)
        Assert.True(lMoved)
        Assert.True(lSourceAlive)
    End Sub

    <Fact>
    Public Sub TextElementsFromTheFieldCatalogAreDroppedOneAfterTheOtherIntoACell()
        Dim lDesigner As New RDbReportDesigner
        ' The start value -1 cannot equal the expected 2, so the test fails if the job never sets
        ' the count.
        Dim lInserted As Integer = -1
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 ' the text elements the Field Catalog shows for the query: the data its drags carry
                                                                 Dim lElements As List(Of RDCellComponent) = CType(RDReportCommon.QueryCollection.Item(1), RDQuery).TreeNodeForTextFields.Nodes.Cast(Of TreeNodeAdv).Select(Function(iNode) CType(iNode.Tag, RDCellComponent)).ToList
                                                                 ' Only the first element is checked with
                                                                 ' CanPasteInto; the second is dropped into the same
                                                                 ' cell without that check.
                                                                 Dim lTarget = CellPoints(iController.RDControl).First(Function(iCell) iCell.Item3.CanPasteInto(lElements(0)))
                                                                 Dim lBefore As Integer = lTarget.Item3.Components.Count
                                                                 ' each drag enters the grid on the cell, the second where the first ended
                                                                 For Each lElement As RDCellComponent In lElements.Take(2)
                                                                     ' Set before each drag, because the drop handling
                                                                     ' may change the drag source.
                                                                     RDReportCommon.DragSource = RDReportCommon.eDragSource.FieldTree
                                                                     ' The same point twice: a DragEnter and a DragOver
                                                                     ' on the cell, then the drop there.
                                                                     DragOverGrid(lTarget.Item1, lElement, DragDropEffects.Copy, lTarget.Item2, lTarget.Item2)
                                                                 Next
                                                                 ' The number of components the two drops added to
                                                                 ' the cell.
                                                                 lInserted = lTarget.Item3.Components.Count - lBefore
                                                             End Sub)
        Assert.Equal(2, lInserted)
    End Sub

    <Fact>
    Public Sub FieldFromTheFieldCatalogIsDroppedIntoACellAndTheCellIsDrawnAgain()
        Dim lDesigner As New RDbReportDesigner
        Dim lShown As Boolean = False
        ' Starts at -1, so a job that never runs cannot pass the check for 1.
        Dim lInserted As Integer = -1
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lControl As RDControl = iController.RDControl
                                                                 ' Reads the Field Catalog tree from the control
                                                                 ' through reflection, whether the property is public
                                                                 ' or not.
                                                                 Dim lTree As TreeViewAdv = CType(GetType(RDControl).GetProperty("trvwFieldCatalog", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(lControl, Nothing), TreeViewAdv)
                                                                 ' Takes the first node in pre-order that carries a
                                                                 ' component and whose text contains "Page Number".
                                                                 Dim lField As RDCellComponent = CType(Nodes(lTree.Nodes).First(Function(iNode) TypeOf iNode.Tag Is RDCellComponent AndAlso iNode.Text.Contains("Page Number")).Tag, RDCellComponent)
                                                                 ' a data cell of a page grid that takes the field, as the pointer finds it
                                                                 Dim lTarget As Tuple(Of RDGrid, System.Drawing.Point, RDCell) = CellPoints(lControl).First(Function(iFound) iFound.Item3.CanPasteInto(lField))
                                                                 Dim lBefore As Integer = lTarget.Item3.Components.Count
                                                                 ' the picture the page shows for the cell
                                                                 Dim lPicture As Func(Of System.Drawing.Image) = Function() Descendants(lTarget.Item1).OfType(Of RDHierCellLabel).First(Function(iLabel) iLabel.Cell Is lTarget.Item3).Controls.OfType(Of PictureBox).First.Image
                                                                 ' The image shown before the drop, for comparison
                                                                 ' afterwards.
                                                                 Dim lImage As System.Drawing.Image = lPicture()
                                                                 Dim lScreen As System.Drawing.Point = lTarget.Item1.PointToScreen(lTarget.Item2)
                                                                 RDReportCommon.DragSource = RDReportCommon.eDragSource.FieldTree
                                                                 ' Only DragDrop is raised here, with no DragEnter or
                                                                 ' DragOver: the effect is already Copy and the key
                                                                 ' state is 0.
                                                                 GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lTarget.Item1.GridControl1, New Object() {New DragEventArgs(New DataObject(lField), 0, lScreen.X, lScreen.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                                                                 Application.DoEvents()
                                                                 lInserted = lTarget.Item3.Components.Count - lBefore
                                                                 ' Compares by reference: the cell counts as redrawn
                                                                 ' once its picture box shows another image object.
                                                                 lShown = lPicture() IsNot lImage
                                                             End Sub)
        Assert.Equal(1, lInserted)
        Assert.True(lShown)
    End Sub

End Class
