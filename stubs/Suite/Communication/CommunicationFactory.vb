' Stand-in for the server's client library com.sap.bi.et.Communication: the connection to the
' server (here the local, file-backed server of LocalServer) and its remote-call proxies.

Namespace com.sap.bi.et.Communication

    ''' <summary>The applications of the suite whose component version can be checked.</summary>
    Public Enum Application
        Query
    End Enum

    ''' <summary>A connection to the server: its version and the logon language.</summary>
    Public Class BExSAPConnection

        ''' <summary>How a logon runs.</summary>
        Public Enum BExDebugLevel
            None = 0
            dbgUseLogonDialog = 1
        End Enum

        Private mServerVersion As String
        Private mLanguage As String

        Friend Sub New(ByVal iServerVersion As String, ByVal iLanguage As String)
            mServerVersion = iServerVersion
            mLanguage = iLanguage
        End Sub

        ''' <summary>The server's version, "NNNNN/NNNN": release and support package level, then the patch.</summary>
        Public ReadOnly Property ServerVersion() As String
            Get
                Return mServerVersion
            End Get
        End Property

        ''' <summary>The logon language.</summary>
        Public ReadOnly Property BWLanguage() As String
            Get
                Return mLanguage
            End Get
        End Property

        ''' <summary>True if the server's level (the part before "/") is at least iMinVersion.</summary>
        Public Function CheckServerVersion(ByVal iMinVersion As String) As Boolean
            Dim lLevel As Integer
            Dim lMin As Integer
            If Not Integer.TryParse(mServerVersion.Split("/"c)(0), lLevel) Then Return False
            If Not Integer.TryParse(iMinVersion, lMin) Then Return False
            Return lLevel >= lMin
        End Function

    End Class

    ''' <summary>The entry to the server: logon, connection, versions and the remote-call proxies.</summary>
    Public NotInheritable Class CommunicationFactory

#Region "Fields"
        Private Shared mConnection As BExSAPConnection
        Private Shared mReportProxy As New Global.com.sap.bi.et.Communication.RS_BEX_REPORT.RS_BEX_REPORTProxy
        Private Shared mBicsProxy As New Global.com.sap.bi.et.Communication.RSBOLAP_BICS_CONSUMER.RSBOLAP_BICS_CONSUMERProxy
        Private Shared mRzx2Proxy As New Global.com.sap.bi.et.Communication.RZX2.RZX2Proxy
        Private Shared mRzx0Proxy As New Global.com.sap.bi.et.Communication.RZX0.RZX0Proxy
#End Region

#Region "Connection"
        ''' <summary>Logs on to the local server: starts a session of this process and reads the server's
        ''' version and language from its settings. Returns True when connected.</summary>
        Public Shared Function LogOn(ByVal iLogonData As Object, ByVal iShowDialog As Boolean, ByVal iDebugLevel As BExSAPConnection.BExDebugLevel) As Boolean
            If mConnection IsNot Nothing Then Return True
            Try
                Dim lVersion As String = LocalServer.Setting("Version", "70118/0000")
                Dim lLanguage As String = LocalServer.Setting("Language", "EN")
                LocalServer.StartSession()
                mConnection = New BExSAPConnection(lVersion, lLanguage)
                Trace.WriteLine("Logged on to the local server in " & LocalServer.Folder & " (version " & lVersion & ", session " & LocalServer.Session & ")")
            Catch ex As Exception
                Trace.WriteLine("Logon to the local server failed: " & ex.Message)
                mConnection = Nothing
            End Try
            Return mConnection IsNot Nothing
        End Function

        ''' <summary>True after a successful logon.</summary>
        Public Shared ReadOnly Property Connected() As Boolean
            Get
                Return mConnection IsNot Nothing
            End Get
        End Property

        ''' <summary>The connection, Nothing before the logon.</summary>
        Public Shared ReadOnly Property SAPConnection() As BExSAPConnection
            Get
                Return mConnection
            End Get
        End Property

        ''' <summary>True if the server is recent enough for the given application's component.</summary>
        Public Shared Function CheckComponentVersion(ByVal iApplication As Application, ByVal iMessages As Object) As Boolean
            If mConnection Is Nothing Then Return False
            Select Case iApplication
                Case Application.Query
                    Return mConnection.CheckServerVersion("70000")
            End Select
            Return False
        End Function

        ''' <summary>Turns the return code of a remote call into a message and shows it (not in unit-test mode);
        ''' eHandled is True when the user has seen it.</summary>
        Public Shared Sub HandleSubRc(ByVal iSubrc As Integer, ByRef eMessage As String, ByRef eHandled As Boolean)
            Select Case iSubrc
                Case 0 : eMessage = ""
                Case 8 : eMessage = "No object to unlock was given"
                Case 12 : eMessage = "Not logged on to the server"
                Case Else : eMessage = "The server call ended with return code " & iSubrc
            End Select
            eHandled = False
            If iSubrc = 0 Then Exit Sub
            Trace.WriteLine("Server: " & eMessage)
            If Not LocalServer.UnitTestsMode Then
                MessageBox.Show(eMessage, "Server", MessageBoxButtons.OK, MessageBoxIcon.Error)
                eHandled = True
            End If
        End Sub
#End Region

#Region "Proxies"
        ''' <summary>The report calls (load, save, query view).</summary>
        Public Shared ReadOnly Property RS_BEX_REPORT_RFC() As Global.com.sap.bi.et.Communication.RS_BEX_REPORT.RS_BEX_REPORTProxy
            Get
                Return mReportProxy
            End Get
        End Property

        ''' <summary>The query-view call of older servers.</summary>
        Public Shared ReadOnly Property RSBOLAP_BICS_CONSUMER() As Global.com.sap.bi.et.Communication.RSBOLAP_BICS_CONSUMER.RSBOLAP_BICS_CONSUMERProxy
            Get
                Return mBicsProxy
            End Get
        End Property

        ''' <summary>The lock release call.</summary>
        Public Shared ReadOnly Property RZX2() As Global.com.sap.bi.et.Communication.RZX2.RZX2Proxy
            Get
                Return mRzx2Proxy
            End Get
        End Property

        ''' <summary>The hierarchy level call.</summary>
        Public Shared ReadOnly Property RZX0() As Global.com.sap.bi.et.Communication.RZX0.RZX0Proxy
            Get
                Return mRzx0Proxy
            End Get
        End Property
#End Region

    End Class

End Namespace
