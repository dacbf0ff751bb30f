Imports System.Drawing
Imports System.Linq
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' Formats from the colour dialog, the cell's menu, the Edit Format dialog and the Format Catalog,
''' and the hierarchy formatting choice, driven as the window drives them.
''' </summary>
Public Class FormatTests

    ''' <summary>Once the colour dialog shows, clicks its base colour at iAt and OK.</summary>
    Private Shared Sub PickColour(ByVal iAt As Point)
        ' Registers the dialog handler ahead of time, so PickColour must be called before the
        ' command that opens the colour dialog. Inside, the base-colour area is found by its
        ' control's type name and the swatch by its exact Location, then OK closes the dialog. A
        ' point that matches no swatch makes First throw.
        WhenDialog(Sub(iDialog)
                       Dim lBase As Control = iDialog.Controls.Cast(Of Control).First(Function(iControl) iControl.GetType.Name = "BaseColorControl")
                       EditTests.Raise(lBase.Controls.Cast(Of Control).First(Function(iControl) iControl.Location = iAt), "OnClick", EventArgs.Empty)
                       iDialog.Controls.OfType(Of Button).First(Function(iButton) iButton.Text = "OK").PerformClick()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Fill Color from the toolbar and Text Background Color from the cell's menu each open the
    ''' colour dialog, and each picked colour must land on its own target.
    ''' </summary>
    <Fact>
    Public Sub ColoursFromTheColourDialogGoToTheCellAndItsText()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 2, 2)
                                                                 ' red for the background from the toolbar, the first base colour for the text's from the menu
                                                                 PickColour(New Point(0, 38))
                                                                 SelectInPage(lCell).FormatColor("cmdFillColor")
                                                                 ' The second pick is registered only after the first
                                                                 ' dialog has closed, so each dialog gets its own
                                                                 ' colour.
                                                                 PickColour(New Point(0, 15))
                                                                 ClickMenu(SelectInPage(lCell).MainDocument.CurrentSelection.RDElement.getContextMenu, "Text Background Color")
                                                                 ' Color.Name gives a known colour's name, such as
                                                                 ' Red, and the hexadecimal ARGB value for any other
                                                                 ' colour, hence the two forms in the expectation.
                                                                 lSeen.Add(lCell.VisibleFormat.BackgroundColor.Name & " " & lCell.VisibleFormat.TextBackgroundColor.Name)
                                                             End Sub)
        Assert.Equal({"Red ffff8080"}, lSeen)
    End Sub

    ''' <summary>
    ''' Field Wrapping, size 14 and Word Wrapping from the cell's menu change the cell, and Reset
    ''' Format must bring back exactly the first recorded values.
    ''' </summary>
    <Fact>
    Public Sub WrappingAndSizeFromTheCellMenuAreResetAgain()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 2, 2)
                                                                 ' Reselects the cell before each click so its
                                                                 ' context menu is built for the cell again.
                                                                 Dim lClick As Action(Of String) = Sub(iText) ClickMenu(SelectInPage(lCell).MainDocument.CurrentSelection.RDElement.getContextMenu, iText)
                                                                 Dim lShow As Action = Sub() lSeen.Add(lCell.VisibleFormat.CellWrapping & " " & lCell.VisibleFormat.FontSize & " " & lCell.VisibleFormat.TextWrapping)
                                                                 lShow()
                                                                 lClick("Field Wrapping")
                                                                 lClick("14")
                                                                 lClick("Word Wrapping")
                                                                 lShow()
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 ' YES answers the question Reset Format asks in
                                                                 ' unit-test mode; NO is set back once the reset is
                                                                 ' done.
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 lClick("Reset Format")
                                                                 lShow()
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                                             End Sub)
        ' The first and last entries are compared with the first recorded state, so the starting
        ' values can be anything; only the middle state is fixed.
        Assert.Equal({lSeen(0), "False 14 False", lSeen(0)}, lSeen)
    End Sub

    ''' <summary>
    ''' In Edit Format, "abc" as a text size is refused with an error and the old size is put back,
    ''' while a size picked from the list is applied on OK.
    ''' </summary>
    <Fact>
    Public Sub EditFormatTakesANewSizeAndRefusesOneThatIsNoInteger()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 2, 2)
                                                                 ' its messages are said in unit-test mode; a font that is not installed here is taken
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 ' Kept as text so it can be compared with the size
                                                                 ' box after the refused input.
                                                                 Dim lSize As String = lCell.VisibleFormat.FontSize.ToString
                                                                 ' Registered before EditFormat opens the dialog, so
                                                                 ' the handler drives the dialog while it is shown.
                                                                 WhenDialog(Sub(iDialog)
                                                                                Dim lFind As Func(Of String, Control) = Function(iName) iDialog.Controls.Find(iName, True)(0)
                                                                                CType(lFind("tabPage"), TabControl).SelectedTab = CType(lFind("tabText"), TabPage)
                                                                                ' "abc" typed as size and the box left
                                                                                lFind("txtTextSize").Focus()
                                                                                lFind("txtTextSize").Text = "abc"
                                                                                ' Moving focus to OK makes the size box lose focus,
                                                                                ' and the test expects its check of the typed value
                                                                                ' to run then.
                                                                                lFind("btnOK").Focus()
                                                                                ' True when the box shows the earlier size again;
                                                                                ' SomethingToSay holds the message the check
                                                                                ' produced.
                                                                                lSeen.Add((lFind("txtTextSize").Text = lSize) & " " & com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay)
                                                                                ' Choosing 20 from the list and then OK applies the
                                                                                ' size that is read after EditFormat returns.
                                                                                CType(lFind("lstTextSize"), ListBox).SelectedItem = "20"
                                                                                CType(lFind("btnOK"), Button).PerformClick()
                                                                            End Sub)
                                                                 SelectInPage(lCell).EditFormat()
                                                                 lSeen.Add(lCell.VisibleFormat.FontSize.ToString)
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                                             End Sub)
        Assert.Equal({"True ERROR: Input not valid-Value has to be an integer!", "20"}, lSeen)
    End Sub

    ''' <summary>
    ''' Size 14 chosen on the catalog's default detail style must reach a newly inserted section,
    ''' and Bold must toggle that style once. Dropping the default head format on a row header must
    ''' format that row.
    ''' </summary>
    <Fact>
    Public Sub FormatCatalogFormatIsChangedAndDroppedOntoARow()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 ' the catalog as the designer's formats thread fills it (that thread stays suspended after a first designer closed)
                                                                 iController.RDControl.UpdateFormats()
                                                                 Dim lCatalog As Syncfusion.Windows.Forms.Grid.GridControl = CType(EditTests.Member("sgrdFormat"), Syncfusion.Windows.Forms.Grid.GridControl)
                                                                 ' the catalog's row of the Defaults entry holding a default text style
                                                                 Dim lRowOf As Func(Of RDTextStyle, Integer) = Function(iStyle) Enumerable.Range(1, lCatalog.RowCount).First(Function(iRow) TypeOf lCatalog(iRow, 4).Tag Is RDFormat AndAlso CType(lCatalog(iRow, 4).Tag, RDFormat).TextGuids.ContainsValue(iStyle.Guid))
                                                                 ' Narrows the catalog so it is laid out at another
                                                                 ' width before its menus are used.
                                                                 lCatalog.Width -= 40
                                                                 ' size 14 from the menu of the Defaults' detail format: the default a new section takes
                                                                 ClickMenu(iController.RDControl.GetXPContextMenu(lCatalog(lRowOf(RDReportCommon.DefaultDetailTextStyle), 4).Control), "14")
                                                                 iController.RDControl.InsertSection("static")
                                                                 ' Expects 14 both on the default style and in the
                                                                 ' section just inserted.
                                                                 lSeen.Add(RDReportCommon.DefaultDetailTextStyle.FontSize & " " & Cell(2, 1, 1).VisibleFormat.FontSize)
                                                                 ' Bold from that menu toggles the default once, the pane having been resized (the catalog re-rendered at another width)
                                                                 ClickMenu(iController.RDControl.GetXPContextMenu(lCatalog(lRowOf(RDReportCommon.DefaultDetailTextStyle), 4).Control), "Bold")
                                                                 lSeen.Add(RDReportCommon.DefaultDetailTextStyle.FontWeight.ToString)
                                                                 ' the Defaults' head format dropped onto the header of row 3
                                                                 Dim lGrid As RDGridDerived = EditTests.PageGrid()
                                                                 Dim lHead As RDFormat = CType(lCatalog(lRowOf(RDReportCommon.DefaultHeadTextStyle), 4).Tag, RDFormat)
                                                                 Dim lColour As Func(Of Integer, Integer, Color) = Function(iRow, iCol) Cell(1, iRow, iCol).VisibleFormat.BackgroundColor
                                                                 ' Row 4's colour is recorded before the drop so the
                                                                 ' test can check that it stays the same.
                                                                 Dim lDetail As Color = lColour(4, 2)
                                                                 ' DragEventArgs carries screen coordinates, so the
                                                                 ' point 8 px inside row 3's header is converted with
                                                                 ' PointToScreen.
                                                                 Dim lDrop As Point = lGrid.PointToScreen(EditTests.PointOf(lGrid, 3, 0) + New Size(8, 8))
                                                                 ' Set before the drop so the grid's handler treats
                                                                 ' the dropped data as coming from the format
                                                                 ' catalog.
                                                                 RDReportCommon.DragSource = RDReportCommon.eDragSource.FormatTree
                                                                 EditTests.Raise(lGrid, "OnDragDrop", New DragEventArgs(New DataObject(lHead), 0, lDrop.X, lDrop.Y, DragDropEffects.Copy, DragDropEffects.Copy))
                                                                 ' Row 3 in columns 2 and 4 must now match row 1's
                                                                 ' colour, and row 4 must keep its own. The last
                                                                 ' comparison, expected False, shows that row 4's
                                                                 ' colour differs from row 1's, so the first two
                                                                 ' matches cannot be true by default.
                                                                 lSeen.Add((lColour(3, 2) = lColour(1, 2)) & " " & (lColour(3, 4) = lColour(1, 2)) & " " & (lColour(4, 2) = lDetail) & " " & (lDetail = lColour(1, 2)))
                                                             End Sub)
        Assert.Equal({"14 14", "Bold", "True True True False"}, lSeen)
    End Sub

    ''' <summary>
    ''' When a query with hierarchies is inserted online, the hierarchy formatting dialog appears;
    ''' choosing By Levels must give one row pattern per level plus the leaf and rest patterns.
    ''' </summary>
    <Fact>
    Public Sub HierarchyFormattingByLevelsIsChosenWhenTheQueryIsInserted()
        ' Logs on with no connection data and switches Offline off before the designer runs with a
        ' query name.
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lPatterns As New List(Of String)
        ' Registered before the session starts because the choice dialog appears while Run inserts
        ' the query.
        WhenDialog(Sub(iDialog)
                       CType(iDialog.Controls.Find("rdbHierLevel", True)(0), RadioButton).Checked = True
                       CType(iDialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
                   End Sub)
        DesignerSession.WhileShown(Sub() lDesigner.Run("ZSALES_REGION_Q01", ""), Sub(iController)
                                                                                      com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                                      com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                                                                      Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                                                                      ' The first row with Level 1 or more is a hierarchy
                                                                                      ' row; its row pattern's parent section holds the
                                                                                      ' patterns that are listed.
                                                                                      Dim lRow As RDRow = lBlock.GetRows.Values.OfType(Of RDRow).First(Function(iRow) iRow.Level >= 1)
                                                                                      For Each lPattern As RDRowpattern In RDReportCommon.cRDSection(lRow.GetRowPattern.Parent).RowPatterns.Values
                                                                                          lPatterns.Add(lPattern.Name)
                                                                                      Next
                                                                                  End Sub)
        ' The names are expected in the order RowPatterns.Values yields them.
        Assert.Equal({"Level_1", "Level_2", "Level_3", "ZREGIONS_Leaf", "ZREGIONS_Rest"}, lPatterns)
    End Sub

End Class
