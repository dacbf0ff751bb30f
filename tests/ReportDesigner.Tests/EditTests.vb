Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools

''' <summary>
''' Editing in the page: inline texts, sizes, group options, clipboard, delete, selection and the
''' Field Catalog's menus, driven as the window drives them.
''' </summary>
Public Class EditTests

    ''' <summary>The window's control of type T (a docked pane, a property page, a tree ...).</summary>
    Friend Shared Function Find(Of T As Control)(Optional ByVal iWhere As Func(Of T, Boolean) = Nothing) As T
        ' Walks the controls under the form that holds the designer control, keeps those of type T
        ' and returns the first one the filter accepts. With no filter, an accept-all lambda is
        ' used, so the first T found is returned. First throws when nothing matches, which stops
        ' the calling test at that point instead of passing Nothing on.
        Return Descendants(RDReportCommon.Controller.RDControl.FindForm).OfType(Of T).First(If(iWhere, Function(iControl) True))
    End Function

    ''' <summary>The grid control showing the first section.</summary>
    Friend Shared Function PageGrid() As RDGridDerived
        ' Picks the RDGrid pane whose Block is the same object as the report's Blocks(1) and
        ' returns its inner GridControl1. That is the control the tests below send mouse input to
        ' and search for the in-cell editor.
        Return Find(Of RDGrid)(Function(iGrid) iGrid.Block Is RDReportCommon.Controller.Report.Blocks(1)).GridControl1
    End Function

    ''' <summary>The top left point of grid cell (iRow, iCol), headers being row and column 0.</summary>
    Friend Shared Function PointOf(ByVal iGrid As Syncfusion.Windows.Forms.Grid.GridControlBase, ByVal iRow As Integer, ByVal iCol As Integer) As Point
        Dim lRow, lCol As Integer
        ' Scans pixels left to right along y = 2, inside the header row, until PointToRowCol
        ' reports column iCol. The result is the column's first pixel, which lies on its border
        ' with the column before it. For example, if pixels 0 to 29 fall in column 0 and column 1
        ' starts at 30, PointOf(g, r, 1).X is 30. lRow and lCol are ByRef outputs shared by both
        ' scans. A column that is not visible makes First throw.
        Dim lX As Integer = Enumerable.Range(0, iGrid.Width).First(Function(iX) iGrid.PointToRowCol(New Point(iX, 2), lRow, lCol) AndAlso lCol = iCol)
        ' The same scan downwards along x = 2, inside the header column, finds the first pixel of
        ' row iRow.
        Dim lY As Integer = Enumerable.Range(0, iGrid.Height).First(Function(iY) iGrid.PointToRowCol(New Point(2, iY), lRow, lCol) AndAlso lRow = iRow)
        Return New Point(lX, lY)
    End Function

    ''' <summary>Calls iControl's On… method iMethod (OnMouseDown, OnKeyDown, …) as Windows does on input.</summary>
    Friend Shared Sub Raise(ByVal iControl As Control, ByVal iMethod As String, ByVal iArgs As EventArgs)
        ' GetMethod finds the protected On… method declared on Control. Invoke on a virtual method
        ' dispatches to the override, so the grid's or text box's own handler runs as it would for
        ' window input. A misspelt name makes GetMethod return Nothing and Invoke throw a
        ' NullReferenceException.
        GetType(Control).GetMethod(iMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(iControl, New Object() {iArgs})
    End Sub

    ''' <summary>Presses the left button on iLabel's cell picture at (iX, iY).</summary>
    Friend Shared Sub PressPicture(ByVal iLabel As RDHierCellLabel, ByVal iX As Integer, ByVal iY As Integer)
        ' Searches every level under the label for the control named pctContent. Single throws
        ' unless there is exactly one, and the press goes to that picture, not to the label.
        Raise(iLabel.Controls.Find("pctContent", True).Single(), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, iX, iY, 0))
    End Sub

    ''' <summary>Presses the left button at iFrom, moves it to iTo and lets it go.</summary>
    Private Shared Sub Drag(ByVal iGrid As Control, ByVal iFrom As Point, ByVal iTo As Point)
        ' Sends down, one move straight to iTo, then up, with no points in between; the move
        ' carries a click count of 0. When iFrom equals iTo this is a plain click, which is how a
        ' column header is clicked further down.
        Raise(iGrid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, iFrom.X, iFrom.Y, 0))
        Raise(iGrid, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, iTo.X, iTo.Y, 0))
        Raise(iGrid, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, iTo.X, iTo.Y, 0))
    End Sub

    ''' <summary>The designer control's member iName (its trees, grids).</summary>
    Friend Shared Function Member(ByVal iName As String) As Object
        ' Uses GetProperty rather than GetField because Visual Basic exposes WithEvents fields as
        ' properties; NonPublic lets Friend ones be read. The value comes from the RDControl the
        ' controller holds at the moment, so the call only works while a designer session is
        ' shown.
        Return GetType(RDControl).GetProperty(iName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(RDReportCommon.Controller.RDControl, Nothing)
    End Function

    Private Shared Function Node(ByVal iTree As TreeViewAdv, ByVal iWhere As Func(Of TreeNodeAdv, Boolean)) As TreeNodeAdv
        ' Flattens the tree depth first, each node before its children, so First returns the
        ' earliest match in tree order. The variable is declared as Nothing first so that the
        ' lambda can call itself through it.
        Dim lAll As Func(Of TreeNodeAdvCollection, IEnumerable(Of TreeNodeAdv)) = Nothing
        lAll = Function(iNodes) iNodes.Cast(Of TreeNodeAdv).SelectMany(Function(iNode) {iNode}.Concat(lAll(iNode.Nodes)))
        Return lAll(iTree.Nodes).First(iWhere)
    End Function

    ''' <summary>
    ''' Double-clicking a cell's custom text opens the in-cell editor, and text committed there with
    ''' Enter must reach both the component and the serialized report. Results are copied out of the
    ''' session callback and asserted after WhileShown returns.
    ''' </summary>
    <Fact>
    Public Sub TextEditedInTheCellIsKeptOnEnter()
        Dim lDesigner As New RDbReportDesigner
        Dim lText As String = Nothing
        Dim lXml As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 2, 1)
                                                                 ' The text is later read from Components(2), so the
                                                                 ' inserted custom text is expected to be the cell's
                                                                 ' second component.
                                                                 SelectInPage(lCell).InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                                                                 ' a double click on the cell opens its custom text in the cell's editor
                                                                 Dim lGrid As RDGridDerived = PageGrid()
                                                                 ' PointOf gives the cell's top-left pixel, which is
                                                                 ' on the grid line; 4 px in each direction puts the
                                                                 ' double click inside the cell.
                                                                 Dim lAt As Point = PointOf(lGrid, 2, 1) + New Size(4, 4)
                                                                 Raise(lGrid, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, lAt.X, lAt.Y, 0))
                                                                 ' The editor is taken as the first visible TextBox
                                                                 ' under the grid, so it must be open by now, or
                                                                 ' First throws.
                                                                 Dim lBox As TextBox = Descendants(lGrid).OfType(Of TextBox).First(Function(iBox) iBox.Visible)
                                                                 lBox.Text = "Sales 2024"
                                                                 ' Enter commits the editor's text; DisplayString is
                                                                 ' read only after that.
                                                                 Raise(lBox, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                                                 lText = lCell.Components(2).DisplayString
                                                                 ' The serialized XML is checked as well, so the text
                                                                 ' must be stored in the report and not only shown.
                                                                 lXml = iController.SerializeReport.OuterXml
                                                             End Sub)
        Assert.Equal("Sales 2024", lText)
        Assert.Contains("Sales 2024", lXml)
    End Sub

    ''' <summary>
    ''' The same edit reached through menus: Insert Custom Text on the cell's menu, then Edit Text
    ''' on the new field's menu opens the in-cell editor.
    ''' </summary>
    <Fact>
    Public Sub EditTextOnTheTextFieldsMenuEditsItInTheCell()
        Dim lDesigner As New RDbReportDesigner
        Dim lText As String = Nothing
        Dim lXml As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 2, 1)
                                                                 ClickMenu(lCell.getContextMenu, "Insert Custom Text")
                                                                 ' The new component is taken as the last one, at
                                                                 ' index Count.
                                                                 Dim lField As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components(lCell.Components.Count))
                                                                 ClickMenu(lField.getContextMenu, "Edit Text")
                                                                 Dim lBox As TextBox = Descendants(PageGrid()).OfType(Of TextBox).First(Function(iBox) iBox.Visible)
                                                                 lBox.Text = "Sales 2024"
                                                                 Raise(lBox, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                                                 lText = lField.DisplayString
                                                                 lXml = iController.SerializeReport.OuterXml
                                                             End Sub)
        Assert.Equal("Sales 2024", lText)
        Assert.Contains("Sales 2024", lXml)
    End Sub

    ''' <summary>
    ''' Dragging header borders resizes a whole column and a row.
    ''' </summary>
    <Fact>
    Public Sub ColumnAndRowAreResizedByTheirHeaderBorders()
        Dim lDesigner As New RDbReportDesigner
        Dim lSizes As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lGrid As RDGridDerived = PageGrid()
                                                                 ' column 2's right border 40 px to the right; row 3's lower border above its top
                                                                 Dim lEdge As Integer = PointOf(lGrid, 0, 3).X
                                                                 Drag(lGrid, New Point(lEdge, 2), New Point(lEdge + 40, 2))
                                                                 lEdge = PointOf(lGrid, 4, 0).Y
                                                                 ' Row 4's top is row 3's lower border. Dropping it 5
                                                                 ' px above row 3's own top asks for a negative
                                                                 ' height, and the expected "1" shows the row is left
                                                                 ' with a height of 1.
                                                                 Drag(lGrid, New Point(2, lEdge), New Point(2, PointOf(lGrid, 3, 0).Y - 5))
                                                                 ' Column 2 is read in rows 1 and 6 to show that the
                                                                 ' width belongs to the whole column; column 3 is
                                                                 ' read to show it keeps its own width.
                                                                 lSizes.Add(Cell(1, 1, 2).Width & " " & Cell(1, 6, 2).Width & " " & Cell(1, 1, 3).Width)
                                                                 lSizes.Add(RDReportCommon.cRDRow(Cell(1, 3, 1).Parent).Height & " " & RDReportCommon.cRDRow(Cell(1, 4, 1).Parent).Height)
                                                             End Sub)
        Assert.Equal({"170 170 130", "1 18"}, lSizes)
    End Sub

    ''' <summary>
    ''' Checking Repeat Header and Keep Group Together on the level-0 group's property page must
    ''' write both options into the serialized report.
    ''' </summary>
    <Fact>
    Public Sub GroupOptionsFromThePropertyPageGoIntoTheReport()
        Dim lDesigner As New RDbReportDesigner
        Dim lXml As Xml.XmlDocument = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 ' in unit-test mode the property page is built at once, not by the properties thread
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 Dim lGroup As RDGroup = RDReportCommon.cRDBlock(iController.Report.Blocks(1)).GetGroupByLevel(0)
                                                                 ' The group's property page is looked for only after
                                                                 ' its node is selected in the report tree.
                                                                 CType(Member("trvwReport"), RDTreeEnhanced).SelectedNode = lGroup.GetTreenode
                                                                 ' Takes the first RDPropertyGroup anywhere under the
                                                                 ' property container.
                                                                 Dim lPage As RDPropertyGroup = Descendants(CType(Member("RdPropertyContainer"), Control)).OfType(Of RDPropertyGroup).First
                                                                 ' Setting Checked in code raises CheckedChanged just
                                                                 ' as a click does, and the test relies on that event
                                                                 ' to reach the group.
                                                                 CType(lPage.Controls.Find("chkRepeatHeader", True)(0), CheckBox).Checked = True
                                                                 CType(lPage.Controls.Find("chkKeepGroupTogether", True)(0), CheckBox).Checked = True
                                                                 lXml = iController.SerializeReport
                                                                 ' Sets the answer given to prompts in unit-test mode
                                                                 ' back to NO before the session ends.
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                                             End Sub)
        ' The null-conditional turns a missing element into Nothing, so the assertion fails with a
        ' message instead of a NullReferenceException.
        Assert.Equal("True", lXml.SelectSingleNode("//RepeatHeader")?.InnerText)
        Assert.Equal("True", lXml.SelectSingleNode("//KeepGroupTogether")?.InnerText)
    End Sub

    ''' <summary>
    ''' Cutting from an italic cell and using Paste Contents elsewhere moves the fields but not the
    ''' format. "0 2" expects the source to be empty and the target to hold two components. "Italic
    ''' Normal" expects the source to keep its italic and the target to stay Normal.
    ''' </summary>
    <Fact>
    Public Sub CutCellsContentsArePastedWithoutItsFormat()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lSource As RDCell = Cell(1, 1, 3)
                                                                 Dim lTarget As RDCell = Cell(1, 1, 4)
                                                                 ' Each command goes through SelectInPage again, so
                                                                 ' it acts on the cell just selected.
                                                                 SelectInPage(lSource).FormatBIU("italic")
                                                                 SelectInPage(lSource).Cut()
                                                                 SelectInPage(lTarget).PasteContents()
                                                                 lSeen.Add(lSource.Components.Count & " " & lTarget.Components.Count)
                                                                 lSeen.Add(lSource.FormatForToolbarCommands.FontStyle.ToString & " " & lTarget.FormatForToolbarCommands.FontStyle.ToString)
                                                             End Sub)
        Assert.Equal({"0 2", "Italic Normal"}, lSeen)
    End Sub

    <Fact>
    Public Sub EditDeleteRemovesTheSelectedField()
        Dim lDesigner As New RDbReportDesigner
        ' Starts at -1 so that a callback that never runs fails the assertion instead of passing
        ' with 0.
        Dim lCount As Integer = -1
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 1, 2)
                                                                 ' Deleting the selected first field is expected to
                                                                 ' leave this cell with no components.
                                                                 SelectInPage(lCell.Components(1)).DeleteElement()
                                                                 lCount = lCell.Components.Count
                                                             End Sub)
        Assert.Equal(0, lCount)
    End Sub

    ''' <summary>
    ''' For a query node and a custom-text node in the Field Catalog, records the tooltip and
    ''' whether the node's context menu offers Remove Query or Delete Field.
    ''' </summary>
    <Fact>
    Public Sub FieldCatalogNodesGiveTheirMenusAndTooltips()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lTree As TreeViewAdv = CType(Member("trvwFieldCatalog"), TreeViewAdv)
                                                                 ' Inserting a custom text first gives the catalog a
                                                                 ' custom-text node to find.
                                                                 SelectInPage(Cell(1, 1, 1)).InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                                                                 ' The lambda parameters are typed so that the array
                                                                 ' literal is inferred as Func(Of TreeNodeAdv,
                                                                 ' Boolean).
                                                                 For Each lWhere As Func(Of TreeNodeAdv, Boolean) In {Function(iNode As TreeNodeAdv) TypeOf iNode.Tag Is RDQuery,
                                                                                                                      Function(iNode As TreeNodeAdv) TypeOf iNode.Tag Is RDCellComponent AndAlso CType(iNode.Tag, RDCellComponent).Type = RDCellComponent.eComponentType.CustomText}
                                                                     lTree.SelectedNode = Node(lTree, lWhere)
                                                                     ' The menu is built for the tree's selected node,
                                                                     ' set just before; only the entries' texts are
                                                                     ' compared.
                                                                     Dim lMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = iController.RDControl.GetXPContextMenu(lTree)
                                                                     Dim lItems As IEnumerable(Of String) = lMenu.ParentBarItem.Items.Cast(Of XPMenus.BarItem).Select(Function(iItem) iItem.Text)
                                                                     lSeen.Add(lTree.ToolTipControl.Text & ": " & lItems.Contains("Remove Query") & " " & lItems.Contains("Delete Field"))
                                                                 Next
                                                             End Sub)
        ' The query node offers only Remove Query and the custom text only Delete Field, and each
        ' tooltip follows the selected node.
        Assert.Equal({"ZPL_STATIC_Q01 [ZPL_STATIC_Q01]: True False", "[Custom Text]: False True"}, lSeen)
    End Sub

    ''' <summary>
    ''' Dragging over row headers selects a range of whole rows, and clicking a column header
    ''' selects the column.
    ''' </summary>
    <Fact>
    Public Sub RowAndColumnHeadersSelectRowsAndColumns()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lGrid As RDGridDerived = PageGrid()
                                                                 Dim lShow As Action = Sub()
                                                                                           Dim lSelection As RDSelection = iController.RDControl.MainDocument.CurrentSelection
                                                                                           ' Records the selected element's type name and its
                                                                                           ' coordinates as text.
                                                                                           lSeen.Add(lSelection.RDElement.GetType.Name & " " & lSelection.RDElement.GetCoordinates.ToString)
                                                                                       End Sub
                                                                 ' rows 2 to 4 by their headers, then column 3 by its header
                                                                 Drag(lGrid, PointOf(lGrid, 2, 0) + New Size(8, 8), PointOf(lGrid, 4, 0) + New Size(8, 8))
                                                                 lShow()
                                                                 ' Moving 8 px from the header cell's first pixel
                                                                 ' keeps the press off the border, where it would
                                                                 ' start a resize as in the column and row resize
                                                                 ' test.
                                                                 Dim lAt As Point = PointOf(lGrid, 0, 3) + New Size(8, 8)
                                                                 ' Pressing and releasing at the same point is a
                                                                 ' click.
                                                                 Drag(lGrid, lAt, lAt)
                                                                 lShow()
                                                             End Sub)
        ' The first selection is expected as an RDRange and the second as an RDColumn, each with
        ' the coordinates its gesture covers.
        Assert.Equal({"RDRange 2,0-4,4", "RDColumn 0,3-6,3"}, lSeen)
    End Sub

End Class
