Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' The host's starts of the designer (RDbReportDesigner) and what it hands back.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' The names of the queries in the collection's order.
    ''' </summary>
    Private Shared Function QueryNames() As List(Of String)
        Dim lNames As New List(Of String)
        For Each lQuery As RDQuery In RDReportCommon.QueryCollection.Values
            lNames.Add(lQuery.QueryName)
        Next
        Return lNames
    End Function

    <Fact>
    Public Sub OfflineStartInsertsTheOfflineQuery()
        Dim lDesigner As New RDbReportDesigner
        Dim lQueries As List(Of String) = Nothing
        ' Run(True) starts offline, and the only query it inserts is the offline one.
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController) lQueries = QueryNames())
        Assert.Equal({"ZPL_STATIC_Q01"}, lQueries)
    End Sub

    <Fact>
    Public Sub StartOnAQueryInsertsItAndAnUnsavedReportIsHandedBackAsNew()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lQueries As List(Of String) = Nothing
        ' The closing answer "NO" leaves the report unsaved.
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""), Sub(iController) lQueries = QueryNames(), "NO")
        Assert.Equal({"KM_ENTERPRISEREPORTING"}, lQueries)
        ' "%NV%" is the name handed back for a report that was never saved.
        Assert.Equal("%NV%", lDesigner.ReportName)
    End Sub

    <Fact>
    Public Sub StartOnAQueryViewInsertsItAsViewAfterTellingTheHostTheDesignerIsInitialized()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lSeen As New List(Of String)
        ' The handler records how many queries exist when Initialized fires. 0 means the host
        ' hears of it before the view is inserted.
        AddHandler lDesigner.Initialized, Sub() lSeen.Add("Initialized " & QueryNames().Count)
        DesignerSession.WhileShown(Sub() lDesigner.Run("ZSALES_VIEW_MATERIAL"),
                                   Sub(iController)
                                       For Each lQuery As RDQuery In RDReportCommon.QueryCollection.Values
                                           lSeen.Add(lQuery.QueryName & " " & lQuery.IsQueryView)
                                       Next
                                   End Sub, "NO")
        Assert.Equal({"Initialized 0", "ZSALES_VIEW_MATERIAL True"}, lSeen)
    End Sub

    ''' <summary>
    ''' The registry switches RD/TEST_MODE and RD/TRACE show Report > Save Report Design To File and
    ''' the three trace items of the Tools menu; without them the items are hidden.
    ''' </summary>
    <Fact>
    Public Sub TestModeAndTraceSwitchesShowTheirMenuItems()
        Dim lShown As New List(Of String)
        ' CreateSubKey opens the key or creates it, and Using closes it at the end.
        Using lKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\BEx\RD")
            Try
                For Each lOn As Boolean In {False, True}
                    For Each lSwitch As String In {"TEST_MODE", "TRACE"}
                        ' The first pass removes both values, and DeleteValue with False does not
                        ' throw when a value is absent. The second pass sets both to "X".
                        If lOn Then lKey.SetValue(lSwitch, "X") Else lKey.DeleteValue(lSwitch, False)
                    Next
                    ' A new designer is started in each pass after the switches are set, so each
                    ' pass sees that pass's values.
                    DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run(True),
                                               Sub(iController)
                                                   For Each lID As String In {"cmdSaveToFile", "cmdStartTrace", "cmdStopTrace", "cmdRunTrace"}
                                                       lShown.Add(lID & " " & DesignerSession.Command(lID).Visible)
                                                   Next
                                               End Sub)
                Next
            Finally
                ' The Finally removes both switches even when an assertion or start fails, so
                ' later tests start without them.
                lKey.DeleteValue("TEST_MODE", False)
                lKey.DeleteValue("TRACE", False)
            End Try
        End Using
        Assert.Equal({"cmdSaveToFile False", "cmdStartTrace False", "cmdStopTrace False", "cmdRunTrace False",
                      "cmdSaveToFile True", "cmdStartTrace True", "cmdStopTrace True", "cmdRunTrace True"}, lShown)
    End Sub

End Class
