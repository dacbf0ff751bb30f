Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' The host's starts of the designer (RDbReportDesigner) and what it hands back.
''' </summary>
Public Class StartTests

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
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController) lQueries = QueryNames())
        Assert.Equal({"ZPL_STATIC_Q01"}, lQueries)
    End Sub

    <Fact>
    Public Sub StartOnAQueryInsertsItAndAnUnsavedReportIsHandedBackAsNew()
        CommunicationFactory.LogOn(Nothing, False, -1)
        RDCommon.Offline = False
        Dim lDesigner As New RDbReportDesigner
        Dim lQueries As List(Of String) = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run("KM_ENTERPRISEREPORTING", ""), Sub(iController) lQueries = QueryNames(), "NO")
        Assert.Equal({"KM_ENTERPRISEREPORTING"}, lQueries)
        Assert.Equal("%NV%", lDesigner.ReportName)
    End Sub

End Class
