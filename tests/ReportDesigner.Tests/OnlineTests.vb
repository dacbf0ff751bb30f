Imports System.IO
Imports System.Linq
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner
Imports com.sap.bi.et.wad.hosted

''' <summary>
''' The designer's jobs against the server stand-in: save, open (with its lock), delete, the hand-back
''' to the web application designer and data providers picked on the server.
''' </summary>
Public Class OnlineTests

    ''' <summary>
    ''' Answers the next open/save dialog of the server: notes the technical names it lists, puts iName
    ''' (and iText, to save) into its fields and presses OK.
    ''' </summary>
    Private Shared Function AnswerDialog(ByVal iName As String, Optional ByVal iText As String = Nothing) As List(Of String)
        ' The handler fills this list, and the same list is returned before any dialog appears.
        ' Its entries show up only once the dialog has been answered, so callers read it after the
        ' step that opens the dialog, as the lock test does with lListed.
        Dim lListed As New List(Of String)
        DesignerSession.WhenDialog(Sub(lDialog)
            ' Only the first ListView of the dialog is read, and First() throws if the dialog has
            ' none.
            For Each lItem As ListViewItem In lDialog.Controls.OfType(Of ListView).First().Items
                lListed.Add(lItem.Text)
            Next
            ' The text boxes are taken in the order of the dialog's control collection: the first
            ' gets the technical name and the second the description. When iText is Nothing, as
            ' when opening a report, the second box is left as it was.
            Dim lBoxes As List(Of TextBox) = lDialog.Controls.OfType(Of TextBox).ToList()
            lBoxes(0).Text = iName
            If iText IsNot Nothing Then lBoxes(1).Text = iText
            ' The button must be captioned exactly "OK". First throws if no button matches, which
            ' ends the dialog step with an error instead of leaving the dialog open.
            lDialog.Controls.OfType(Of Button).First(Function(iButton) iButton.Text = "OK").PerformClick()
        End Sub)
        Return lListed
    End Function

    ''' <summary>Starts the designer online on iQuery and saves the new report under a new name, which it returns.</summary>
    Private Shared Function SaveNewReport(ByVal iQuery As String) As String
        ' Every online start repeats these two steps: log on, then clear the offline flag. Without
        ' them, Run would go the offline way and no server dialogs would appear.
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        ' The timestamp gives 15 digits, so the name has 6 + 15 = 21 characters. Runs at least a
        ' millisecond apart get different reports on the server.
        Dim lName As String = "ZTONL_" & DateTime.Now.ToString("yyMMddHHmmssfff")
        Dim lDesigner As New RDbReportDesigner
        ' The last argument answers the questions asked while the window closes. The tests pass
        ' "NO" to leave without saving and "YES" to save, as the exit test shows.
        DesignerSession.WhileShown(Sub() lDesigner.Run(iQuery, ""),
                                   Sub(iController)
                                       AnswerDialog(lName, "Online test report")
                                       ' The dialog handler is registered before this call because
                                       ' SaveToBackend is what opens the save dialog. False here
                                       ' is passed as it stands, and the call must report success.
                                       Assert.True(iController.SaveToBackend(False))
                                   End Sub, "NO")
        Assert.Equal(lName, lDesigner.ReportName)
        Assert.Equal("Online test report", lDesigner.ReportText)
        ' A new report saved this way is expected to keep width 794 and height 1122.
        Assert.Equal({794, 1122}, {lDesigner.ReportWidth, lDesigner.ReportHeight})
        Return lName
    End Function

    <Fact>
    Public Sub ASavedReportOnlyLookedAtClosesWithoutAsking()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        Dim lSteps As New List(Of String)
        ' Setting ReportName before Run() makes the designer open that saved report instead of
        ' starting a new one.
        Dim lViewer As New RDbReportDesigner With {.ReportName = lName}
        DesignerSession.WhileShown(Sub() lViewer.Run(),
                                   Sub(iController)
                                       lSteps.Add(iController.Report.TechName)
                                       ' two cells and a field clicked, which changes nothing
                                       Dim lLabels As List(Of RDHierCellLabel) = DesignerSession.Descendants(iController.RDControl).OfType(Of RDHierCellLabel).Take(2).ToList
                                       For Each lLabel As RDHierCellLabel In lLabels
                                           ' Each label is pressed at its corner point (1, 1).
                                           ' This is a click that selects without editing.
                                           EditTests.PressPicture(lLabel, 1, 1)
                                       Next
                                       ' The second label is pressed again at x = 20 and half its
                                       ' height. For example, a label 30 pixels high is pressed at
                                       ' y = 15 because of the integer division.
                                       EditTests.PressPicture(lLabels(1), 20, lLabels(1).Height \ 2)
                                       ' Report > Close; a question whether to save would be cancelled and keep the report
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "CANCEL"
                                       iController.RDControl.startNewReport()
                                       ' The answer is set back to "NO" right after, so the
                                       ' questions raised when the window closes are declined.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                       lSteps.Add(iController.Report.TechName)
                                   End Sub, "NO")
        ' "NEW_REPORT" can only follow when no save question was asked. A cancelled question would
        ' have kept lName as the second entry.
        Assert.Equal({lName, "NEW_REPORT"}, lSteps)
    End Sub

    <Fact>
    Public Sub SavedReportIsListedOpenedLockedAndDeleted()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        ' An empty owner means the window closed by SaveNewReport has already released its lock.
        Assert.Equal("", LocalServer.LockOwner("ERPT", lName))

        ' Opened from the server's list: the report is locked for this session while it is open.
        Dim lListed As List(Of String) = Nothing
        Dim lDesigner As New RDbReportDesigner
        DesignerSession.WhileShown(Sub() lDesigner.Run(),
                                   Sub(iController)
                                       ' The answer is registered before LoadReport opens the
                                       ' server's list. lListed is therefore filled when it is
                                       ' checked after the window closes.
                                       lListed = AnswerDialog(lName)
                                       iController.LoadReport()
                                       Assert.Equal(lName, iController.Report.TechName)
                                       Assert.False(iController.Report.IsNew)
                                       ' While the report is open, the lock belongs to this test's
                                       ' own session.
                                       Assert.Equal(LocalServer.Session, LocalServer.LockOwner("ERPT", lName))
                                   End Sub, "NO")
        Assert.Contains(lName, lListed)
        ' Closing the designer window releases the lock, so the owner is empty again.
        Assert.Equal("", LocalServer.LockOwner("ERPT", lName))

        ' Locked by another session: refused, a new report opens instead.
        Dim lLock As String = Path.Combine(LocalServer.SubFolder("Locks"), "ERPT_" & lName & ".lock")
        ' The file names another session and another user, with this process's id. The designer
        ' must therefore see the report as locked by someone else.
        File.WriteAllText(lLock, "other " & Process.GetCurrentProcess().Id & " OTHERUSER")
        Dim lRefused As New RDbReportDesigner With {.ReportName = lName}
        Dim lOpened As String = Nothing
        ' Whatever report the designer shows instead of the refused one is recorded here.
        DesignerSession.WhileShown(Sub() lRefused.Run(), Sub(iController) lOpened = iController.Report.TechName, "NO")
        ' The lock file is deleted before the assertion, so the delete step below can open the
        ' report again.
        File.Delete(lLock)
        Assert.NotEqual(lName, lOpened)

        ' Opened by name and deleted on the server.
        Dim lDeleted As New RDbReportDesigner With {.ReportName = lName}
        DesignerSession.WhileShown(Sub() lDeleted.Run(),
                                   Sub(iController)
                                       Assert.Equal(lName, iController.Report.TechName)
                                       ' After the deletion the controller holds a new report,
                                       ' which is why IsNew turns true.
                                       iController.DeleteReport()
                                       Assert.True(iController.Report.IsNew)
                                       ' The page shows the new empty report, not the grids of the deleted one.
                                       Assert.Empty(iController.RDControl.MainDocument.MainPage.Controls.OfType(Of RDGridDyn))
                                   End Sub, "YES\NO")
        ' The report's folder on the server is gone after the delete. Unlike the other tests, no
        ' cleanup is needed here.
        Assert.False(Directory.Exists(Path.Combine(LocalServer.SubFolder("Reports"), lName)))
    End Sub

    <Fact>
    Public Sub RunFromWADHandsBackTheDataSourcesWithTheirCookies()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        Dim lDesigner As New RDbReportDesigner With {.ReportName = lName}
        ' The host hands in one query data source with a cookie. The designer must return the
        ' cookie unchanged.
        Dim lSource As New IMultiDataProviderHostedForm.DataSource With {.TechName = "ZPL_STATIC_Q01", .Cookie = "COOKIE_1"}
        lDesigner.DATA_SOURCES_MAPPING = New IMultiDataProviderHostedForm.DataSource() {lSource}
        Dim lResult As DialogResult
        ' RunFromWAD returns the dialog result that the host receives. It is captured here and
        ' checked after the window closes.
        DesignerSession.WhileShown(Sub() lResult = lDesigner.RunFromWAD(), Sub(iController) Assert.Equal(lName, iController.Report.TechName), "NO")
        Assert.Equal(DialogResult.OK, lResult)
        ' The mapping comes back in the same property as an array. Single() requires exactly one
        ' data source for the one query of the report.
        Dim lBack As IMultiDataProviderHostedForm.DataSource = DirectCast(lDesigner.DATA_SOURCES_MAPPING, IMultiDataProviderHostedForm.DataSource()).Single()
        ' The type of data provider is filled in on the way back, although the source handed in
        ' did not set it.
        Assert.Equal(IMultiDataProviderHostedForm.DataSource.EnumDPType.Query, lBack.DPType)
        Assert.Equal("ZPL_STATIC_Q01", lBack.TechName)
        Assert.Equal("COOKIE_1", lBack.Cookie)
        ' The saved report is removed so later runs do not list it.
        Directory.Delete(Path.Combine(LocalServer.SubFolder("Reports"), lName), True)
    End Sub

    <Fact>
    Public Sub QueryViewPickedOnTheServerIsInsertedAsDataProvider()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lQueries As New List(Of RDQuery)
        DesignerSession.WhileShown(Sub() lDesigner.Run("ZPL_STATIC_Q01", ""),
                                   Sub(iController)
                                       ' The answer must be registered before
                                       ' InsertSectionWithDataProvider opens the server's picker.
                                       AnswerDialog("ZSALES_VIEW_MATERIAL")
                                       Assert.True(iController.InsertSectionWithDataProvider())
                                       ' The queries are copied while the window is shown, so the
                                       ' assertions after it closes work on that copy.
                                       lQueries.AddRange(RDReportCommon.QueryCollection.Values.Cast(Of RDQuery))
                                       ' Two dynamic blocks means one for the query the designer
                                       ' started on and one for the picked view.
                                       Assert.Equal(2, iController.Report.getDynamicBlocks.Count)
                                   End Sub, "NO")
        Assert.Equal({"ZPL_STATIC_Q01", "ZSALES_VIEW_MATERIAL"}, lQueries.Select(Function(iQuery) iQuery.QueryName).ToArray())
        ' The view is the second entry, following the order asserted above.
        Assert.True(lQueries(1).IsQueryView)
    End Sub

    ''' <summary>The static sections of the report as the server keeps it.</summary>
    Private Shared Function SavedStaticSections(ByVal iName As String) As Integer
        ' The report is read from Reports\<name>\Designer.xml. A report that was never saved makes
        ' this throw.
        Dim lXml As String = File.ReadAllText(Path.Combine(Path.Combine(LocalServer.SubFolder("Reports"), iName), "Designer.xml"))
        ' Splitting on the tag yields one more part than there are occurrences. For example,
        ' "a<staticBlock b<staticBlock c" gives 3 parts, so 2 sections.
        Return lXml.Split({"<staticBlock"}, StringSplitOptions.None).Length - 1
    End Function

    <Fact>
    Public Sub ExitAsksToSaveCancelKeepsTheWindowAndTheLockNoUnlocksYesSaves()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        Dim lSteps As New List(Of String)
        ' Call is needed because the statement begins with New. It lets the object be created and
        ' run in one expression.
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner With {.ReportName = lName}.Run(),
                                   Sub(iController)
                                       ' Inserting a section changes the report, so leaving now
                                       ' must ask whether to save.
                                       iController.RDControl.InsertSection("static")
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "CANCEL"
                                       ' The save question is answered CANCEL. Exit must then
                                       ' stop, which the next step checks as "True True": a
                                       ' visible main window and the lock still held by this
                                       ' session.
                                       DesignerSession.Command("cmdExit").PerformClick()
                                       lSteps.Add(System.Windows.Forms.Application.OpenForms.OfType(Of RDfMain).Any(Function(iForm) iForm.Visible) & " " & (LocalServer.LockOwner("ERPT", lName) = LocalServer.Session))
                                       ' From here on the answer is "NO", so the window closes
                                       ' without saving.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                   End Sub, "NO")
        ' The owner is empty after closing, so the entry starts with a space. The unsaved section
        ' leaves 0 static sections, giving " 0".
        lSteps.Add(LocalServer.LockOwner("ERPT", lName) & " " & SavedStaticSections(lName))
        ' This time the closing question is answered "YES". The inserted section is saved and the
        ' lock is released again, giving " 1".
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner With {.ReportName = lName}.Run(),
                                   Sub(iController) iController.RDControl.InsertSection("static"), "YES")
        lSteps.Add(LocalServer.LockOwner("ERPT", lName) & " " & SavedStaticSections(lName))
        ' The folder is deleted before the assertion so a failed comparison does not leave it on
        ' the server.
        Directory.Delete(Path.Combine(LocalServer.SubFolder("Reports"), lName), True)
        Assert.Equal({"True True", " 0", " 1"}, lSteps)
    End Sub

    <Fact>
    Public Sub SaveAsGoesOnUnderTheNewNameAndReleasesTheOldLockThenSaveWritesThere()
        Dim lOld As String = SaveNewReport("ZPL_STATIC_Q01")
        ' The new name is the old one with "_AS" appended, so it is unique as long as the old name
        ' is.
        Dim lNew As String = lOld & "_AS"
        Dim lSteps As New List(Of String)
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner With {.ReportName = lOld}.Run(),
                                   Sub(iController)
                                       ' The answer for the Save As dialog is registered before
                                       ' the command opens it.
                                       AnswerDialog(lNew, "Saved as")
                                       DesignerSession.Command("cmdSaveAs").PerformClick()
                                       ' The expected result is lNew, then an empty owner for the
                                       ' old name, then True for the new one. After Save As, the
                                       ' designer works on the new report and holds only its lock.
                                       lSteps.Add(iController.Report.TechName & " " & LocalServer.LockOwner("ERPT", lOld) & "|" & (LocalServer.LockOwner("ERPT", lNew) = LocalServer.Session))
                                       DesignerSession.Command("cmdInsertSection").PerformClick()
                                       DesignerSession.Command("cmdSave").PerformClick()
                                       ' "1 0" shows that cmdSave wrote the inserted section to
                                       ' the new report and left the old one untouched.
                                       lSteps.Add(SavedStaticSections(lNew) & " " & SavedStaticSections(lOld))
                                   End Sub, "NO")
        ' Both saved reports are removed.
        For Each lName As String In {lOld, lNew}
            Directory.Delete(Path.Combine(LocalServer.SubFolder("Reports"), lName), True)
        Next
        Assert.Equal({lNew & " |True", "1 0"}, lSteps)
    End Sub

    <Fact>
    Public Sub HandOversToTheSuitesToolsAreBuiltFromTheReportsOwnName()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        ' Trace output goes into lLog through this listener for the duration of the window. The
        ' hand-overs are checked from this text.
        Dim lLog As New StringWriter
        Dim lListener As New TextWriterTraceListener(lLog)
        Trace.Listeners.Add(lListener)
        ' The Finally removes the listener and the report even when a command throws. Otherwise
        ' the listener would keep collecting in later tests.
        Try
            DesignerSession.WhileShown(Sub() Call New RDbReportDesigner With {.ReportName = lName}.Run(),
                                       Sub(iController)
                                           ' The eight commands are clicked in this order, and
                                           ' each one writes its launch, publish or help line to
                                           ' the trace.
                                           For Each lID As String In {"cmdExecute", "cmdPrintPreview", "cmdPublishToRole", "cmdPublishToPCD", "cmdLaunchBroadcaster", "cmdLaunchQueryDesigner", "cmdLaunchWebAnalyzer", "cmdShowDocumentation"}
                                               DesignerSession.Command(lID).PerformClick()
                                           Next
                                       End Sub, "NO")
        Finally
            Trace.Listeners.Remove(lListener)
            Directory.Delete(Path.Combine(LocalServer.SubFolder("Reports"), lName), True)
        End Try
        Dim lText As String = lLog.ToString()
        ' All fragments except the query-designer and help ones are built from the report's own
        ' name. The two query lines use the name of the query the report was started on.
        For Each lExpected As String In {"Launch: http://localhost:8000/bw/report?name=" & lName & "&VARIABLE_SCREEN=X&DUMMY=",
                                         "Launch: http://localhost:8000/bw/report?name=" & lName & "&BI_COMMAND_1-BI_COMMAND_TYPE=EXPORT&",
                                         "Server: " & lName & " published into folder PERSONAL",
                                         "Launch: http://localhost:8000/bw/broadcaster?name=" & lName & "&type=report&START_WIZARD=X&DISTRIBUTION_TYPE=PCD_EXPORT&",
                                         "Launch: http://localhost:8000/bw/broadcaster?name=" & lName & "&type=report&sap-language=EN",
                                         "open query 'ZPL_STATIC_Q01'",
                                         "Launch: http://localhost:8000/bw/query?name=ZPL_STATIC_Q01&sap-language=EN",
                                         "Help: http://localhost:8000/help/designer?sap-language=EN"}
            Assert.Contains(lExpected, lText)
        Next
    End Sub

    <Fact>
    Public Sub CommandsAreEnabledByTheSelectionAndTheReport()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        ' This name is used only when the report is saved at the end of the step.
        Dim lName As String = "ZTONL_" & DateTime.Now.ToString("yyMMddHHmmssfff")
        Dim lStates As New List(Of String)
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       ' For seven commands, lState records either the ID without
                                       ' its "cmd" prefix (Substring(3)) or "-" when the command
                                       ' is disabled. For example, an enabled cmdMergeCells
                                       ' becomes "MergeCells".
                                       Dim lState As Action = Sub() lStates.Add(String.Join(" ", {"cmdDeleteReport", "cmdInsertPageHeader", "cmdInsertPageFooter", "cmdMergeCells", "cmdUnmergeCells", "cmdInsertRule", "cmdCheckDataprovider"}.Select(Function(iID) If(DesignerSession.Command(iID).Enabled, iID.Substring(3), "-"))))
                                       ' Blocks is indexed from 1 here, and block 1 is the section
                                       ' of the query the designer started on.
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                       ' a row below a group of the dynamic query
                                       Dim lRow As Integer = lBlock.GetRows.Values.OfType(Of RDRow).ToList().FindIndex(Function(iRow) iRow.Level > 0) + 1
                                       DesignerSession.SelectInGrid(lBlock, Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(lRow, 1, lRow, 1))
                                       ' With one cell selected, the page header, page footer and
                                       ' rule commands are enabled.
                                       lState()
                                       ' Once a page header exists, cmdInsertPageHeader shows "-"
                                       ' in every later state.
                                       DesignerSession.Command("cmdInsertPageHeader").PerformClick()
                                       ' Selecting two cells of the row enables merging.
                                       DesignerSession.SelectInGrid(lBlock, Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(lRow, 1, lRow, 2))
                                       lState()
                                       DesignerSession.Command("cmdMergeCells").PerformClick()
                                       ' After the merge, the single merged cell offers unmerge
                                       ' and a rule.
                                       DesignerSession.SelectInGrid(lBlock, Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(lRow, 1, lRow, 1))
                                       lState()
                                       ' a section of a static query
                                       AnswerDialog("ZPL_STATIC_Q01")
                                       DesignerSession.Command("cmdInsertSectionQuery").PerformClick()
                                       Dim lStatic As RDBlock = iController.Report.getDynamicBlocks.Values.OfType(Of RDBlock).First(Function(iBlock) iBlock.Query.QueryName = "ZPL_STATIC_Q01")
                                       DesignerSession.SelectInGrid(lStatic, Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(1, 1, 1, 1))
                                       lState()
                                       ' After the save, only the saved report shows DeleteReport
                                       ' as enabled.
                                       AnswerDialog(lName, "Enable rules")
                                       DesignerSession.Command("cmdSave").PerformClick()
                                       lState()
                                   End Sub, "NO")
        ' The saved report is removed before the states are compared.
        Directory.Delete(Path.Combine(LocalServer.SubFolder("Reports"), lName), True)
        Assert.Equal({"- InsertPageHeader InsertPageFooter - - InsertRule -",
                      "- - InsertPageFooter MergeCells - - -",
                      "- - InsertPageFooter - UnmergeCells InsertRule -",
                      "- - InsertPageFooter - - - CheckDataprovider",
                      "DeleteReport - InsertPageFooter - - - -"}, lStates)
    End Sub

    <Fact>
    Public Sub FlatAndHierarchyRulesKeepTheirMembersWhenTheReportIsSavedAndOpenedAgain()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lName As String = "ZTONL_" & DateTime.Now.ToString("yyMMddHHmmssfff")
        Dim lSaid As New List(Of String)
        ' a rule for the first row of a group in block iBlock: the member selector picks its iItem-th member; the question to overwrite is answered No
        Dim lRule As Action(Of RDController, Integer, Integer) = Sub(iController, iBlock, iItem)
                                                                     Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(iBlock))
                                                                     com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay = ""
                                                                     com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
                                                                     WhenDialog(Sub(iForm)
                                                                                    ' iItem indexes the dialog's member list from 0.
                                                                                    ' Setting DialogResult closes the dialog as if OK
                                                                                    ' had been pressed.
                                                                                    iForm.Controls.OfType(Of ListView).First.Items(iItem).Selected = True
                                                                                    iForm.DialogResult = DialogResult.OK
                                                                                    com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                                                                                End Sub)
                                                                     ' The rule is inserted on the first row of Level 1
                                                                     ' or more in the block. This means the same row on
                                                                     ' each call for a given block.
                                                                     SelectInPage(lBlock.GetRows.Values.OfType(Of RDRow).First(Function(iRow) iRow.Level >= 1)).InsertRule()
                                                                     lSaid.Add(iBlock & " " & com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay.Contains("overwrite the existing conditional formatting"))
                                                                 End Sub
        ' Germany for the countries of the flat query, France for the countries of the hierarchy
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run("KM_ENTERPRISEREPORTING", ""),
                                   Sub(iController)
                                       ' The region query becomes block 2 next to the started
                                       ' query in block 1.
                                       AnswerDialog("ZSALES_REGION_Q01")
                                       Assert.True(iController.InsertSectionWithDataProvider())
                                       lRule(iController, 1, 0)
                                       lRule(iController, 2, 1)
                                       ' The save dialog answer is registered before cmdSave asks
                                       ' for a name.
                                       AnswerDialog(lName, "Rules")
                                       DesignerSession.Command("cmdSave").PerformClick()
                                   End Sub, "NO")
        ' reopened: both members ask again, Japan is a new rule; saved once more
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner With {.ReportName = lName}.Run(),
                                   Sub(iController)
                                       ' Repeating the same members after reopening must raise the
                                       ' overwrite question. That happens only if the rules came
                                       ' back from the saved report.
                                       lRule(iController, 1, 0)
                                       lRule(iController, 2, 1)
                                       ' Member index 3 of block 1 has no rule yet, so no question
                                       ' is raised.
                                       lRule(iController, 1, 3)
                                       DesignerSession.Command("cmdSave").PerformClick()
                                   End Sub, "NO")
        ' Reads a named file from the saved report's folder on the server.
        Dim lSaved As Func(Of String, String) = Function(iFile) File.ReadAllText(Path.Combine(Path.Combine(LocalServer.SubFolder("Reports"), lName), iFile))
        Dim lDesignerXml As String = lSaved("Designer.xml")
        Dim lItemXml As String = lSaved("ReportItem.xml")
        Directory.Delete(Path.Combine(LocalServer.SubFolder("Reports"), lName), True)
        ' Each block's first rule gives False, the reopened repeats give True, and the new member
        ' gives False.
        Assert.Equal({"1 False", "2 False", "1 True", "2 True", "1 False"}, lSaid)
        ' The flat member is kept in both saved files, and the hierarchy member is kept as a node
        ' of its level.
        Assert.Contains("<StructMember>DE</StructMember>", lDesignerXml)
        Assert.Contains("<stringconstant>DE</stringconstant>", lItemXml)
        Assert.Contains("<HierNode NodeValue=""FR"" Level=""-1"">0COUNTRY</HierNode>", lDesignerXml)
        Assert.Contains("<StructMember>JP</StructMember>", lDesignerXml)
    End Sub

    <Fact>
    Public Sub AChartTakesADataProviderOfItsOwnAndOnlyAnUnusedQueryIsRemoved()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lSteps As New List(Of String)
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run("ZPL_STATIC_Q01", ""),
                                   Sub(iController)
                                       ' The names of all queries in the collection, joined by
                                       ' spaces.
                                       Dim lQueries As Func(Of String) = Function() String.Join(" ", RDReportCommon.QueryCollection.Values.Cast(Of RDQuery).Select(Function(iQuery) iQuery.QueryName))
                                       DesignerSession.Command("cmdInsertSection").PerformClick()
                                       ' The new section is the last block because Blocks is
                                       ' indexed from 1 up to Count.
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(iController.Report.Blocks.Count))
                                       ' The first cell of the new section's first row, which the
                                       ' chart is inserted into.
                                       Dim lCell As RDCell = RDReportCommon.cRDCell(RDReportCommon.cRDRow(lBlock.GetRows(1)).getCells(1))
                                       DesignerSession.SelectInGrid(lBlock, Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(1, 1, 1, 1))
                                       DesignerSession.Command("cmdInsertChart").PerformClick()
                                       ' The chart is the cell's last component, added by
                                       ' cmdInsertChart.
                                       Dim lChart As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components(lCell.Components.Count))
                                       ' the chart's page: "..." picks a data provider on the server
                                       Dim lContainer As RdPropertyContainer = CType(iController.RDControl.Controls.Find("RdPropertyContainer", True)(0), RdPropertyContainer)
                                       ' The property page is filled for the chart before its data
                                       ' provider button is pressed.
                                       lContainer.Initialize(lChart)
                                       ' The answer is registered before the button opens the
                                       ' server's picker.
                                       AnswerDialog("KM_ENTERPRISEREPORTING")
                                       CType(lContainer.Controls.Find("cmdChangeDataProvider", True)(0), Button).PerformClick()
                                       ' The expected result is two queries,
                                       ' KM_ENTERPRISEREPORTING as the chart's query, and still 2
                                       ' blocks. The chart's query adds no section.
                                       lSteps.Add(lQueries() & " " & RDReportCommon.getFromQueryCollection(lChart.CellContext.QueryID).QueryName & " " & iController.Report.Blocks.Count)
                                       ' Field Catalog > query node > Remove Query on each query: used queries stay
                                       Dim lRemoveAll As Action = Sub()
                                                                      ' ToList takes a copy because removing a query
                                                                      ' changes the collection while it is iterated. Each
                                                                      ' removal is confirmed with "YES".
                                                                      For Each lQuery As RDQuery In RDReportCommon.QueryCollection.Values.Cast(Of RDQuery).ToList()
                                                                          com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "YES"
                                                                          DesignerSession.FindMenuItem(lQuery.ContextMenu.ParentBarItem, "Remove Query").PerformClick()
                                                                      Next
                                                                      lSteps.Add(lQueries())
                                                                  End Sub
                                       ' The first pass keeps both queries, one used by a section
                                       ' and one by the chart.
                                       lRemoveAll()
                                       DesignerSession.FindMenuItem(lChart.getContextMenu.ParentBarItem, "Delete Field").PerformClick()
                                       ' With the chart deleted, the second pass removes its query
                                       ' and keeps the section's.
                                       lRemoveAll()
                                       ' The answer is set back to "NO" for the closing questions.
                                       com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                   End Sub, "NO")
        Assert.Equal({"ZPL_STATIC_Q01 KM_ENTERPRISEREPORTING KM_ENTERPRISEREPORTING 2", "ZPL_STATIC_Q01 KM_ENTERPRISEREPORTING", "ZPL_STATIC_Q01"}, lSteps)
    End Sub

    <Fact>
    Public Sub CheckDataproviderTakesTheQueryAsChangedOnTheServer()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        ' A separate query name lets the test change the query's file without touching
        ' ZPL_STATIC_Q01.
        Dim lName As String = "ZTCHK_" & DateTime.Now.ToString("yyMMddHHmmssfff")
        Dim lFile As String = Path.Combine(LocalServer.SubFolder("Queries"), lName & ".xml")
        ' The quoted name is replaced, so the copy declares itself under the new name.
        File.WriteAllText(lFile, File.ReadAllText(Path.Combine(LocalServer.SubFolder("Queries"), "ZPL_STATIC_Q01.xml")).Replace("""ZPL_STATIC_Q01""", """" & lName & """"))
        Dim lFields As New List(Of String)
        ' The Finally deletes the copied query file even when the check fails.
        Try
            DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run(lName, ""),
                                       Sub(iController)
                                           ' The display texts of all cells of all blocks, joined
                                           ' by "|".
                                           Dim lTexts As Func(Of String) = Function() String.Join("|", iController.Report.Blocks.Values.Cast(Of RDBlock).SelectMany(Function(iBlock) iBlock.GetRows.Values.Cast(Of RDRow)).SelectMany(Function(iRow) iRow.getCells.Values.Cast(Of RDCell)).Select(Function(iCell) iCell.DisplayString))
                                           lFields.Add(lTexts())
                                           ' on the server, a member of the structure is replaced
                                           File.WriteAllText(lFile, File.ReadAllText(lFile).Replace("name=""ZPL_OPEX"" text=""Operating Expenses""", "name=""ZPL_TAX"" text=""Taxes"""))
                                           ' Two answers joined by a backslash, the query name and
                                           ' then YES, for the questions the check asks.
                                           com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = lName & "\YES"
                                           ' The query under key 1 is the one the designer was
                                           ' started on.
                                           DesignerSession.FindMenuItem(RDReportCommon.getFromQueryCollection(1).ContextMenu.ParentBarItem, "Check Dataprovider").PerformClick()
                                           com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = "NO"
                                           lFields.Add(lTexts())
                                           lFields.Add(iController.RDControl.FieldCatalogTreeToString())
                                           ' CellsTests.Shown is asked about the first cell whose
                                           ' text contains "Invalid". The page must show that cell
                                           ' as marked.
                                           lFields.Add(CellsTests.Shown(iController.Report.Blocks.Values.Cast(Of RDBlock).SelectMany(Function(iBlock) iBlock.GetRows.Values.Cast(Of RDRow)).SelectMany(Function(iRow) iRow.getCells.Values.Cast(Of RDCell)).First(Function(iCell) iCell.DisplayString.Contains("Invalid"))).ToString)
                                       End Sub, "NO")
        Finally
            File.Delete(lFile)
        End Try
        ' the cells of the removed member are marked and the page shows them so, the catalog shows the new member instead
        Assert.Contains("| Operating Expenses|", lFields(0))
        ' The same cell now carries the "Invalid: " mark in front of its old text.
        Assert.Contains("| Invalid: Operating Expenses|", lFields(1))
        Assert.Contains("<NODE TEXT=""Taxes"" >", lFields(2))
        Assert.DoesNotContain("Operating Expenses", lFields(2))
        Assert.Equal("True", lFields(3))
    End Sub

End Class
