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
        Dim lListed As New List(Of String)
        Dim lTimer As New Timer With {.Interval = 100}
        AddHandler lTimer.Tick, Sub()
                                    Dim lDialog As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(iForm) iForm.GetType().Name = "OSObjectDialog" AndAlso iForm.Visible)
                                    If lDialog Is Nothing Then Return
                                    lTimer.Dispose()
                                    For Each lItem As ListViewItem In lDialog.Controls.OfType(Of ListView).First().Items
                                        lListed.Add(lItem.Text)
                                    Next
                                    Dim lBoxes As List(Of TextBox) = lDialog.Controls.OfType(Of TextBox).ToList()
                                    lBoxes(0).Text = iName
                                    If iText IsNot Nothing Then lBoxes(1).Text = iText
                                    lDialog.Controls.OfType(Of Button).First(Function(iButton) iButton.Text = "OK").PerformClick()
                                End Sub
        lTimer.Start()
        Return lListed
    End Function

    ''' <summary>Starts the designer online on iQuery and saves the new report under a new name, which it returns.</summary>
    Private Shared Function SaveNewReport(ByVal iQuery As String) As String
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lName As String = "ZTONL_" & DateTime.Now.ToString("yyMMddHHmmssfff")
        Dim lDesigner As New RDbReportDesigner
        DesignerSession.WhileShown(Sub() lDesigner.Run(iQuery, ""),
                                   Sub(iController)
                                       AnswerDialog(lName, "Online test report")
                                       Assert.True(iController.SaveToBackend(False))
                                   End Sub, "NO")
        Assert.Equal(lName, lDesigner.ReportName)
        Assert.Equal("Online test report", lDesigner.ReportText)
        Assert.Equal({794, 1122}, {lDesigner.ReportWidth, lDesigner.ReportHeight})
        Return lName
    End Function

    <Fact>
    Public Sub SavedReportIsListedOpenedLockedAndDeleted()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        Assert.Equal("", LocalServer.LockOwner("ERPT", lName))

        ' Opened from the server's list: the report is locked for this session while it is open.
        Dim lListed As List(Of String) = Nothing
        Dim lDesigner As New RDbReportDesigner
        DesignerSession.WhileShown(Sub() lDesigner.Run(),
                                   Sub(iController)
                                       lListed = AnswerDialog(lName)
                                       iController.LoadReport()
                                       Assert.Equal(lName, iController.Report.TechName)
                                       Assert.False(iController.Report.IsNew)
                                       Assert.Equal(LocalServer.Session, LocalServer.LockOwner("ERPT", lName))
                                   End Sub, "NO")
        Assert.Contains(lName, lListed)
        Assert.Equal("", LocalServer.LockOwner("ERPT", lName))

        ' Locked by another session: refused, a new report opens instead.
        Dim lLock As String = Path.Combine(LocalServer.SubFolder("Locks"), "ERPT_" & lName & ".lock")
        File.WriteAllText(lLock, "other " & Process.GetCurrentProcess().Id & " OTHERUSER")
        Dim lRefused As New RDbReportDesigner With {.ReportName = lName}
        Dim lOpened As String = Nothing
        DesignerSession.WhileShown(Sub() lRefused.Run(), Sub(iController) lOpened = iController.Report.TechName, "NO")
        File.Delete(lLock)
        Assert.NotEqual(lName, lOpened)

        ' Opened by name and deleted on the server.
        Dim lDeleted As New RDbReportDesigner With {.ReportName = lName}
        DesignerSession.WhileShown(Sub() lDeleted.Run(),
                                   Sub(iController)
                                       Assert.Equal(lName, iController.Report.TechName)
                                       iController.DeleteReport()
                                       Assert.True(iController.Report.IsNew)
                                       ' The page shows the new empty report, not the grids of the deleted one.
                                       Assert.Empty(iController.RDControl.MainDocument.MainPage.Controls.OfType(Of RDGridDyn))
                                   End Sub, "YES\NO")
        Assert.False(Directory.Exists(Path.Combine(LocalServer.SubFolder("Reports"), lName)))
    End Sub

    <Fact>
    Public Sub RunFromWADHandsBackTheDataSourcesWithTheirCookies()
        Dim lName As String = SaveNewReport("ZPL_STATIC_Q01")
        Dim lDesigner As New RDbReportDesigner With {.ReportName = lName}
        Dim lSource As New IMultiDataProviderHostedForm.DataSource With {.TechName = "ZPL_STATIC_Q01", .Cookie = "COOKIE_1"}
        lDesigner.DATA_SOURCES_MAPPING = New IMultiDataProviderHostedForm.DataSource() {lSource}
        Dim lResult As DialogResult
        DesignerSession.WhileShown(Sub() lResult = lDesigner.RunFromWAD(), Sub(iController) Assert.Equal(lName, iController.Report.TechName), "NO")
        Assert.Equal(DialogResult.OK, lResult)
        Dim lBack As IMultiDataProviderHostedForm.DataSource = DirectCast(lDesigner.DATA_SOURCES_MAPPING, IMultiDataProviderHostedForm.DataSource()).Single()
        Assert.Equal(IMultiDataProviderHostedForm.DataSource.EnumDPType.Query, lBack.DPType)
        Assert.Equal("ZPL_STATIC_Q01", lBack.TechName)
        Assert.Equal("COOKIE_1", lBack.Cookie)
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
                                       AnswerDialog("ZSALES_VIEW_MATERIAL")
                                       Assert.True(iController.InsertSectionWithDataProvider())
                                       lQueries.AddRange(RDReportCommon.QueryCollection.Values.Cast(Of RDQuery))
                                       Assert.Equal(2, iController.Report.getDynamicBlocks.Count)
                                   End Sub, "NO")
        Assert.Equal({"ZPL_STATIC_Q01", "ZSALES_VIEW_MATERIAL"}, lQueries.Select(Function(iQuery) iQuery.QueryName).ToArray())
        Assert.True(lQueries(1).IsQueryView)
    End Sub

End Class
