' Stand-in for the data warehouse server: a local server that keeps its state in one folder.
Imports System.Diagnostics
Imports System.Text.RegularExpressions

Namespace com.sap.bi.et.Communication

    ''' <summary>The local server stand-in: where its state is kept, its settings, the session of
    ''' this process, the locks and the messages it answers with.</summary>
    Public NotInheritable Class LocalServer

#Region "Fields"
        Private Shared mSeeded As Boolean
        Private Shared mSessionId As String = ""
        Private Shared mSettings As XmlDocument
#End Region

#Region "Folder and settings"
        ''' <summary>The folder that holds the server's state: the app setting RD_SERVER_FOLDER, else a folder
        ''' under the user's temp folder. On first use it is seeded from the Data\Server folder of the application (where this
        ''' library ships it), without overwriting what is there.</summary>
        Public Shared ReadOnly Property Folder() As String
            Get
                Dim lFolder As String = System.Configuration.ConfigurationManager.AppSettings("RD_SERVER_FOLDER")
                If String.IsNullOrEmpty(lFolder) Then lFolder = Path.Combine(Path.GetTempPath(), "RDServer")
                Directory.CreateDirectory(lFolder)
                If Not mSeeded Then
                    mSeeded = True
                    Dim lSource As String = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data"), "Server")
                    If Directory.Exists(lSource) Then CopyMissing(lSource, lFolder)
                End If
                Return lFolder
            End Get
        End Property

        ''' <summary>Copies the files of iSource into iTarget that iTarget does not hold yet.</summary>
        Private Shared Sub CopyMissing(ByVal iSource As String, ByVal iTarget As String)
            Directory.CreateDirectory(iTarget)
            For Each lFile As String In Directory.GetFiles(iSource)
                Dim lTarget As String = Path.Combine(iTarget, Path.GetFileName(lFile))
                If Not File.Exists(lTarget) Then File.Copy(lFile, lTarget)
            Next
            For Each lDir As String In Directory.GetDirectories(iSource)
                CopyMissing(lDir, Path.Combine(iTarget, Path.GetFileName(lDir)))
            Next
        End Sub

        ''' <summary>A sub folder of the server folder; created if missing.</summary>
        Public Shared Function SubFolder(ByVal iName As String) As String
            Dim lFolder As String = Path.Combine(Folder, iName)
            Directory.CreateDirectory(lFolder)
            Return lFolder
        End Function

        ''' <summary>A setting of the server (an element of Server.xml in the server folder), else iDefault.</summary>
        Public Shared Function Setting(ByVal iName As String, ByVal iDefault As String) As String
            If mSettings Is Nothing Then
                mSettings = New XmlDocument
                Dim lFile As String = Path.Combine(Folder, "Server.xml")
                If File.Exists(lFile) Then mSettings.Load(lFile)
            End If
            Dim lNode As XmlNode = mSettings.SelectSingleNode("Server/" & iName)
            If lNode Is Nothing OrElse lNode.InnerText.Trim() = "" Then Return iDefault
            Return lNode.InnerText.Trim()
        End Function

        ''' <summary>The technical name as the server keeps it (upper case), or "" if it is not a valid
        ''' name (letters, digits and underscores only).</summary>
        Public Shared Function TechName(ByVal iName As String) As String
            If iName Is Nothing Then Return ""
            Dim lName As String = iName.Trim().ToUpperInvariant()
            If Not Regex.IsMatch(lName, "^[A-Z0-9_]{1,30}$") Then Return ""
            Return lName
        End Function
#End Region

