Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.ReportDesigner
Imports com.sap.bi.et.wad.hosted

''' <summary>
''' Does what the suite's launcher does: logs on where online, creates the report designer and runs it,
''' then reads what the designer hands back.
''' Arguments: (none) | report NAME | query NAME [PROVIDER] | view NAME | wad [REPORT] | offline
''' </summary>
Module Program

    <STAThread()>
    Sub Main(ByVal iArgs As String())
        Dim lMode As String = If(iArgs.Length > 0, iArgs(0).ToLowerInvariant(), "")
        Dim lDesigner As New RDbReportDesigner
        If lMode <> "offline" Then CommunicationFactory.LogOn(Nothing, False, -1)
        Select Case lMode
            Case "offline"
                lDesigner.Run(True)
            Case "report"
                lDesigner.ReportName = iArgs(1)
                lDesigner.Run()
            Case "query"
                lDesigner.Run(iArgs(1), If(iArgs.Length > 2, iArgs(2), ""))
            Case "view"
                lDesigner.Run(iArgs(1))
            Case "wad"
                If iArgs.Length > 1 Then lDesigner.ReportName = iArgs(1)
                lDesigner.DATA_SOURCES_MAPPING = New IMultiDataProviderHostedForm.DataSource() {}
                Console.WriteLine("RunFromWAD: " & lDesigner.RunFromWAD().ToString())
                For Each lSource As IMultiDataProviderHostedForm.DataSource In lDesigner.DATA_SOURCES_MAPPING
                    Console.WriteLine("DataSource: " & lSource.DPType.ToString() & " " & lSource.TechName & " """ & lSource.Text & """ cookie " & lSource.Cookie)
                Next
            Case Else
                lDesigner.Run()
        End Select
        Console.WriteLine("ReportName: " & lDesigner.ReportName)
        Console.WriteLine("ReportText: " & lDesigner.ReportText)
        Console.WriteLine("ReportHeight: " & lDesigner.ReportHeight)
        Console.WriteLine("ReportWidth: " & lDesigner.ReportWidth)
    End Sub

End Module
