Imports System.IO
Imports System.Linq
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools.XPMenus

''' <summary>
''' Recording of the user's steps and their replay (RD/TRACE).
''' </summary>
Public Class TraceTests

    ''' <summary>
    ''' Clicks the main window's item iID as the user does.
    ''' </summary>
    Private Shared Sub Click(ByVal iID As String)
        DesignerSession.Command(iID).PerformClick()
    End Sub

    ''' <summary>
    ''' Clicks the item iText of a menu or its sub-menus.
    ''' </summary>
    Private Shared Function ClickMenu(ByVal iParent As ParentBarItem, ByVal iText As String) As Boolean
        Dim lItem As BarItem = DesignerSession.FindMenuItem(iParent, iText)
        If lItem IsNot Nothing Then lItem.PerformClick()
        Return lItem IsNot Nothing
    End Function

    Private Shared Function LastCell() As RDCell
        Dim lBlocks As RDBlocks = RDReportCommon.Controller.Report.Blocks
        Dim lBlock As RDBlock = RDReportCommon.cRDBlock(lBlocks(lBlocks.Count))
        Return RDReportCommon.cRDCell(RDReportCommon.cRDRow(lBlock.GetRows(1)).getCells(1))
    End Function

    <Fact>
    Public Sub RecordedTraceReplayedOnANewReportGivesTheSameReport()
        Dim lFolder As String = Path.Combine(Path.GetTempPath(), "rd_trace_test")
        If Directory.Exists(lFolder) Then Directory.Delete(lFolder, True)
        Directory.CreateDirectory(lFolder)
        Log.Trace.Unit.RD_QueryInpurOfflineFolder = lFolder
        Dim lDesigner As New RDbReportDesigner
        Dim lRecorded As String = Nothing
        Dim lReport As Form = Nothing
        Dim lComponents As Integer
        Try
            DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                Log.Trace.Unit.InputString = "NO"
                Click("cmdNew")
                Click("cmdStartTrace")
                Click("cmdInsertSection")
                Assert.True(ClickMenu(LastCell().getContextMenu.ParentBarItem, "Insert Custom Text"))
                Assert.True(ClickMenu(LastCell().getContextMenu.ParentBarItem, "Center"))
                Log.Trace.Unit.InputString = Path.Combine(lFolder, "saved.xml")
                Click("cmdSaveToFile")
                Click("cmdStopTrace")
                lRecorded = File.ReadAllText(Directory.GetFiles(lFolder, "*.trc").Single())

                Log.Trace.Unit.InputString = "NO"
                Click("cmdNew")
                Log.Trace.Unit.InputString = Directory.GetFiles(lFolder, "*.trc").Single()
                Click("cmdRunTrace")
                lComponents = LastCell().Components.Count
                lReport = Application.OpenForms.OfType(Of frmTraceReport).Single()
                Assert.Equal(System.Drawing.Color.Green, lReport.Controls.Find("pnlStatusAll", True).Single().BackColor)

                ' replayed again on the report it made, the report differs from the reference
                Log.Trace.Unit.InputString = Directory.GetFiles(lFolder, "*.trc").Single()
                Click("cmdRunTrace")
                lReport = Application.OpenForms.OfType(Of frmTraceReport).Last()
                Assert.Equal(System.Drawing.Color.Red, lReport.Controls.Find("pnlStatusAll", True).Single().BackColor)
            End Sub, "")
        Finally
            Log.Trace.Unit.RD_QueryInpurOfflineFolder = ""
        End Try
        Assert.Contains("MENU" & vbTab & "cmdInsertSection", lRecorded)
        Assert.Contains("Insert Custom Text", lRecorded)
        Assert.Equal(1, lComponents)
    End Sub

End Class