#Region "Session and locks"
        ''' <summary>True in the designer's unit-test mode: no dialogs, no message boxes.</summary>
        Friend Shared ReadOnly Property UnitTestsMode() As Boolean
            Get
                Return Global.com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode
            End Get
        End Property

        ''' <summary>Starts a new session of this process (a logon).</summary>
        Friend Shared Sub StartSession()
            mSessionId = Guid.NewGuid().ToString("N") & " " & Process.GetCurrentProcess().Id & " " & Environment.UserName
        End Sub

        ''' <summary>The session of this process: "id pid user", "" before the logon.</summary>
        Public Shared ReadOnly Property Session() As String
            Get
                Return mSessionId
            End Get
        End Property

        Private Shared Function LockFile(ByVal iObjType As String, ByVal iName As String) As String
            Return Path.Combine(SubFolder("Locks"), iObjType & "_" & iName & ".lock")
        End Function

        ''' <summary>The session that holds the lock on an object, "" if none. A lock whose process has
        ''' ended went with its session and counts as free.</summary>
        Public Shared Function LockOwner(ByVal iObjType As String, ByVal iName As String) As String
            Dim lFile As String = LockFile(iObjType, iName)
            If Not File.Exists(lFile) Then Return ""
            Dim lOwner As String = File.ReadAllText(lFile).Trim()
            Dim lParts() As String = lOwner.Split(" "c)
            If lOwner <> mSessionId AndAlso lParts.Length > 1 Then
                Try
                    Process.GetProcessById(CInt(lParts(1))).Dispose()
                Catch ex As Exception
                    File.Delete(lFile)
                    Return ""
                End Try
            End If
            Return lOwner
        End Function

        ''' <summary>The user named by a session.</summary>
        Public Shared Function SessionUser(ByVal iSession As String) As String
            Dim lParts() As String = iSession.Split(" "c)
            Return lParts(lParts.Length - 1)
        End Function

        ''' <summary>Locks an object for this session; False if another session holds it.</summary>
        Public Shared Function Lock(ByVal iObjType As String, ByVal iName As String) As Boolean
            Dim lOwner As String = LockOwner(iObjType, iName)
            If lOwner <> "" AndAlso lOwner <> mSessionId Then Return False
            File.WriteAllText(LockFile(iObjType, iName), mSessionId)
            Return True
        End Function

        ''' <summary>Releases the lock of this session on an object; a lock of another session stays.</summary>
        Public Shared Sub Unlock(ByVal iObjType As String, ByVal iName As String)
            If LockOwner(iObjType, iName) = mSessionId Then File.Delete(LockFile(iObjType, iName))
        End Sub
#End Region

#Region "Messages"
        ''' <summary>The texts of the server's messages (class RDSERVER), by number.</summary>
        Private Shared Function MessageText(ByVal iNumber As String) As String
            Select Case iNumber
                Case "001" : Return "Report &1 does not exist"
                Case "002" : Return "Report &1 is locked by user &2"
                Case "003" : Return "Report &1 already exists"
                Case "004" : Return "No authorization to change report &1"
                Case "005" : Return "Query &1 does not exist"
                Case "006" : Return "Query view &1 does not exist"
                Case "007" : Return "Invalid technical name '&1'"
                Case "008" : Return "No object to unlock was given"
                Case "009" : Return "Not logged on to the server"
                Case Else : Return "&1 &2 &3 &4"
            End Select
        End Function

        ''' <summary>A message row of class RDSERVER: number, type (E, W, I, S) and up to two variables.</summary>
        Public Shared Function NewMessage(ByVal iNumber As String, ByVal iType As String, ByVal iV1 As String, Optional ByVal iV2 As String = "") As RS_BEX_REPORT.BICS_PROV_MESSAGE
            Dim lMessage As New RS_BEX_REPORT.BICS_PROV_MESSAGE
            lMessage.MSGID = "RDSERVER"
            lMessage.MSGNO = iNumber
            lMessage.MSGTY = iType
            lMessage.MSGV1 = iV1
            lMessage.MSGV2 = iV2
            lMessage.TEXT = MessageText(iNumber).Replace("&1", iV1).Replace("&2", iV2).Replace("&3", "").Replace("&4", "").Trim()
            Return lMessage
        End Function
#End Region

    End Class

End Namespace
