Imports System.Linq
Imports System.Reflection
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools

''' <summary>
''' Drag and drop jobs in the designer's window.
''' </summary>
Public Class DragTests

    Private Shared Function Descendants(ByVal iControl As Control) As IEnumerable(Of Control)
        Return iControl.Controls.Cast(Of Control).SelectMany(Function(iChild) {iChild}.Concat(Descendants(iChild)))
    End Function

    Private Shared Function Nodes(ByVal iNodes As TreeNodeAdvCollection) As IEnumerable(Of TreeNodeAdv)
        Return iNodes.Cast(Of TreeNodeAdv).SelectMany(Function(iNode) {iNode}.Concat(Nodes(iNode.Nodes)))
    End Function

    <Fact>
    Public Sub FieldFromTheFieldCatalogIsDroppedIntoACellAndTheCellIsDrawnAgain()
        Dim lDesigner As New RDbReportDesigner
        Dim lShown As Boolean = False
        Dim lInserted As Integer = -1
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lControl As RDControl = iController.RDControl
                                                                 Dim lTree As TreeViewAdv = CType(GetType(RDControl).GetProperty("trvwFieldCatalog", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(lControl, Nothing), TreeViewAdv)
                                                                 Dim lField As RDCellComponent = CType(Nodes(lTree.Nodes).First(Function(iNode) TypeOf iNode.Tag Is RDCellComponent AndAlso iNode.Text.Contains("Page Number")).Tag, RDCellComponent)
                                                                 ' a data cell of a page grid that takes the field, as the pointer finds it
                                                                 For Each lGrid As RDGrid In Descendants(lControl.FindForm).OfType(Of RDGrid)()
                                                                     For lY As Integer = 1 To lGrid.Height - 1 Step 4
                                                                         For lX As Integer = 1 To lGrid.Width - 1 Step 8
                                                                             Dim lRow, lCol As Integer
                                                                             If Not lGrid.GridControl1.PointToRowCol(New System.Drawing.Point(lX, lY), lRow, lCol, 1) OrElse lRow < 1 OrElse lCol < 1 Then Continue For
                                                                             Dim lCell As RDCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(lGrid.Rows.Item(lRow)).getCells.Item(lCol))
                                                                             If lCell Is Nothing OrElse Not lCell.CanPasteInto(lField) Then Continue For
                                                                             Dim lBefore As Integer = lCell.Components.Count
                                                                             ' the picture the page shows for the cell
                                                                             Dim lPicture As Func(Of System.Drawing.Image) = Function() Descendants(lGrid).OfType(Of RDHierCellLabel).First(Function(iLabel) iLabel.Cell Is lCell).Controls.OfType(Of PictureBox).First.Image
                                                                             Dim lImage As System.Drawing.Image = lPicture()
                                                                             Dim lScreen As System.Drawing.Point = lGrid.PointToScreen(New System.Drawing.Point(lX, lY))
                                                                             RDReportCommon.DragSource = RDReportCommon.eDragSource.FieldTree
                                                                             GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lGrid.GridControl1, New Object() {New DragEventArgs(New DataObject(lField), 0, lScreen.X, lScreen.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                                                                             Application.DoEvents()
                                                                             lInserted = lCell.Components.Count - lBefore
                                                                             lShown = lPicture() IsNot lImage
                                                                             Exit For
                                                                         Next
                                                                         If lInserted >= 0 Then Exit For
                                                                     Next
                                                                     If lInserted >= 0 Then Exit For
                                                                 Next
                                                             End Sub)
        Assert.Equal(1, lInserted)
        Assert.True(lShown)
    End Sub

End Class
