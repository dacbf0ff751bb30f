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
        Dim lText As New StringBuilder
        For Each lBlock As RDBlock In iReport.Blocks.Values
            lText.AppendLine(lBlock.Name & " " & lBlock.BlockType)
            For Each lPattern As RDRowpattern In lBlock.RowPatterns.Values
                For Each lRow As RDRow In lPattern.GetRows.Values
                    For Each lCell As RDCell In lRow.getCells.Values
                        lText.AppendLine(lPattern.Name & "|" & lRow.Height & "|" & lCell.Width & "|" & lCell.DisplayString & "|" & lCell.Format.CellStyle.BackgroundColor.ToArgb)
                    Next
                Next
            Next
        Next
        Return lText.ToString
    End Function

    <Fact>
    Public Sub AReportOnAQuerySavedToFilesOpensWithItsSectionsRowsAndCells()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lFolder As String = Path.Combine(Path.GetTempPath, "rd_model_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lFolder)
        Dim lDesigner As New RDbReportDesigner
        Dim lSaved As String = Nothing
        Dim lOpened As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       iController.RDControl.InsertSection("static")
                                       lSaved = Layout(iController.Report)
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = Path.Combine(lFolder, "sales.xml")
                                       iController.RDControl.SaveToFile()
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                   End Sub, "NO")
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run(True),
                                   Sub(iController)
                                       iController.RDControl.loadReportFromFile(Path.Combine(lFolder, "sales_RD.xml"))
                                       lOpened = Layout(iController.Report)
                                   End Sub, "NO")
        For Each lSuffix As String In {"_RD", "_RD_CUT", "_RI", "_RI_CUT"}
            Assert.True(File.Exists(Path.Combine(lFolder, "sales" & lSuffix & ".xml")), lSuffix)
        Next
        Assert.Contains("Total", lSaved)
        Assert.Equal(lSaved, lOpened)
    End Sub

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
                                       lSteps.Add(BlockTypes(iController.Report))
                                       iController.RDControl.InsertSection("static")
                                       iController.RDControl.InsertSection("PageFooter")
                                       iController.RDControl.InsertSection("static")
                                       iController.RDControl.InsertSection("PageHeader")
                                       lSteps.Add(BlockTypes(iController.Report))
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(2))
                                       iController.RDControl.MainDocument.MainPage.SelectElement(lBlock)
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                       iController.DeleteBlock(True)
                                       lSteps.Add(BlockTypes(iController.Report) & " " & RDReportCommon.QueryCollection.Count)
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                       iController.DeleteBlock(True)
                                       lSteps.Add(BlockTypes(iController.Report) & " " & RDReportCommon.QueryCollection.Count)
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                   End Sub, "NO")
        Dim lDynamic As String = lSteps(0)
        Assert.StartsWith("dynamic/", lDynamic)
        Assert.Equal({"HeaderFooter/1 " & lDynamic & " static/1 static/1 HeaderFooter/1", "HeaderFooter/1 " & lDynamic & " static/1 static/1 HeaderFooter/1 1", "HeaderFooter/1 static/1 static/1 HeaderFooter/1 0"}, lSteps.Skip(1))
    End Sub

    ''' <summary>
    ''' Clicks the item of an element's context menu whose text starts with iText, with iAnswer as
    ''' the scripted input of the dialog or question it brings.
    ''' </summary>
    Private Shared Sub ClickMenu(ByVal iElement As IRD_Element, ByVal iText As String, Optional ByVal iAnswer As String = "NO")
        com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = iAnswer
        Dim lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = DesignerSession.FindMenuItem(iElement.getContextMenu.ParentBarItem, iText)
        Assert.True(lItem IsNot Nothing, iText)
        lItem.PerformClick()
        com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
    End Sub


    ''' <summary>
    ''' Rows x columns of the block, and the merge masters as "row.column m".
    ''' </summary>
    Private Shared Function Grid(ByVal iBlock As RDBlock) As String
        Dim lText As String = iBlock.GetRows.Count & "x" & RDReportCommon.cRDRow(iBlock.GetRows(1)).getCells.Count
        For Each lRow As RDRow In iBlock.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                If lCell.isMergedMaster Then lText &= " " & lRow.PositionInCollection & "." & lCell.PositionInCollection & "m"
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
                                       iController.RDControl.startNewReport()
                                       iController.RDControl.InsertSection("static")
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                       lSteps.Add(Grid(lBlock))
                                       ClickMenu(New RDColumn(lBlock.GetRows, 1), "Insert Columns", "2\Right")
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(1)), "Insert Rows", "3\Below")
                                       lSteps.Add(Grid(lBlock))
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Merge")
                                       lSteps.Add(Grid(lBlock))
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Delete Row")
                                       ClickMenu(New RDColumn(lBlock.GetRows, 1), "Delete Column")
                                       lSteps.Add(Grid(lBlock))
                                       Dim lMaster As RDCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(lBlock.GetRows(2)).getCells(1))
                                       ClickMenu(lMaster, "Unmerge")
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Delete Row")
                                       ClickMenu(New RDColumn(lBlock.GetRows, 2), "Delete Column")
                                       lSteps.Add(Grid(lBlock))
                                   End Sub, "NO")
        Assert.Equal({"1x1", "4x3", "4x3 2.1m", "4x3 2.1m", "3x2"}, lSteps)
    End Sub

    <Fact>
    Public Sub PageSetupSetsLetterLandscapeOnTheReport()
        Dim lDesigner As New RDbReportDesigner
        Dim lSetup As RDReportCommon.RDPageSetup = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True),
                                   Sub(iController)
                                       ' The dialog is modal: a timer fills it in and presses OK.
                                       Dim lTimer As New Timer With {.Interval = 200}
                                       AddHandler lTimer.Tick, Sub()
                                                                   Dim lForm As Form = System.Windows.Forms.Application.OpenForms.OfType(Of RDfPageSetup).FirstOrDefault
                                                                   If lForm Is Nothing Then Return
                                                                   lTimer.Stop()
                                                                   Dim lPaper As ComboBox = DirectCast(lForm.Controls.Find("cmbPaperSize", True)(0), ComboBox)
                                                                   lPaper.SelectedIndex = 1
                                                                   DirectCast(lForm.Controls.Find("cbLandscape", True)(0), CheckBox).Checked = True
                                                                   DirectCast(lForm.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                               End Sub
                                       lTimer.Start()
                                       iController.RDControl.ShowPageSetup()
                                       lTimer.Dispose()
                                       lSetup = iController.Report.PageSetup
                                   End Sub, "NO")
        Assert.Equal(RDReportCommon.eOrientation.Landscape, lSetup.PageOrientation)
        Assert.Equal({1056D, 816D}, {lSetup.Width, lSetup.Height})
    End Sub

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
                                       ClickMenu(New RDColumn(lSecond.GetRows, 1), "Insert Columns", "3\Left")
                                       ClickMenu(lFirst, "Fit")
                                       lFitted = Widths(lFirst)
                                       With iController.Report.PageSetup
                                           lPrintable = CInt(.WidthPixel) - .MarginLeft - .MarginRight
                                       End With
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
                                       Dim lColumn As New RDColumn(lBlock.GetRows, 1) With {.Width = 77}
                                       lSteps.Add(lBlock.ChangeCollectionIndex(2, True) & " " & (iController.Report.Blocks(2) Is lBlock))
                                       Dim lRow As RDRow = RDReportCommon.cRDRow(lBlock.GetRows(1))
                                       lSteps.Add(lRow.ChangeCollectionIndex(3, True) & " " & RDReportCommon.cRDRow(lBlock.GetRows(3)).Height)
                                       lSteps.Add(New RDColumn(lBlock.GetRows, 1).ChangeCollectionIndex(3, True) & " " & Widths(lBlock))
                                       ClickMenu(RDReportCommon.cRDRow(lBlock.GetRows(2)), "Merge")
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
                                       iController.Report.IsModified = True
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "CANCEL"
                                       iController.RDControl.startNewReport()
                                       lSteps.Add(iController.Report.TechName & " " & iController.Report.Blocks.Count)
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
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
                                           lPage.Initialize(RDReportCommon.cRDRow(lBlock.GetRows(1)).GetRowPattern)
                                           Dim lAfter As CheckBox = DirectCast(lPage.Controls.Find("chkpagebreakafter", True)(0), CheckBox)
                                           ' Page header and footer take no page breaks: their box is locked.
                                           If lAfter.Enabled Then lAfter.Checked = True
                                       Next
                                       For Each lBand As Xml.XmlElement In iController.RI_XML_V2_0.GetElementsByTagName("band")
                                           lBands.Add(lBand.GetAttribute("name") & " " & (lBand.SelectSingleNode("pagebreakafter/true") IsNot Nothing))
                                       Next
                                   End Sub, "NO")
        Assert.Equal({"PageHeader False", "Report Section True"}, lBands)
    End Sub

End Class
