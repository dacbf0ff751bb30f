Imports System.Linq
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools.XPMenus

''' <summary>
''' Cell contents, formats, clipboard, conditional formatting and hierarchy jobs in the designer's window.
''' </summary>
Public Class CellsTests

    <Fact>
    Public Sub TextImageAndChartGoIntoACellAndAreDeletedAgain()
        Dim lDesigner As New RDbReportDesigner
        Dim lCounts As New List(Of Integer)
        Dim lXml As String = Nothing
        Dim lChartXml As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 1, 1)
                                                                 Dim lControl As RDControl = SelectInPage(lCell)
                                                                 lControl.InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                                                                 ' offline queries are read outside the unit-test mode, its answers are used from here on;
                                                                 ' the MIME browser answers with an image of 50 x 40; no resize of the cell
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "logo_gif\50\40\NO"
                                                                 lControl.InsertIntoCell(RDCellComponent.eComponentType.Image)
                                                                 lControl.InsertIntoCell(RDCellComponent.eComponentType.BWChart)
                                                                 Dim lChart As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components(lCell.Components.Count))
                                                                 lChart.LaunchChartEditior()
                                                                 lChartXml = lChart.ChartXML
                                                                 lCounts.Add(lCell.Components.Count)
                                                                 lXml = iController.SerializeReport.OuterXml
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 ClickMenu(lChart.getContextMenu, "Delete Field")
                                                                 lCounts.Add(lCell.Components.Count)
                                                                 com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                 ClickMenu(SelectInPage(lCell).MainDocument.CurrentSelection.RDElement.getContextMenu, "Delete Contents")
                                                                 lCounts.Add(lCell.Components.Count)
                                                                 com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                             End Sub)
        Assert.Equal({4, 3, 0}, lCounts)
        Assert.Contains("[Custom Text]", lXml)
        Assert.Contains("logo_gif", lXml)
        Assert.StartsWith("<ChartCustomizing>", lChartXml)
    End Sub

    <Fact>
    Public Sub ToolbarFormatsAndThemesApplyToTheSelectedCell()
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lCell As RDCell = Cell(1, 1, 1)
                                                                 Dim lControl As RDControl = SelectInPage(lCell)
                                                                 Dim lWeight As RDTextStyle.eFontWeight = lCell.FormatForToolbarCommands.FontWeight
                                                                 lControl.FormatBIU("bold")
                                                                 lSeen.Add((lCell.FormatForToolbarCommands.FontWeight <> lWeight).ToString)
                                                                 SelectInPage(lCell)
                                                                 lControl.FormatFont("cmdFont", "Courier New")
                                                                 lControl.FormatFont("cmdFontSize", "14")
                                                                 lControl.FormatSetAlignment(RDCellStyle.eHAlignVal.Right)
                                                                 lControl.FormatSetBorder(RDReportCommon.eBorderOrientation.All)
                                                                 Dim lFormat As RDFormat = lCell.FormatForToolbarCommands
                                                                 lSeen.Add(lFormat.FontFamily & " " & lFormat.FontSize & " " & lFormat.HorizontalAlign.ToString & " " & lFormat.CellStyle.BorderStyleTop.ToString)
                                                                 lControl.SwitchTheme("Ocean")
                                                                 lSeen.Add(RDReportCommon.DefaultDetailTextStyle.FontFamily & " " & Cell(1, 1, 2).Components(1).VisibleFormat.TextStyle.FontFamily)
                                                             End Sub)
        Assert.Equal({"True", "Courier New 14 Right Solid", "Verdana Verdana"}, lSeen)
    End Sub

    <Fact>
    Public Sub CopiedCellIsPastedIntoAnother()
        Dim lDesigner As New RDbReportDesigner
        Dim lCounts As New List(Of Integer)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                                                                 Dim lSource As RDCell = Cell(1, 1, 1)
                                                                 Dim lTarget As RDCell = Cell(1, 1, 2)
                                                                 SelectInPage(lSource).InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                                                                 SelectInPage(lSource).Copy()
                                                                 lCounts.Add(lTarget.Components.Count)
                                                                 SelectInPage(lTarget).Paste()
                                                                 lCounts.Add(lTarget.Components.Count)
                                                             End Sub)
        Assert.Equal(1, lCounts(0))
        Assert.Equal(1 + 2, lCounts(1))
    End Sub

    <Fact>
    Public Sub HierarchyLevelsAndAMemberRuleGetTheirRowPatterns()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lPatterns As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run("ZSALES_REGION_Q01", ""), Sub(iController)
                                                                                      Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                                                                      Dim lRow As RDRow = lBlock.GetRows.Values.OfType(Of RDRow).First(Function(iRow) iRow.Level >= 1)
                                                                                      Dim lSection As RDSection = RDReportCommon.cRDSection(lRow.GetRowPattern.Parent)
                                                                                      Dim lControl As RDControl = SelectInPage(lRow)
                                                                                      lControl.InsertHierRowpatterns(True)
                                                                                      ' the member selector picks France
                                                                                      com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                                                      WhenDialog(Sub(iForm)
                                                                                                     iForm.Controls.OfType(Of ListView).First.Items(1).Selected = True
                                                                                                     iForm.DialogResult = DialogResult.OK
                                                                                                 End Sub)
                                                                                      SelectInPage(lRow).InsertRule()
                                                                                      com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                                      For Each lPattern As RDRowpattern In lSection.RowPatterns.Values
                                                                                          lPatterns.Add(lPattern.Name)
                                                                                      Next
                                                                                  End Sub, "NO")
        Assert.Contains("Level_1", lPatterns)
        Assert.Contains("0COUNTRY_FR", lPatterns)
        Assert.Equal(1, lPatterns.Where(Function(iName) iName = "ZREGIONS_Rest").Count)
    End Sub

End Class
