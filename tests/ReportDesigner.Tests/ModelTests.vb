Imports System.IO
Imports System.Linq
Imports System.Text
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' The report model and its file jobs: saving the design to files and opening it again, sections,
''' rows, columns, merges and page setup.
''' </summary>
Public Class ModelTests

    ''' <summary>
    ''' Sections with their rows, cells, cell texts and formats, one line per cell.
    ''' </summary>
    Private Shared Function Layout(ByVal iReport As RDReport) As String
        ' Builds a text fingerprint of a report. Each block gives a header line with its name and
        ' type, then one line per cell as pattern|row height|cell width|display text|background
        ' colour. Two reports therefore give the same string only if their blocks, row patterns,
        ' rows and cells come in the same enumeration order with the same values.
        Dim lText As New StringBuilder
        For Each lBlock As RDBlock In iReport.Blocks.Values
            lText.AppendLine(lBlock.Name & " " & lBlock.BlockType)
            For Each lPattern As RDRowpattern In lBlock.RowPatterns.Values
                For Each lRow As RDRow In lPattern.GetRows.Values
                    For Each lCell As RDCell In lRow.getCells.Values
                        ' ToArgb reduces the background colour to an Integer, so two Color values
                        ' with the same components give the same text even when they are different
                        ' Color objects.
                        lText.AppendLine(lPattern.Name & "|" & lRow.Height & "|" & lCell.Width & "|" & lCell.DisplayString & "|" & lCell.Format.CellStyle.BackgroundColor.ToArgb)
                    Next
                Next
            Next
        Next
        Return lText.ToString
    End Function

    <Fact>
    Public Sub AReportOnAQuerySavedToFilesOpensWithItsSectionsRowsAndCells()
        ' The tests that work against a named query log on and set the shared Offline flag to
        ' False before starting the designer. The flag is shared state, so each of these tests
        ' sets it itself instead of relying on what an earlier test left.
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        ' The Guid in "N" format is 32 hex digits without hyphens, so every run writes to a folder
        ' of its own and cannot open files left by another run.
        Dim lFolder As String = Path.Combine(Path.GetTempPath, "rd_model_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lFolder)
        Dim lDesigner As New RDbReportDesigner
        ' These locals are filled inside the session lambdas and only asserted after both
        ' WhileShown calls have returned. lDataCells gets two counts: one from the saved file text
        ' and one from the report opened again.
        Dim lSaved As String = Nothing
        Dim lOpened As String = Nothing
        Dim lDataCells As New List(Of Integer)
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       ' Single throws unless exactly one block has type "static",
                                       ' so the rename also checks that the insert produced one
                                       ' static section and no more.
                                       iController.RDControl.InsertSection("static")
                                       ' the new section renamed, as its property page names it
                                       iController.Report.Blocks.Values.Cast(Of RDBlock).Single(Function(iBlock) iBlock.BlockType = "static").Name = "Title TD"
                                       ' The layout is taken before saving, so the final
                                       ' comparison is between the design as it was saved and the
                                       ' design as it was opened.
                                       lSaved = Layout(iController.Report)
                                       ' The save dialog is modal: the file name is typed into it and Save pressed.
                                       DesignerSession.WhenDialog(Sub(lForm)
                                           ' The combo box whose text is still empty is taken as
                                           ' the file-name box. First throws if the dialog has no
                                           ' such box.
                                           lForm.Controls.OfType(Of ComboBox).First(Function(iBox) iBox.Text = "").Text = Path.Combine(lFolder, "sales.xml")
                                           lForm.Controls.OfType(Of Button).First(Function(iButton) iButton.Text = "Save").PerformClick()
                                       End Sub)
                                       ' From the single name "sales.xml" typed in, the checks at
                                       ' the end expect four files: sales_RD, sales_RD_CUT,
                                       ' sales_RI and sales_RI_CUT.
                                       iController.RDControl.SaveToFile()
                                   End Sub, "NO")
        ' A second designer session is started with Run(True). It opens the files that the first
        ' session wrote, so it relies on the folder and the file names that the first session's
        ' Save produced.
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run(True),
                                   Sub(iController)
                                       ' a column dimension the query no longer has, before the key figures of a data cell
                                       Dim lFile As String = Path.Combine(lFolder, "sales_RD.xml")
                                       Dim lXml As String = File.ReadAllText(lFile)
                                       ' The unknown dimension goes in before the first KEYFIGURES
                                       ' dimension element. For example,
                                       ' "<Dimension>KEYFIGURES</Dimension>" becomes
                                       ' "<Dimension>ZGONE</Dimension><Dimension>KEYFIGURES</Dimension>".
                                       ' If that element were missing, IndexOf would return -1 and
                                       ' Insert would throw.
                                       File.WriteAllText(lFile, lXml.Insert(lXml.IndexOf("<Dimension>KEYFIGURES</Dimension>"), "<Dimension>ZGONE</Dimension>"))
                                       ' This count uses lXml, the text read before the file was
                                       ' rewritten. That text holds no ZGONE, so the count is of
                                       ' the data cells as saved.
                                       lDataCells.Add(RegularExpressions.Regex.Matches(lXml, "<IsDataCell>True").Count)
                                       ' as Open does offline: the designer's report is dropped before the file is read
                                       iController.InitReport()
                                       ' The file loaded here is the edited one, so opening it
                                       ' must cope with a dimension the query does not have.
                                       iController.RDControl.loadReportFromFile(lFile)
                                       lOpened = Layout(iController.Report)
                                       ' The count is taken again from the report serialized after
                                       ' loading. The two counts must match, so the unknown
                                       ' dimension must neither drop nor add any data cell.
                                       lDataCells.Add(RegularExpressions.Regex.Matches(iController.SerializeReport.OuterXml, "<IsDataCell>True").Count)
                                   End Sub, "NO")
        For Each lSuffix As String In {"_RD", "_RD_CUT", "_RI", "_RI_CUT"}
            Assert.True(File.Exists(Path.Combine(lFolder, "sales" & lSuffix & ".xml")), lSuffix)
        Next
        ' The saved layout must hold a cell text with "Total" from the query's section, so the
        ' equality check below is not made between nearly empty layouts.
        Assert.Contains("Total", lSaved)
        Assert.Contains("Title TD static", lSaved)
        ' The strings are equal only if every row height, cell width, text and background colour
        ' survived both the save and the open.
        Assert.Equal(lSaved, lOpened)
        Assert.Equal(lDataCells(0), lDataCells(1))
    End Sub

    ''' <summary>
    ''' Describes each block as "type/row count", joined by spaces in collection order, for example
    ''' "HeaderFooter/1 static/1".
    ''' </summary>
    Private Shared Function BlockTypes(ByVal iReport As RDReport) As String
        Dim lTypes As New List(Of String)
        For Each lBlock As RDBlock In iReport.Blocks.Values
            lTypes.Add(lBlock.BlockType & "/" & lBlock.GetRows.Count)
        Next
        Return String.Join(" ", lTypes)
    End Function

    <Fact>
    Public Sub NewReportTakesSectionsPageHeaderAndFooterAndDeletesASectionWithItsQuery()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lSteps As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       ' The row count of the section built from the query is not
                                       ' fixed by this test. Step 0 captures that section's text
                                       ' so the expected strings below can reuse it.
                                       lSteps.Add(BlockTypes(iController.Report))
                                       iController.RDControl.InsertSection("static")
                                       iController.RDControl.InsertSection("PageFooter")
                                       iController.RDControl.InsertSection("static")
                                       ' Although the page footer is inserted before the page
                                       ' header, the expected result puts one HeaderFooter block
                                       ' first and one last, with the static sections after the
                                       ' dynamic one.
                                       iController.RDControl.InsertSection("PageHeader")
                                       lSteps.Add(BlockTypes(iController.Report))
                                       ' After the inserts, block 2 is the dynamic section, since
                                       ' the page header now comes first. That section is selected
                                       ' so that DeleteBlock acts on it.
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(2))
                                       iController.RDControl.MainDocument.MainPage.SelectElement(lBlock)
                                       ' The scripted answer NO to the delete question leaves the
                                       ' section in place, and one query remains. Step 2 equals
                                       ' step 1 plus " 1".
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                       iController.DeleteBlock(True)
                                       lSteps.Add(BlockTypes(iController.Report) & " " & RDReportCommon.QueryCollection.Count)
                                       ' With YES, the section is removed and so is its query: the
                                       ' query count drops to 0.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                       iController.DeleteBlock(True)
                                       lSteps.Add(BlockTypes(iController.Report) & " " & RDReportCommon.QueryCollection.Count)
                                       ' InputString is shared scripted input. It is set back to
                                       ' NO so later prompts, in this test or another, do not
                                       ' receive YES.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                   End Sub, "NO")
        Dim lDynamic As String = lSteps(0)
        Assert.StartsWith("dynamic/", lDynamic)
        ' Skip(1) leaves step 0 out, since it only supplied the dynamic section's text.
        Assert.Equal({"HeaderFooter/1 " & lDynamic & " static/1 static/1 HeaderFooter/1", "HeaderFooter/1 " & lDynamic & " static/1 static/1 HeaderFooter/1 1", "HeaderFooter/1 static/1 static/1 HeaderFooter/1 0"}, lSteps.Skip(1))
    End Sub

    <Fact>
    Public Sub ADataProviderAddedShowsItsQueryInTheFieldCatalog()
        Dim lDesigner As New RDbReportDesigner
        Dim lGroups As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       ' "Add data provider...": in the unit-test mode the input names the query file of this folder
                                       com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                       ' In unit-test mode, the "Add data provider" prompt that
                                       ' InsertSection("dynamic") raises is answered from
                                       ' InputString, and the query file is looked for in this
                                       ' folder.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder = RDCommon.TempPath & "Queries"
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "BICS_KM_ENTERPRISEREPORTING"
                                       iController.RDControl.InsertSection("dynamic")
                                       ' Both scripted inputs are reset right after the insert, so
                                       ' no later prompt picks up the query name or the folder.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder = ""
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                       ' The field catalog is read by reflection through its
                                       ' non-public instance property. If that property were
                                       ' renamed, GetProperty would return Nothing and the
                                       ' GetValue call would throw.
                                       Dim lCatalog As Syncfusion.Windows.Forms.Tools.TreeViewAdv = CType(GetType(RDControl).GetProperty("trvwFieldCatalog", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(iController.RDControl, Nothing), Syncfusion.Windows.Forms.Tools.TreeViewAdv)
                                       For Each lGroup As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In lCatalog.Nodes
                                           For Each lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In lGroup.Nodes
                                               ' A group's name is added once for each child node
                                               ' whose text starts with the query name. The assert
                                               ' therefore checks both which groups list the query
                                               ' and in which order.
                                               If lNode.Text.StartsWith("KM_ENTERPRISEREPORTING") Then lGroups.Add(lGroup.Text)
                                           Next
                                       Next
                                   End Sub)
        Assert.Equal({"Query Fields", "Text Elements", "Filters", "Variables"}, lGroups)
    End Sub

    ''' <summary>
    ''' Clicks the item of an element's context menu whose text starts with iText, with iAnswer as
    ''' the scripted input of the dialog or question it brings.
    ''' </summary>
    Private Shared Sub ClickMenu(ByVal iElement As IRD_Element, ByVal iText As String, Optional ByVal iAnswer As String = "NO")
        ' The answer is placed in the shared scripted input before the click, because the dialog
        ' or question the item opens reads it then. Answers such as "2\Right" carry a count and a
        ' side.
        com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = iAnswer
        ' The item is looked up under the element's context menu by the start of its text. The
        ' assert names the missing text when no item is found.
        Dim lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = DesignerSession.FindMenuItem(iElement.getContextMenu.ParentBarItem, iText)
        Assert.True(lItem IsNot Nothing, iText)
        lItem.PerformClick()
        ' The input is set back to NO so the next prompt does not reuse this answer.
        com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
    End Sub


    ''' <summary>
    ''' Rows x columns of the block / the rows its grid on the page shows, and the merge masters
    ''' as "row.column m" with the grid row the merge starts on (the page shows and saves it there).
    ''' </summary>
    Private Shared Function Grid(ByVal iBlock As RDBlock) As String
        ' The grid that shows this block is found among the child controls of each pane of the
        ' main page, compared by identity. First throws if the block has no grid there.
        Dim lView As RDGrid = RDReportCommon.Controller.RDControl.MainDocument.MainPage.Controls.Cast(Of Control).SelectMany(Function(iPane) iPane.Controls.OfType(Of RDGrid)).First(Function(iGrid) iGrid.Block Is iBlock)
        ' Columns are counted from row 1 only. For example, "4x3/4" means four rows, three cells
        ' in row 1, and four rows in the page grid.
        Dim lText As String = iBlock.GetRows.Count & "x" & RDReportCommon.cRDRow(iBlock.GetRows(1)).getCells.Count & "/" & lView.GridControl1.RowCount
        For Each lRow As RDRow In iBlock.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                ' Each merge master adds "row.cell m top". For example, "2.1m2" is a master in row
                ' 2, cell 1, whose merge starts on grid row 2.
                If lCell.isMergedMaster Then lText &= " " & lRow.PositionInCollection & "." & lCell.PositionInCollection & "m" & lCell.MergeCoordinates.Top
            Next
        Next
        Return lText
    End Function

    <Fact>
    Public Sub RowsAndColumnsAreInsertedMergedUnmergedAndDeleted()
        Dim lDesigner As New RDbReportDesigner
        Dim lSteps As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       ' startNewReport leaves the report without sections, so
                                       ' after the insert, Blocks(1) is the new static section,
                                       ' which starts at 1x1.
                                       iController.RDControl.startNewReport()
                                       iController.RDControl.InsertSection("static")
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                       lSteps.Add(Grid(lBlock))
                                       ClickMenu(New RDColumn(lBlock.GetRows, 1), "Insert Columns", "2\Right")
                                       ' Two columns to the right of column 1 give three columns,
                                       ' and three rows below row 1 give four rows: "4x3/4".
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Insert Rows", "3\Below")
                                       lSteps.Add(Grid(lBlock))
                                       ' Merging row 2 makes cell 1 of that row the master:
                                       ' "2.1m2".
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Merge")
                                       lSteps.Add(Grid(lBlock))
                                       ' Two rows above and then one below the new row 1 add three
                                       ' rows above the merged row, which moves from 2 to 5: 2 + 2
                                       ' + 1 = 5, giving "7x3/7 5.1m5".
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Insert Rows", "2\Above")
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Insert Rows", "1\Below")
                                       lSteps.Add(Grid(lBlock))
                                       ' Deleting row 1 twice moves the merge master up two rows,
                                       ' from 5 to 3.
                                       For lCount As Integer = 1 To 2
                                           ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Delete Row")
                                       Next
                                       lSteps.Add(Grid(lBlock))
                                       ' Row 1 is deleted, which moves the master to row 2. With
                                       ' the answer NO, neither the merged row 2 nor column 1,
                                       ' which holds the master, is removed, so the grid stays
                                       ' "4x3/4 2.1m2".
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Delete Row")
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Delete Row")
                                       ClickMenu(New RDColumn(lBlock.GetRows, 1), "Delete Column")
                                       lSteps.Add(Grid(lBlock))
                                       Dim lMaster As RDCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(lBlock.GetRows(2)).getCells(1))
                                       ' Once the cells are unmerged, row 2 can be deleted:
                                       ' "3x3/3" with no master left.
                                       ClickMenu(lMaster, "Unmerge")
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Delete Row")
                                       lSteps.Add(Grid(lBlock))
                                       ClickMenu(New RDColumn(lBlock.GetRows, 2), "Delete Column")
                                       lSteps.Add(Grid(lBlock))
                                   End Sub, "NO")
        Assert.Equal({"1x1/1", "4x3/4", "4x3/4 2.1m2", "7x3/7 5.1m5", "5x3/5 3.1m3", "4x3/4 2.1m2", "3x3/3", "3x2/3"}, lSteps)
    End Sub

    <Fact>
    Public Sub PageSetupSetsLetterLandscapeOnTheReport()
        Dim lDesigner As New RDbReportDesigner
        Dim lSetup As RDReportCommon.RDPageSetup = Nothing
        Dim lTopLabel As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       ' The dialog is modal: it is filled in and OK pressed.
                                       DesignerSession.WhenDialog(Sub(lForm)
                                           ' The label is read before anything is changed, and the
                                           ' assert at the end checks its text.
                                           lTopLabel = lForm.Controls.Find("lblTop", True)(0).Text
                                           Dim lPaper As ComboBox = DirectCast(lForm.Controls.Find("cmbPaperSize", True)(0), ComboBox)
                                           ' Index 1 is the second entry of the paper list. The
                                           ' width and height asserted at the end are what this
                                           ' entry must give in landscape.
                                           lPaper.SelectedIndex = 1
                                           DirectCast(lForm.Controls.Find("cbLandscape", True)(0), CheckBox).Checked = True
                                           ' The second unit entry is chosen; the assert below
                                           ' expects eUnit.inch.
                                           DirectCast(lForm.Controls.Find("cmbUnit", True)(0), ComboBox).SelectedIndex = 1
                                           DirectCast(lForm.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                       End Sub)
                                       ' ShowPageSetup opens the modal dialog, and the handler
                                       ' queued above fills it in and presses OK.
                                       iController.RDControl.ShowPageSetup()
                                       lSetup = iController.Report.PageSetup
                                   End Sub, "NO")
        Assert.Equal(RDReportCommon.eOrientation.Landscape, lSetup.PageOrientation)
        ' In landscape the width is the larger of the two sizes: 1056 against 816.
        Assert.Equal({1056D, 816D}, {lSetup.Width, lSetup.Height})
        Assert.Equal(RDReportCommon.eUnit.inch, lSetup.Unit)
        Assert.Equal("Top", lTopLabel)
    End Sub

    ''' <summary>
    ''' Lists only the widths of the cells in the block's first row, joined by spaces.
    ''' </summary>
    Private Shared Function Widths(ByVal iBlock As RDBlock) As String
        Dim lWidths As New List(Of String)
        For Each lCell As RDCell In RDReportCommon.cRDRow(iBlock.GetRows(1)).getCells.Values
            lWidths.Add(lCell.Width.ToString)
        Next
        Return String.Join(" ", lWidths)
    End Function

    <Fact>
    Public Sub ASectionFitsThePageWidthAndOtherSectionsTakeItsColumnWidths()
        Dim lDesigner As New RDbReportDesigner
        Dim lPrintable As Integer
        Dim lFitted As String = Nothing
        Dim lAligned As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       iController.RDControl.startNewReport()
                                       iController.RDControl.InsertSection("static")
                                       iController.RDControl.InsertSection("static")
                                       Dim lFirst As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                       Dim lSecond As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(2))
                                       ClickMenu(New RDColumn(lFirst.GetRows, 1), "Insert Columns", "2\Right")
                                       ' The first section ends with three columns (1 + 2) and the
                                       ' second with four (1 + 3).
                                       ClickMenu(New RDColumn(lSecond.GetRows, 1), "Insert Columns", "3\Left")
                                       ClickMenu(lFirst, "Fit")
                                       lFitted = Widths(lFirst)
                                       With iController.Report.PageSetup
                                           ' The printable width is the page width in pixels minus
                                           ' both margins, and CInt rounds it to an Integer. Fit
                                           ' must make the widths add up to exactly this value and
                                           ' differ by at most one. For example, 700 pixels over
                                           ' three columns gives 233, 233 and 234.
                                           lPrintable = CInt(.WidthPixel) - .MarginLeft - .MarginRight
                                       End With
                                       ' AlignColumns gives the second section the widths of the
                                       ' first. The second section has four columns, so only its
                                       ' first three widths are compared, as a prefix of the
                                       ' string.
                                       iController.RDControl.AlignColumns()
                                       lAligned = Widths(lSecond)
                                   End Sub, "NO")
        Dim lWidths As Integer() = lFitted.Split(" "c).Select(Function(iWidth) CInt(iWidth)).ToArray
        Assert.Equal(lPrintable, lWidths.Sum)
        Assert.True(lWidths.Max - lWidths.Min <= 1, lFitted)
        Assert.StartsWith(lFitted, lAligned)
    End Sub

    <Fact>
    Public Sub SectionsRowsAndColumnsMoveToAnotherPositionButNotThroughMergedCells()
        Dim lDesigner As New RDbReportDesigner
        Dim lSteps As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       iController.RDControl.startNewReport()
                                       iController.RDControl.InsertSection("static")
                                       iController.RDControl.InsertSection("static")
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                       ClickMenu(New RDColumn(lBlock.GetRows, 1), "Insert Columns", "2\Right")
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Insert Rows", "2\Below")
                                       RDReportCommon.cRDRow(lBlock.GetRows(1)).Height = 40
                                       ' A row height of 40 and a column width of 77 mark row 1
                                       ' and column 1, so they can be found again after the moves
                                       ' below.
                                       Dim lColumn As New RDColumn(lBlock.GetRows, 1) With {.Width = 77}
                                       ' ChangeCollectionIndex returns whether the move happened.
                                       ' The section moved to position 2 must then be the block
                                       ' found at Blocks(2).
                                       lSteps.Add(lBlock.ChangeCollectionIndex(2, True) & " " & (iController.Report.Blocks(2) Is lBlock))
                                       Dim lRow As RDRow = RDReportCommon.cRDRow(lBlock.GetRows(1))
                                       ' Row 1 moved to position 3 keeps its height, so row 3 now
                                       ' reads 40.
                                       lSteps.Add(lRow.ChangeCollectionIndex(3, True) & " " & RDReportCommon.cRDRow(lBlock.GetRows(3)).Height)
                                       ' Column 1 moved to position 3 carries its width, so the
                                       ' width list ends with 77.
                                       lSteps.Add(New RDColumn(lBlock.GetRows, 1).ChangeCollectionIndex(3, True) & " " & Widths(lBlock))
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Merge")
                                       ' Once row 2 is merged, moving it to position 1 is refused
                                       ' and returns False. Row 3 keeps height 40, so no row has
                                       ' shifted.
                                       lSteps.Add(RDReportCommon.cRDRow(lBlock.GetRows(2)).ChangeCollectionIndex(1, True) & " " & RDReportCommon.cRDRow(lBlock.GetRows(3)).Height)
                                   End Sub, "NO")
        Assert.Equal("True True", lSteps(0))
        Assert.Equal("True 40", lSteps(1))
        Assert.EndsWith(" 77", lSteps(2))
        Assert.Equal("False 40", lSteps(3))
    End Sub

    <Fact>
    Public Sub NewReportKeepsAModifiedReportOnCancelAndOtherwiseStartsEmpty()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lSteps As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       iController.RDControl.InsertSection("static")
                                       ' The report is marked as modified so that startNewReport
                                       ' asks the question. The answer CANCEL keeps the current
                                       ' report with its two sections.
                                       iController.Report.IsModified = True
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "CANCEL"
                                       iController.RDControl.startNewReport()
                                       lSteps.Add(iController.Report.TechName & " " & iController.Report.Blocks.Count)
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                       ' The answer NO starts the new report without saving,
                                       ' leaving no sections and no queries.
                                       iController.RDControl.startNewReport()
                                       lSteps.Add(iController.Report.TechName & " " & iController.Report.Blocks.Count & " " & RDReportCommon.QueryCollection.Count)
                                   End Sub, "NO")
        Assert.Equal({"NEW_REPORT 2", "NEW_REPORT 0 0"}, lSteps)
    End Sub

    <Fact>
    Public Sub APageBreakSetOnARowPatternGoesIntoTheReportItemXml()
        Dim lDesigner As New RDbReportDesigner
        Dim lBands As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       iController.RDControl.startNewReport()
                                       iController.RDControl.InsertSection("static")
                                       iController.RDControl.InsertSection("PageHeader")
                                       For Each lBlock As RDBlock In iController.Report.Blocks.Values
                                           Dim lPage As New RDPropertyRowPattern
                                           ' Each section's row pattern gets its own property
                                           ' page. The page-break-after box is ticked only where
                                           ' the page leaves it enabled.
                                           lPage.Initialize(RDReportCommon.cRDRow(lBlock.GetRows(1)).GetRowPattern)
                                           Dim lAfter As CheckBox = DirectCast(lPage.Controls.Find("chkpagebreakafter", True)(0), CheckBox)
                                           ' Page header and footer take no page breaks: their box is locked.
                                           If lAfter.Enabled Then lAfter.Checked = True
                                       Next
                                       ' the left margin leads the page, the right one trails it
                                       iController.Report.PageSetup.MarginLeft = 30
                                       iController.Report.PageSetup.MarginRight = 70
                                       ' The report item XML is generated after the margins are
                                       ' set, so its lead and trail margins must match them.
                                       Dim lXml As Xml.XmlDocument = iController.RI_XML_V2_0
                                       For Each lBand As Xml.XmlElement In lXml.GetElementsByTagName("band")
                                           ' A band counts as breaking only if it has a
                                           ' pagebreakafter element with a child element named
                                           ' true.
                                           lBands.Add(lBand.GetAttribute("name") & " " & (lBand.SelectSingleNode("pagebreakafter/true") IsNot Nothing))
                                       Next
                                       For Each lMargin As String In {"marginlead", "margintrail"}
                                           lBands.Add(lMargin & " " & CType(lXml.GetElementsByTagName(lMargin)(0), Xml.XmlElement).GetAttribute("value"))
                                       Next
                                   End Sub, "NO")
        ' The page header band comes first even though it was inserted after the static section,
        ' and only the static section carries the page break.
        Assert.Equal({"PageHeader False", "Report Section True", "marginlead 30", "margintrail 70"}, lBands)
    End Sub

    <Fact>
    Public Sub TheShippedSampleReportIsListedAndOpenedOffline()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       ' the open dialog (a form of its own on Mono) lists the offline reports; the sample is picked
                                       DesignerSession.WhenDialog(Sub(lDialog)
                                           Dim lFiles As ListView = lDialog.Controls.OfType(Of ListView).First
                                           ' All items in the list are recorded, so the assert
                                           ' also checks that the sample is the only offline
                                           ' report listed.
                                           lSeen.Add(String.Join(" ", lFiles.Items.Cast(Of ListViewItem).Select(Function(iItem) iItem.Text)))
                                           Dim lSample As ListViewItem = lFiles.Items.Cast(Of ListViewItem).FirstOrDefault(Function(iItem) iItem.Text = "SALES_SAMPLE.xml")
                                           If lSample IsNot Nothing Then lSample.Selected = True
                                           ' Cancel is pressed when the sample is missing, so the
                                           ' modal dialog still closes and the test fails at the
                                           ' assert rather than hanging.
                                           lDialog.Controls.OfType(Of Button).First(Function(iButton) iButton.Text = If(lSample Is Nothing, "Cancel", "Open")).PerformClick()
                                       End Sub)
                                       iController.RDControl.loadReport()
                                       ' The opened report is named without the .xml extension, is
                                       ' not new, and has one section.
                                       lSeen.Add(iController.Report.TechName & " " & iController.Report.IsNew & " " & iController.Report.Blocks.Count)
                                   End Sub)
        Assert.Equal({"SALES_SAMPLE.xml", "SALES_SAMPLE False 1"}, lSeen)
    End Sub

    <Fact>
    Public Sub AClickInTheGroupLevelColumnSelectsItsGroupOrRowPattern()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lSelected As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       ' This is the first grid control inside the first dynamic
                                       ' section's grid on the main page, which holds the
                                       ' group-level column.
                                       Dim lLevels As Syncfusion.Windows.Forms.Grid.GridControl = iController.RDControl.MainDocument.MainPage.Controls.OfType(Of RDGridDyn).First.Controls.OfType(Of Syncfusion.Windows.Forms.Grid.GridControl).First
                                       ' a click on each cell of the column's rows 2 and 3 (the country and material rows), where the pointer finds it
                                       For lY As Integer = 1 To lLevels.Height - 1 Step 3
                                           For lX As Integer = 1 To lLevels.Width - 1 Step 3
                                               Dim lRow, lCol As Integer
                                               If Not lLevels.PointToRowCol(New System.Drawing.Point(lX, lY), lRow, lCol) OrElse lRow < 2 OrElse lRow > 3 OrElse lCol < 1 OrElse lSelected.Exists(Function(iSeen) iSeen.StartsWith(lRow & "/" & lCol)) Then Continue For
                                               ' The selection is cleared first, so a click that
                                               ' selects nothing records "-" instead of the
                                               ' previous selection.
                                               iController.RDControl.MainDocument.CurrentSelection = Nothing
                                               ' OnMouseDown is protected, so it is called by
                                               ' reflection to act as a left click at the probed
                                               ' point.
                                               GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lLevels, New Object() {New MouseEventArgs(MouseButtons.Left, 1, lX, lY, 0)})
                                               Dim lSelection As RDSelection = iController.RDControl.MainDocument.CurrentSelection
                                               lSelected.Add(lRow & "/" & lCol & " " & If(lSelection Is Nothing, "-", lSelection.RDElement.GetType.Name & " " & lSelection.RDElement.Name))
                                           Next
                                       Next
                                   End Sub, "NO")
        ' In row 2, column 1 selects group level 0 and the other columns select the country
        ' pattern. In row 3, columns 1 and 2 select group levels 0 and 1, and column 3 selects the
        ' material pattern.
        Assert.Equal({"2/1 RDGroup Group Level 0", "2/2 RDRowpattern 0COUNTRY", "2/3 RDRowpattern 0COUNTRY",
                      "3/1 RDGroup Group Level 0", "3/2 RDGroup Group Level 1", "3/3 RDRowpattern 0MATERIAL"}, lSelected)
    End Sub

End Class
