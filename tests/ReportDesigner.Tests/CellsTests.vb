Imports System.Linq
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools.XPMenus

''' <summary>
''' Cell contents, formats, clipboard, conditional formatting and hierarchy jobs in the designer's window.
''' </summary>
Public Class CellsTests

    ''' <summary>
    ''' Whether the page shows iCell as it is now: its label in the grid holds the picture the
    ''' designer draws (and keeps, one for each look) for the cell's present content and format.
    ''' </summary>
    Friend Shared Function Shown(ByVal iCell As RDCell) As Boolean
        ' Walks the controls under the designer control and takes the first label whose Cell is
        ' this very cell object, compared by reference; First throws if the page shows no label
        ' for it.
        Dim lLabel As RDHierCellLabel = Descendants(RDReportCommon.Controller.RDControl).OfType(Of RDHierCellLabel).First(Function(iLabel) iLabel.Cell Is iCell)
        ' Is compares object identity, so this is True only when the label's first PictureBox
        ' holds the same Image instance that RenderImageForCell returns now. A picture rendered
        ' for an earlier content or format is a different instance and yields False.
        Return lLabel.Controls.OfType(Of PictureBox).First.Image Is RDReportCommon.RenderImageForCell(iCell)
    End Function

    ''' <summary>
    ''' The counts list records four readings in order: the gap between the first two grids after
    ''' the image is inserted, then the component count after the chart, after Delete Field, and
    ''' after Delete Contents. The expected sequence is {0, 4, 3, 0}.
    ''' </summary>
    <Fact>
    Public Sub TextImageAndChartGoIntoACellAndAreDeletedAgain()
        Dim lDesigner As New RDbReportDesigner
        Dim lCounts As New List(Of Integer)
        Dim lXml As String = Nothing
        Dim lChartXml As String = Nothing
        Dim lCatalog As String = Nothing
        Dim lShown As Boolean
        ' WhileShown takes the action that starts the designer and a body that gets the
        ' controller. The body only stores readings in locals declared outside the lambda, and
        ' every assert runs after WhileShown has returned.
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 iController.RDControl.InsertSection("static")
                                                                 Dim lCell As RDCell = Cell(1, 1, 1)
                                                                 ' InsertIntoCell is given no cell, so the component
                                                                 ' lands in whatever SelectInPage has just made the
                                                                 ' current selection; the same control is reused for
                                                                 ' the later inserts into this cell.
                                                                 Dim lControl As RDControl = SelectInPage(lCell)
                                                                 lControl.InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                                                                 ' offline queries are read outside the unit-test mode, its answers are used from here on;
                                                                 ' the MIME browser answers with an image of 50 x 40; the cell is resized
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 ' Backslash-separated answers are consumed by the
                                                                 ' image insert: a name, a width and height of 50 and
                                                                 ' 40, and YES to the question about resizing the
                                                                 ' cell.
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "logo_gif\50\40\YES"
                                                                 lControl.InsertIntoCell(RDCellComponent.eComponentType.Image)
                                                                 ' the second section's grid follows the grown first one on the page
                                                                 Dim lGrids As List(Of Control) = lControl.MainDocument.MainPage.Controls.Cast(Of Control).Where(Function(iGrid) Not TypeOf iGrid Is Panel).ToList
                                                                 ' The expected value of 0 means the second grid's
                                                                 ' Top equals the first grid's new Bottom. For
                                                                 ' example, if the image grows the first grid to a
                                                                 ' Bottom of 140, the second must start at 140, with
                                                                 ' no gap and no overlap.
                                                                 lCounts.Add(lGrids(1).Top - lGrids(0).Bottom)
                                                                 ' the Field Catalog's Custom Fields show the image at once
                                                                 lCatalog = iController.RDControl.FieldCatalogTreeToString()
                                                                 ' Edit Image: another picture, 30 x 20, the cell keeps its size
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "photo_jpeg\30\20\NO"
                                                                 ' Indexing Components with its own Count reaches the
                                                                 ' last item, which holds only for a 1-based
                                                                 ' collection, as the Components(1) read elsewhere
                                                                 ' also shows. That item is the image just inserted.
                                                                 ' The answers above then name a new picture and
                                                                 ' decline the resize with NO.
                                                                 ClickMenu(RDReportCommon.cRDCellComponent(lCell.Components(lCell.Components.Count)).getContextMenu, "Edit Image")
                                                                 ' Taken right after Edit Image, so True shows the
                                                                 ' grid label already carries the picture rendered
                                                                 ' for the edited image.
                                                                 lShown = Shown(lCell)
                                                                 lControl.InsertIntoCell(RDCellComponent.eComponentType.BWChart)
                                                                 Dim lChart As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components(lCell.Components.Count))
                                                                 ' The chart editor is launched before ChartXML is
                                                                 ' read. The assert expects that XML to start with a
                                                                 ' ChartCustomizing element.
                                                                 lChart.LaunchChartEditior()
                                                                 lChartXml = lChart.ChartXML
                                                                 ' This is read after custom text, image and chart
                                                                 ' have gone in, and 4 is expected. The count covers
                                                                 ' every component of the cell, not only the three
                                                                 ' inserted here.
                                                                 lCounts.Add(lCell.Components.Count)
                                                                 ' The report is serialized while the custom text and
                                                                 ' the edited image are still in the cell. It is
                                                                 ' later searched for the custom text marker and for
                                                                 ' the edited picture's name.
                                                                 lXml = iController.SerializeReport.OuterXml
                                                                 ' An answer is set before each confirming command,
                                                                 ' so the Delete Field question and the Delete
                                                                 ' Contents question each read their own YES.
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 ' Delete Field removes only the chart component it
                                                                 ' was opened on, which takes the count from 4 to 3.
                                                                 ClickMenu(lChart.getContextMenu, "Delete Field")
                                                                 lCounts.Add(lCell.Components.Count)
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 ' The cell is selected again so that
                                                                 ' CurrentSelection.RDElement is the cell itself. Its
                                                                 ' Delete Contents then clears the remaining
                                                                 ' components, taking the count from 3 to 0.
                                                                 ClickMenu(SelectInPage(lCell).MainDocument.CurrentSelection.RDElement.getContextMenu, "Delete Contents")
                                                                 lCounts.Add(lCell.Components.Count)
                                                                 ' The unit-test mode is switched back off at the end
                                                                 ' of the body, as in the other tests here that turn
                                                                 ' it on.
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                             End Sub)
        Assert.Equal({0, 4, 3, 0}, lCounts)
        Assert.True(lShown)
        Assert.Contains("<NODE TEXT=""logo_gif"" >", lCatalog)
        Assert.Contains("[Custom Text]", lXml)
        Assert.Contains("photo_jpeg", lXml)
        Assert.StartsWith("<ChartCustomizing>", lChartXml)
    End Sub

    ''' <summary>
    ''' Finish keeps the chart dialog's settings and Cancel drops them; neither asks to save. The close box asks.
    ''' </summary>
    <Fact>
    Public Sub ChartDialogFinishSavesAndCancelDiscardsWithoutAsking()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 iController.RDControl.InsertSection("static")
                                                                 Dim lCell As RDCell = Cell(1, 1, 1)
                                                                 ClickMenu(lCell.getContextMenu, "Insert Chart")
                                                                 Dim lChart As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components(lCell.Components.Count))
                                                                 ' SomethingToSay is cleared once, before the loop
                                                                 ' and not in each round. A question raised in one
                                                                 ' round would still be seen in the later ones, which
                                                                 ' is why the only asking path comes last.
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay = ""
                                                                 ' the window's close box last: it asks, and Yes keeps the settings as Finish does
                                                                 For Each lButton As String In {"cmdFinish", "cmdCancel", "Close"}
                                                                     ' Mode is off when the dialog opens, so the real
                                                                     ' chart dialog appears and reaches the callback. The
                                                                     ' callback turns the mode on, so the close-box
                                                                     ' question is answered from InputString instead of a
                                                                     ' message box.
                                                                     com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                                     WhenDialog(Sub(iForm)
                                                                                    com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                                    com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                                    Dim lDialog As RDfChartDialog = CType(iForm, RDfChartDialog)
                                                                                    ' The button's own name is written as the palette
                                                                                    ' value, as a marker. ChartXML containing that name
                                                                                    ' afterwards means the setting was kept; for
                                                                                    ' example, cmdCancel leaves no cmdCancel in the XML
                                                                                    ' and so reads False.
                                                                                    lDialog.ocxChartControl.SetProperty("GlobalSettings", "ColorPalette", lButton)
                                                                                    ' Close goes through Form.Close, the close-box path.
                                                                                    ' The other two look the named button up through all
                                                                                    ' nested controls, where Single throws if the name
                                                                                    ' is missing or appears twice.
                                                                                    If lButton = "Close" Then lDialog.Close() Else CType(lDialog.Controls.Find(lButton, True).Single, Button).PerformClick()
                                                                                End Sub)
                                                                     ' The callback is armed by WhenDialog before the
                                                                     ' menu click that opens the dialog. It therefore
                                                                     ' runs on the dialog this click shows.
                                                                     ClickMenu(lChart.getContextMenu, "Edit Chart")
                                                                     ' Each entry pairs two readings: whether the marker
                                                                     ' survived, and whether a QUESTION was said. "True
                                                                     ' False" thus means kept without asking.
                                                                     lSeen.Add(lChart.ChartXML.Contains(lButton) & " " & com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay.StartsWith("QUESTION"))
                                                                 Next
                                                             End Sub, "NO")
        Assert.Equal({"True False", "False False", "True True"}, lSeen)
    End Sub

    <Fact>
    Public Sub ToolbarFormatsAndThemesApplyToTheSelectedCell()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 1, 1)
                                                                 Dim lControl As RDControl = SelectInPage(lCell)
                                                                 ' The weight is remembered first, so bold is checked
                                                                 ' as a change from the starting weight rather than
                                                                 ' against a fixed value.
                                                                 Dim lWeight As RDTextStyle.eFontWeight = lCell.FormatForToolbarCommands.FontWeight
                                                                 lControl.FormatBIU("bold")
                                                                 lSeen.Add((lCell.FormatForToolbarCommands.FontWeight <> lWeight).ToString)
                                                                 SelectInPage(lCell)
                                                                 ' Font family and size go through the same command
                                                                 ' with different command names. Alignment and all
                                                                 ' four borders follow on the same selected cell.
                                                                 lControl.FormatFont("cmdFont", "Courier New")
                                                                 lControl.FormatFont("cmdFontSize", "14")
                                                                 lControl.FormatSetAlignment(RDCellStyle.eHAlignVal.Right)
                                                                 lControl.FormatSetBorder(RDReportCommon.eBorderOrientation.All)
                                                                 Dim lFormat As RDFormat = lCell.FormatForToolbarCommands
                                                                 ' The expected snapshot is "Courier New 14 Right
                                                                 ' Solid True": the top border stands for all
                                                                 ' borders, and the last word is Shown. That last
                                                                 ' word confirms the grid label already holds the
                                                                 ' picture for the new format.
                                                                 lSeen.Add(lFormat.FontFamily & " " & lFormat.FontSize & " " & lFormat.HorizontalAlign.ToString & " " & lFormat.CellStyle.BorderStyleTop.ToString & " " & Shown(lCell))
                                                                 ' a bottom padding leaves the bottom border drawn
                                                                 lCell.Format.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, RDCellStyle.eBorderStyle.Solid, 1, System.Drawing.Color.Black, 2)
                                                                 ' Renders the picture directly, after the bottom
                                                                 ' border was redefined with a padding of 2.
                                                                 Dim lPicture As System.Drawing.Bitmap = CType(RDReportCommon.RenderImageForCell(lCell), System.Drawing.Bitmap)
                                                                 ' Reads the pixel in the middle column of the very
                                                                 ' last row. Round-tripping through ToArgb gives a
                                                                 ' Color without a known-color name, so Name prints
                                                                 ' hex; "ff000000" is opaque black, meaning the
                                                                 ' border line is drawn on the last row despite the
                                                                 ' padding.
                                                                 lSeen.Add(System.Drawing.Color.FromArgb(lPicture.GetPixel(lPicture.Width \ 2, lPicture.Height - 1).ToArgb).Name)
                                                                 ' The expected "Verdana Verdana" shows that both the
                                                                 ' default detail text style and the visible format
                                                                 ' of an existing component in cell (1, 1, 2) follow
                                                                 ' the new theme.
                                                                 lControl.SwitchTheme("Ocean")
                                                                 lSeen.Add(RDReportCommon.DefaultDetailTextStyle.FontFamily & " " & Cell(1, 1, 2).Components(1).VisibleFormat.TextStyle.FontFamily)
                                                             End Sub)
        Assert.Equal({"True", "Courier New 14 Right Solid True", "ff000000", "Verdana Verdana"}, lSeen)
    End Sub

    <Fact>
    Public Sub CopiedCellIsPastedIntoAnother()
        Dim lDesigner As New RDbReportDesigner
        Dim lCounts As New List(Of Integer)
        Dim lSaid As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lSource As RDCell = Cell(1, 1, 1)
                                                                 Dim lTarget As RDCell = Cell(1, 1, 2)
                                                                 SelectInPage(lSource).InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                                                                 SelectInPage(lSource).Copy()
                                                                 ' The target is read before the paste and already
                                                                 ' holds one component.
                                                                 lCounts.Add(lTarget.Components.Count)
                                                                 SelectInPage(lTarget).Paste()
                                                                 ' The assert expects 1 + 2: the target's own
                                                                 ' component plus two pasted from the source, which
                                                                 ' by then holds the custom text inserted above as
                                                                 ' well as one more component.
                                                                 lCounts.Add(lTarget.Components.Count)
                                                                 ' a column of two rows has no room in a section of one row; the offline query is read before the unit-test mode's answers are used
                                                                 iController.RDControl.InsertSection("static")
                                                                 ' Two static sections are added, so Blocks(2) and
                                                                 ' Blocks(3) below address them in 1-based order
                                                                 ' after the existing first block.
                                                                 iController.RDControl.InsertSection("static")
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 ' The answers for Insert Rows ask for one row below,
                                                                 ' which gives the row of the second block's first
                                                                 ' cell a second row.
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "1\Below"
                                                                 ClickMenu(RDReportCommon.cRDRow(Cell(2, 1, 1).Parent).getContextMenu, "Insert Rows")
                                                                 ' GetColumns(1) is cast to IRD_Element so that a
                                                                 ' whole column, not a cell, becomes the selection to
                                                                 ' copy. It is pasted onto the first column of the
                                                                 ' third block, which still has a single row.
                                                                 SelectInPage(CType(RDReportCommon.cRDBlock(iController.Report.Blocks(2)).GetColumns(1), IRD_Element)).Copy()
                                                                 SelectInPage(CType(RDReportCommon.cRDBlock(iController.Report.Blocks(3)).GetColumns(1), IRD_Element)).Paste()
                                                                 ' The refusal is read before the mode is switched
                                                                 ' off. The assert expects the exact error text about
                                                                 ' not finding an adequate area for the paste.
                                                                 lSaid = com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                             End Sub)
        Assert.Equal(1, lCounts(0))
        Assert.Equal(1 + 2, lCounts(1))
        Assert.Equal("ERROR: -Could not select adequate area for paste operation.", lSaid)
    End Sub

    <Fact>
    Public Sub HierarchyLevelsAndAMemberRuleGetTheirRowPatterns()
        ' This test logs on and clears Offline, then runs the designer on a named query with an
        ' empty second argument, unlike the other tests here, which call Run(True).
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lPatterns As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run("ZSALES_REGION_Q01", ""), Sub(iController)
                                                                                      Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                                                                      ' The first row of the first block with a Level of
                                                                                      ' at least 1 is taken as the hierarchy row. Its row
                                                                                      ' pattern's parent gives the section whose
                                                                                      ' RowPatterns are listed at the end.
                                                                                      Dim lRow As RDRow = lBlock.GetRows.Values.OfType(Of RDRow).First(Function(iRow) iRow.Level >= 1)
                                                                                      Dim lSection As RDSection = RDReportCommon.cRDSection(lRow.GetRowPattern.Parent)
                                                                                      Dim lControl As RDControl = SelectInPage(lRow)
                                                                                      ' Inserting the hierarchy row patterns is expected
                                                                                      ' to add a pattern named Level_1 to that section.
                                                                                      lControl.InsertHierRowpatterns(True)
                                                                                      ' the member selector picks France twice; the second rule asks to overwrite the first (answered No)
                                                                                      For lPick As Integer = 1 To 2
                                                                                          com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                                                          WhenDialog(Sub(iForm)
                                                                                                         ' The callback picks the list's second item (index
                                                                                                         ' 1) and closes with OK. It then turns unit-test
                                                                                                         ' mode on, so the overwrite question raised by the
                                                                                                         ' second rule is not shown as a real box.
                                                                                                         iForm.Controls.OfType(Of ListView).First.Items(1).Selected = True
                                                                                                         iForm.DialogResult = DialogResult.OK
                                                                                                         com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                                                     End Sub)
                                                                                          SelectInPage(lRow).InsertRule()
                                                                                      Next
                                                                                      ' The last message said goes into the same list as
                                                                                      ' the pattern names. One assert searches every entry
                                                                                      ' for the overwrite question.
                                                                                      lPatterns.Add(com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay)
                                                                                      For Each lPattern As RDRowpattern In lSection.RowPatterns.Values
                                                                                          lPatterns.Add(lPattern.Name)
                                                                                      Next
                                                                                  End Sub, "NO")
        Assert.Contains("Level_1", lPatterns)
        ' Exactly one 0COUNTRY_FR pattern is expected, because the second pick was declined and
        ' did not add or replace a rule.
        Assert.Equal(1, lPatterns.Where(Function(iName) iName = "0COUNTRY_FR").Count)
        Assert.Contains(lPatterns, Function(iSaid) iSaid.Contains("overwrite the existing conditional formatting"))
        Assert.Equal(1, lPatterns.Where(Function(iName) iName = "ZREGIONS_Rest").Count)
    End Sub

    <Fact>
    Public Sub ThePropertyPagePreviewShowsTheFormatOfTheClickedCell()
        Dim lDesigner As New RDbReportDesigner
        Dim lShown As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 iController.RDControl.InsertSection("static")
                                                                 ' The main form is searched for labels, and Single
                                                                 ' demands exactly one whose cell belongs to a static
                                                                 ' block; it throws on none or several.
                                                                 Dim lLabel As RDHierCellLabel = Descendants(System.Windows.Forms.Application.OpenForms.OfType(Of RDfMain).First()).OfType(Of RDHierCellLabel).Single(Function(iLabel) iLabel.Cell.GetCorrespondingBlock.BlockType = "static")
                                                                 For Each lAlign As RDCellStyle.eHAlignVal In {RDCellStyle.eHAlignVal.Center, RDCellStyle.eHAlignVal.Right}
                                                                     ' Alignment is set through the toolbar command on
                                                                     ' the selected cell before each click, so the
                                                                     ' preview has a new value to follow in each round.
                                                                     SelectInPage(lLabel.Cell).FormatSetAlignment(lAlign)
                                                                     ' a click on the label that shows the cell in the grid
                                                                     EditTests.PressPicture(lLabel, 5, 5)
                                                                     ' Single picks the preview whose parent is named
                                                                     ' pnlFormatContent on the label's form. Getting
                                                                     ' Center and then Right shows the preview follows
                                                                     ' each click, not only the first one.
                                                                     Dim lPreview As RDFormatCatalogCell = Descendants(lLabel.FindForm).OfType(Of RDFormatCatalogCell).Single(Function(iPreview) iPreview.Parent.Name = "pnlFormatContent")
                                                                     lShown.Add(lPreview.Format.HorizontalAlign.ToString)
                                                                 Next
                                                             End Sub, "")
        Assert.Equal({"Center", "Right"}, lShown)
    End Sub

    <Fact>
    Public Sub CellsSelectedWithCtrlTakeBoldAndTheToolbarShowsIt()
        Dim lDesigner As New RDbReportDesigner
        Dim lWeights As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 ' The first dynamic grid on the main page holds the
                                                                 ' grid control used here, and its grid component
                                                                 ' receives the selections.
                                                                 Dim lGrid As RDGrid = iController.RDControl.MainDocument.MainPage.Controls.OfType(Of RDGridDyn).First.Controls.OfType(Of RDGrid).First
                                                                 ' a click on the first cell of the detail row, a Ctrl click on its third
                                                                 lGrid.GridControl1.Selections.SelectRange(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(2, 1, 2, 1), True)
                                                                 ' The two single-cell ranges are both selected, so
                                                                 ' grid cells (2, 1) and (2, 3) end up in the
                                                                 ' selection and (2, 2) does not.
                                                                 lGrid.GridControl1.Selections.SelectRange(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(2, 3, 2, 3), True)
                                                                 ' _mnuFormat is a private instance field of the main
                                                                 ' form, so it is read by reflection with Instance
                                                                 ' and NonPublic flags on the grid's form.
                                                                 Dim lFormatMenu As ParentBarItem = CType(GetType(RDfMain).GetField("_mnuFormat", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(lGrid.FindForm), ParentBarItem)
                                                                 Dim lBold As BarItem = DesignerSession.FindMenuItem(lFormatMenu, "Bold")
                                                                 lBold.PerformClick()
                                                                 ' DoEvents runs the UI messages queued by the click
                                                                 ' before the cell formats are read.
                                                                 System.Windows.Forms.Application.DoEvents()
                                                                 For Each lColumn As Integer In {1, 2, 3}
                                                                     ' The expected Bold, Normal, Bold shows that only
                                                                     ' the two selected cells took the weight and the
                                                                     ' skipped middle cell kept Normal.
                                                                     lWeights.Add(Cell(1, 2, lColumn).FormatForToolbarCommands.FontWeight.ToString)
                                                                 Next
                                                                 ' the toolbar shows the selection's format
                                                                 lWeights.Add(lBold.Checked.ToString)
                                                             End Sub)
        Assert.Equal({"Bold", "Normal", "Bold", "True"}, lWeights)
    End Sub

    <Fact>
    Public Sub ACellClickedBeforeAnotherClosesItsFieldBar()
        Dim lDesigner As New RDbReportDesigner
        Dim lBars As New List(Of Integer)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 ' a section inserted builds the page again: the cells get new labels, the old ones are disposed
                                                                 Dim lOldLabels As List(Of RDHierCellLabel) = Descendants(iController.RDControl).OfType(Of RDHierCellLabel).ToList
                                                                 iController.RDControl.InsertSection("static")
                                                                 ' Only the first two labels of the rebuilt page are
                                                                 ' taken, and each gets one click in turn.
                                                                 Dim lLabels As List(Of RDHierCellLabel) = Descendants(iController.RDControl).OfType(Of RDHierCellLabel).Take(2).ToList
                                                                 ' a click on the first cell's picture, then on the second's
                                                                 For Each lLabel As RDHierCellLabel In lLabels
                                                                     EditTests.PressPicture(lLabel, 5, 5)
                                                                 Next
                                                                 ' The expected 0 then 1 means clicking the second
                                                                 ' label removed the button bar that the first click
                                                                 ' had opened on the first label.
                                                                 lBars.AddRange(lLabels.Select(Function(iLabel) iLabel.Controls.OfType(Of RDCellButtonBar).Count))
                                                                 ' The labels disposed by the rebuild must carry no
                                                                 ' button bar at all, so their sum is expected to be
                                                                 ' 0.
                                                                 lBars.Add(lOldLabels.Sum(Function(iLabel) iLabel.Controls.OfType(Of RDCellButtonBar).Count))
                                                             End Sub)
        Assert.Equal({0, 1, 0}, lBars)
    End Sub

    <Fact>
    Public Sub TheDeleteKeyDeletesTheClickedFieldOnceAsked()
        Dim lDesigner As New RDbReportDesigner
        Dim lSaid As String = Nothing
        ' The -1 starting values make a step that never runs fail its assert rather than pass by
        ' reading 0.
        Dim lLeft As Integer = -1
        Dim lSelected As Object = Nothing
        Dim lPasted As Integer = -1
        Dim lKept As Integer = -1
        ' a key as the window hands it to iControl; Ctrl rides in the key's value, as no key is held here
        Dim lKey As Action(Of Control, Keys) = Sub(iControl, iKeys) GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(iControl, {System.Windows.Forms.Message.Create(iControl.Handle, &H100, New IntPtr(iKeys), IntPtr.Zero)})
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 iController.RDControl.InsertSection("static")
                                                                 Dim lLabel As RDHierCellLabel = Descendants(iController.RDControl).OfType(Of RDHierCellLabel).First(Function(iLabel) iLabel.Cell.Components.Count = 1)
                                                                 ' One label whose cell holds exactly one component
                                                                 ' is the field's source, and one whose cell is empty
                                                                 ' is the paste target. First throws if the page has
                                                                 ' neither.
                                                                 Dim lEmpty As RDHierCellLabel = Descendants(iController.RDControl).OfType(Of RDHierCellLabel).First(Function(iLabel) iLabel.Cell.Components.Count = 0)
                                                                 ' a click on the cell's field; keys go to the control the click focused, as the window hands a key
                                                                 EditTests.PressPicture(lLabel, 20, lLabel.Height \ 2)
                                                                 ' Single requires exactly one focused control under
                                                                 ' the label, so a click that focused nothing, or
                                                                 ' focused a control outside the label, fails here.
                                                                 Dim lFocused As Control = Descendants(lLabel).Single(Function(iControl) iControl.Focused)
                                                                 ' the menu's shortcuts act first: Ctrl+C on the field, Ctrl+V on an empty cell pastes it there
                                                                 lKey(lFocused, Keys.Control Or Keys.C)
                                                                 EditTests.PressPicture(lEmpty, 20, lEmpty.Height \ 2)
                                                                 ' After the click on the empty cell the focused
                                                                 ' control is looked up across the whole designer,
                                                                 ' and Ctrl+V goes to it. A count of 1 afterwards
                                                                 ' shows the copied field landed there.
                                                                 lKey(Descendants(iController.RDControl).Single(Function(iControl) iControl.Focused), Keys.Control Or Keys.V)
                                                                 lPasted = lEmpty.Cell.Components.Count
                                                                 EditTests.PressPicture(lLabel, 20, lLabel.Height \ 2)
                                                                 lFocused = Descendants(lLabel).Single(Function(iControl) iControl.Focused)
                                                                 ' a second press on the selected field keeps it the selection
                                                                 EditTests.Raise(lFocused, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                                                 lSelected = iController.RDControl.MainDocument.CurrentSelection.RDElement
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 ' With YES set as the answer, Delete is expected to
                                                                 ' ask the delete question and then remove the only
                                                                 ' component, leaving 0.
                                                                 lKey(lFocused, Keys.Delete)
                                                                 lSaid = com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay
                                                                 lLeft = lLabel.Cell.Components.Count
                                                                 ' then a cell selected by its edge, no field selected: Delete deletes nothing
                                                                 EditTests.PressPicture(lEmpty, 2, lEmpty.Height \ 2)
                                                                 lKey(Descendants(iController.RDControl).Single(Function(iControl) iControl.Focused), Keys.Delete)
                                                                 ' After the edge click no field is selected, so
                                                                 ' Delete must leave the pasted field in place and
                                                                 ' the count stays at 1.
                                                                 lKept = lEmpty.Cell.Components.Count
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                             End Sub)
        Assert.Equal(1, lPasted)
        Assert.IsAssignableFrom(Of RDCellComponent)(lSelected)
        Assert.Contains("Do you want to delete selected element?", lSaid)
        Assert.Equal(0, lLeft)
        Assert.Equal(1, lKept)
    End Sub

End Class
