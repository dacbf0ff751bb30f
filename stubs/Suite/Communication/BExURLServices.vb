' Stand-in for the URL services of the client library com.sap.bi.et.Communication: the suite's web
' programs (execution in the browser, broadcaster, help) are not rebuilt; the URL is built from the
' arguments and the server's settings (WebUrl, HelpUrl of Server.xml), started where this machine
' can, and logged through System.Diagnostics.Trace.
Imports System.Diagnostics
Imports com.sap.bi.et.common.BExObjects

Namespace com.sap.bi.et.Communication

    ''' <summary>Launches objects of the server in the web browser.</summary>
    Public NotInheritable Class BExURLServices

        ''' <summary>The help topics.</summary>
        Public Enum BExTopic
            Designer
        End Enum

        ''' <summary>A URL could not be built or reached.</summary>
        Public Class CommunicationError
            Inherits Exception

            Public Sub New(ByVal iMessage As String)
                MyBase.New(iMessage)
            End Sub
        End Class

#Region "Helpers"
        ''' <summary>The base URL of a setting; throws CommunicationError if the server has none.</summary>
        Private Shared Function BaseUrl(ByVal iSetting As String) As String
            Dim lUrl As String = LocalServer.Setting(iSetting, "")
            If lUrl = "" Then Throw New CommunicationError("The server has no " & iSetting & " setting")
            Return lUrl.TrimEnd("/"c)
        End Function

        ''' <summary>The logon language, else EN.</summary>
        Private Shared Function Language() As String
            If CommunicationFactory.Connected Then Return CommunicationFactory.SAPConnection.BWLanguage
            Return LocalServer.Setting("Language", "EN")
        End Function

        ''' <summary>The URL of a web program for an object: WebUrl/program?name=...&amp;params&amp;sap-language=..</summary>
        Private Shared Function ObjectUrl(ByVal iProgram As String, ByVal iTechName As String, ByVal iParams As String) As String
            Dim lUrl As String = BaseUrl("WebUrl") & "/" & iProgram & "?"
            If iTechName <> "" Then lUrl &= "name=" & Uri.EscapeDataString(iTechName) & "&"
            If iParams <> "" Then lUrl &= iParams & "&"
            Return lUrl & "sap-language=" & Language()
        End Function

        ''' <summary>The web program that shows an object type.</summary>
        Private Shared Function Program(ByVal iObjType As BExObjectType) As String
            Select Case iObjType
                Case BExObjectType.Report, BExObjectType.ReportDesigner : Return "report"
                Case BExObjectType.Query : Return "query"
                Case Else : Return "queryview"
            End Select
        End Function

        ''' <summary>Logs the URL and starts it; a failure comes back as return code 4 and a message.</summary>
        Private Shared Function Start(ByVal iUrl As String, ByRef eSubrc As Integer, ByRef eErrorText As String, ByRef eMessages As RSWAD.BICS_PROV_T_MESSAGE) As Exception
            eSubrc = 0
            eErrorText = ""
            Trace.WriteLine("Launch: " & iUrl)
            Try
                Process.Start(iUrl)
            Catch ex As Exception
                Trace.WriteLine("Launch failed: " & ex.Message)
                eSubrc = 4
                eErrorText = ex.Message
                If eMessages Is Nothing Then eMessages = New RSWAD.BICS_PROV_T_MESSAGE
                Dim lMessage As New RS_BEX_REPORT.BICS_PROV_MESSAGE
                lMessage.MSGTY = "E"
                lMessage.TEXT = iUrl & ": " & ex.Message
                eMessages.Add(lMessage)
                Return ex
            End Try
            Return Nothing
        End Function
#End Region

#Region "Launch"
        ''' <summary>Opens an object (report, query, query view) in the browser with the given URL parameters.</summary>
        Public Shared Sub LaunchObjectInBrowser(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByVal iParams As String, _
                                                ByRef eSubrc As Integer, ByRef eErrorText As String, ByRef eMessages As RSWAD.BICS_PROV_T_MESSAGE)
            Start(ObjectUrl(Program(iObjType), iTechName, iParams), eSubrc, eErrorText, eMessages)
        End Sub

        ''' <summary>Opens the broadcaster for an object in the browser with the given URL parameters.</summary>
        Public Shared Sub LaunchBroadcasterForObjectInBrowser(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByVal iParams As String, _
                                                              ByRef eSubrc As Integer, ByRef eErrorText As String, _
                                                              ByRef eMessages As RSWAD.BICS_PROV_T_MESSAGE, ByRef eException As Exception)
            eException = Start(ObjectUrl("broadcaster", iTechName, "type=" & Program(iObjType) & CStr(IIf(iParams = "", "", "&" & iParams))), _
                               eSubrc, eErrorText, eMessages)
        End Sub

        ''' <summary>Opens a URL or file in the web browser.</summary>
        Public Shared Sub LaunchWebBrowser(ByVal iUrl As String, ByVal iWindowStyle As Integer)
            Dim lSubrc As Integer
            Dim lErrorText As String = ""
            Dim lMessages As RSWAD.BICS_PROV_T_MESSAGE = Nothing
            Start(iUrl.Trim(""""c), lSubrc, lErrorText, lMessages)
        End Sub

        ''' <summary>The URL of the help pages on a topic (HelpUrl/topic?sap-language=..); throws
        ''' CommunicationError if the server has no help URL.</summary>
        Public Shared Function GetDocuUrl(ByVal iTopic As BExTopic, ByRef eTempPath As String, ByVal iOwner As Object) As String
            Dim lUrl As String = BaseUrl("HelpUrl") & "/" & iTopic.ToString().ToLowerInvariant() & "?sap-language=" & Language()
            Trace.WriteLine("Help: " & lUrl)
            Return lUrl
        End Function
#End Region

    End Class

End Namespace
