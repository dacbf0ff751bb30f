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
        ' Runs the command registered under iID in the designer session through the same
        ' PerformClick path that a user's click takes.
        DesignerSession.Command(iID).PerformClick()
    End Sub

    ''' <summary>
    ''' Clicks the item iText of a menu or its sub-menus.
    ''' </summary>
    Private Shared Function ClickMenu(ByVal iParent As ParentBarItem, ByVal iText As String) As Boolean
        Dim lItem As BarItem = DesignerSession.FindMenuItem(iParent, iText)
        If lItem IsNot Nothing Then lItem.PerformClick()
        ' Reports whether the item was found, so callers can assert on it instead of silently
        ' skipping a missing menu entry.
        Return lItem IsNot Nothing
    End Function

    ''' <summary>The grid of the block at iBlock.</summary>
    Private Shared Function Grid(ByVal iBlock As Integer) As RDGrid
        ' Searches every descendant control of the first open main form; First throws if no grid
        ' has a block whose PositionInCollection equals iBlock.
        Return Descendants(Application.OpenForms.OfType(Of RDfMain).First()).OfType(Of RDGrid).First(Function(iGrid) iGrid.Block.PositionInCollection = iBlock)
    End Function

    ''' <summary>Replays iTrace on a new report; the colour of the result and the difference file.</summary>
    Private Shared Function Replay(ByVal iTrace As String) As String
        ' InputString is set before each command that reads it: cmdNew gets NO, then cmdRunTrace
        ' gets the path of the trace to replay.
        Log.Trace.Unit.InputString = "NO"
        Click("cmdNew")
        Log.Trace.Unit.InputString = iTrace
        Click("cmdRunTrace")
        ' Last picks the most recently opened report form, so a second replay reads its own report
        ' and not the first one's.
        Dim lReport As Form = Application.OpenForms.OfType(Of frmTraceReport).Last()
        ' The difference file lies in an OUTPUT folder beside the trace, for example edited.trc
        ' gives OUTPUT\edited_diff.txt.
        Dim lDiff As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(iTrace), "OUTPUT", Path.GetFileNameWithoutExtension(iTrace) & "_diff.txt"))
        ' A clean replay therefore returns the colour name followed by a bare line feed.
        Return lReport.Controls.Find("pnlStatusAll", True).Single().BackColor.Name & vbLf & lDiff
    End Function

    <Fact>
    Public Sub RecordedTraceReplayedOnANewReportGivesTheSameReport()
        ' A fresh, empty folder makes the Single call on *.trc find exactly the trace recorded
        ' here.
        Dim lFolder As String = Path.Combine(Path.GetTempPath(), "rd_trace_test")
        If Directory.Exists(lFolder) Then Directory.Delete(lFolder, True)
        Directory.CreateDirectory(lFolder)
        Log.Trace.Unit.RD_QueryInpurOfflineFolder = lFolder
        Dim lDesigner As New RDbReportDesigner
        Dim lRecorded As String = Nothing
        Dim lReplays As New List(Of String)
        Try
            ' All steps run inside the callback, which receives the controller while the designer
            ' is shown.
            DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
                Log.Trace.Unit.InputString = "NO"
                Click("cmdNew")
                Click("cmdStartTrace")
                Assert.True(ClickMenu(iController.RDControl.GetXPContextMenu(iController.RDControl.MainDocument.MainPage).ParentBarItem, "Insert Report Section"))
                Assert.True(ClickMenu(iController.RDControl.GetXPContextMenu(Grid(1)).ParentBarItem, "Insert Report Section"))
                ' a click on the first cell of the second section, then its menu
                Dim lContent As Control = Descendants(Grid(2)).First(Function(iControl) iControl.Name = "pctContent")
                ' OnMouseDown is protected, so it is called by reflection to simulate a left click
                ' at (5, 5) without real mouse input.
                Dim lMouseDown As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                lMouseDown.Invoke(lContent, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                ' The context menu comes from the current selection, which the simulated click has
                ' just set.
                Assert.True(ClickMenu(iController.RDControl.MainDocument.CurrentSelection.getContextMenu.ParentBarItem, "Insert Custom Text"))
                ' a click on the text's field, Bold, then the first row's Insert Rows... with 2 / Below
                lMouseDown.Invoke(Descendants(Grid(2)).OfType(Of RDCellButtonBar).Single().Controls.OfType(Of Button).Single(), {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                Click("cmdBold")
                ' Insert Rows reads its answer from InputString, so it must be set before the menu
                ' click; it is recorded as an INFO line.
                Log.Trace.Unit.InputString = "2\Below"
                Assert.True(ClickMenu(RDReportCommon.cRDRow(DesignerSession.Cell(2, 1, 1).Parent).getContextMenu.ParentBarItem, "Insert Rows"))
                Click("cmdStopTrace")
                Dim lTrace As String = Directory.GetFiles(lFolder, "*.trc").Single()
                lRecorded = File.ReadAllText(lTrace)
                lReplays.Add(Replay(lTrace))

                ' a reference edited by hand: a line changed, a line added
                Dim lEdited As String = Path.Combine(lFolder, "edited.trc")
                ' Replacing one line with two makes the edited reference differ from what the
                ' replay produces.
                File.WriteAllText(lEdited, lRecorded.Replace("<DisplayString>[Custom Text]</DisplayString>", "<DisplayString>[Edited Text]</DisplayString>" & vbLf & "<Added />"))
                lReplays.Add(Replay(lEdited))
            End Sub, "")
        Finally
            ' Reset in Finally so a failed assertion doesn't leave later tests writing traces into
            ' this folder.
            Log.Trace.Unit.RD_QueryInpurOfflineFolder = ""
        End Try
        ' Recorded lines are tab-separated: kind, block, then positions, with X where a position
        ' doesn't apply.
        Assert.Contains("PAGE" & vbTab & "1" & vbTab & "X" & vbTab & "X" & vbTab & "Insert Report Section", lRecorded)
        Assert.Contains("GRID" & vbTab & "1" & vbTab & "X" & vbTab & "X" & vbTab & "Insert Report Section", lRecorded)
        Assert.Contains("SELECT" & vbTab & "2" & vbTab & "X" & vbTab & "1-1-1-1", lRecorded)
        Assert.Contains("CELL" & vbTab & "2" & vbTab & "1" & vbTab & "1" & vbTab & "Insert Custom Text", lRecorded)
        ' The selection is recorded again directly before the menu command that acts on it.
        Assert.Contains("SELECT" & vbTab & "2" & vbTab & "X" & vbTab & "1-1-1-1" & Environment.NewLine & "MENU" & vbTab & "cmdBold", lRecorded)
        Assert.Contains("INFO" & vbTab & "2\Below" & Environment.NewLine & "ROW" & vbTab & "2" & vbTab & "1" & vbTab & "X" & vbTab & "Insert Rows", lRecorded)
        ' The first replay matches its own recording: green with an empty difference.
        Assert.Equal("Green" & vbLf, lReplays(0))
        Dim lDiff() As String = lReplays(1).Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("Red", lDiff(0))
        ' Colour plus three difference lines: the two reference lines marked with a minus and the
        ' replayed Custom Text line marked with a plus.
        Assert.Equal(4, lDiff.Length)
        Assert.Matches("^- +\d+: .*\[Edited Text\]", lDiff(1))
        Assert.Matches("^- +\d+: <Added />", lDiff(2))
        Assert.Matches("^\+ +\d+: .*\[Custom Text\]", lDiff(3))
    End Sub

End Class
