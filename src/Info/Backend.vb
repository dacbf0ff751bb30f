' Answers version and feature-level questions for the program and routes all user dialogs through
' one place. Frontend reads a revision number from the file version of the assembly that holds
' RDbReportDesigner. Backend turns the connected server's version string, or a fixed offline
' value, into an integer level that a set of threshold properties compare against. Message shows
' error, warning, info, input and question boxes. In unit-test mode it answers from a scripted
' input string instead of showing them, and when trace recording is on it records the answers.
#Region "Using directives"
Imports com.sap.bi.et.common.appl

#End Region

Namespace Info
  Public Class Frontend
    Public Shared Function Revision() As Int32
      'Revision check is currently referencing the revision of the first assembly
      'loaded in the frontend. Since this might be a problem, we will have to 
      'find something else maybe
      Dim lAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(RDbReportDesigner))
      Dim lAssemblyVersionInfo As System.Diagnostics.FileVersionInfo = Nothing
      If Not (lAssembly Is Nothing) Then
        lAssemblyVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(lAssembly.Location)
      Else
        Log.Trace.Fail("Assembly is Nothing. Not an option.", "")
        Return -1
      End If
      Return lAssemblyVersionInfo.FilePrivatePart
    End Function
  End Class

  Public Class Backend

#Region "Private Member variables"
    ''' <summary>
    ''' Level reported while working offline, and settable from outside. With the default 70012,
    ''' isMinimumSP8 through isMinimumSP12 are True offline, while isMinimumSP13 and isMinimumSP15
    ''' are False.
    ''' </summary>
    Public Shared SPLevelOffline As Integer = 70012
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Yields the first five characters of the server version as an integer. For example,
    ''' "70012/1234" splits on "/" into "70012" and "1234", giving 70012. If there is no connection
    ''' and the program is not offline, the result is -1, so every threshold check below fails.
    ''' </summary>
    Private Shared ReadOnly Property SPLevel() As Integer
      Get
        Dim lbwVersion As String
        If (Communication.CommunicationFactory.Connected) Then
          lbwVersion = Communication.CommunicationFactory.SAPConnection.ServerVersion
        Else
          If RDCommon.Offline Then
            Return SPLevelOffline
          Else
            Return -1
          End If
        End If

        ' Read the details of SP version from application server
        Dim lParts() As String = lbwVersion.Split("/"c)
        ' The asserts only trace the expected shape: ten characters, two parts of five and four.
        ' They do not stop execution, so a malformed string still reaches the parse.
        Log.Trace.Assert(lbwVersion.Length = 10, "No information provided")
        Log.Trace.Assert(lParts.Length = 2, "No information provided")
        Log.Trace.Assert(lParts(0).Length = 5, "No information provided")
        Log.Trace.Assert(lParts(1).Length = 4, "No information provided")
        ' A non-numeric first part is logged, and the level falls back to -1.
        Try
          Return Integer.Parse(lParts(0))
        Catch lException As Exception
          Log.Trace.Exception(lException, Nothing)

        End Try
        Return -1
      End Get
    End Property
#End Region

#Region "Public properties"
    ''' <summary>
    ''' Each isMinimum property re-reads SPLevel on every access, so its answer follows the current
    ''' connection state. For example, a level of 70009 gives True here and for SP9, and False for
    ''' SP10 and up.
    ''' </summary>
    Public Shared ReadOnly Property isMinimumSP8() As Boolean
      Get
        If (SPLevel < 70008) Then Return False
        Return True
      End Get
    End Property

    Public Shared ReadOnly Property isMinimumSP9() As Boolean
      Get
        If (SPLevel < 70009) Then Return False
        Return True
      End Get
    End Property

    Public Shared ReadOnly Property isMinimumSP10() As Boolean
      Get
        If (SPLevel < 70010) Then Return False
        Return True
      End Get
    End Property

    Public Shared ReadOnly Property isMinimumSP11() As Boolean
      Get
        If (SPLevel < 70011) Then Return False
        Return True
      End Get
    End Property

    Public Shared ReadOnly Property isMinimumSP12() As Boolean
      Get
        If (SPLevel < 70012) Then Return False
        Return True
      End Get
    End Property

    Public Shared ReadOnly Property isMinimumSP13() As Boolean
      Get
        If (SPLevel < 70013) Then Return False
        Return True
      End Get
    End Property

    Public Shared ReadOnly Property isMinimumSP15() As Boolean
      Get
        If (SPLevel < 70015) Then Return False
        Return True
      End Get
    End Property

    ''' <summary>
    ''' The caller passes the minimum level as a five-digit numeric string, which is converted to an
    ''' integer and compared against SPLevel.
    ''' </summary>
    Public Shared ReadOnly Property isEHPMinSP(ByVal iMin701Version As String) As Boolean
      Get
        Dim lRetval As Boolean = False
        If Not RDCommon.Offline Then
          Log.Debug.Assert(IsNumeric(iMin701Version), "No information provided", "")
          Log.Debug.Assert(iMin701Version.Length = 5, "No information provided", "")
          ' This compares strings, not numbers, and only traces a message when the check fails.
          Log.Debug.Assert(iMin701Version > "701", "Check for EHP Server: Given version string " & iMin701Version & " does not match an EHP system!", "")

          If SPLevel >= CType(iMin701Version, Integer) Then
            lRetval = True
          Else
            lRetval = False
          End If
        Else
          ' Offline there is no server level, so the answer comes from the "EHP1" application
          ' setting. It stays False when that key is absent.
          If (System.Configuration.ConfigurationSettings.AppSettings("EHP1") IsNot Nothing) Then
            lRetval = Convert.ToBoolean(System.Configuration.ConfigurationSettings.AppSettings("EHP1"))
          End If
        End If

        Return lRetval
      End Get
    End Property

#End Region

  End Class

End Namespace

Public Class Message
#Region "Member variables"
  ''' <summary>
  ''' Default dialog title, set once by the shared constructor and used by the private MsgBox when a
  ''' caller passes an empty or missing title.
  ''' </summary>
  Private Shared cTitle As String

#End Region

#Region "Constructors"
  Shared Sub New()
    cTitle = RDReportCommon.BExRD
  End Sub
#End Region

#Region "Public Methods"
  ''' <summary>
  ''' Each public dialog method follows the same pattern. In unit-test mode it writes a tagged line
  ''' to SomethingToSay and returns a fixed or scripted answer. Otherwise it shows the real dialog.
  ''' When recording, it writes the line as well.
  ''' </summary>
  Public Shared Function [Error](ByVal lTitle As String, ByVal lMessage As String) As MsgBoxResult
    Dim lReturnValue As MsgBoxResult
    If Log.Trace.UnitTestsMode Then
      Log.Trace.Unit.SomethingToSay = "ERROR: " & lTitle & "-" & lMessage
      lReturnValue = MsgBoxResult.Ok
    Else
      lReturnValue = MsgBox(lMessage, MsgBoxStyle.Critical, lTitle)
    End If
    If (RDCommon.Trace.Recorder.RecordTrace) Then Log.Trace.Unit.SomethingToSay = "ERROR: " & lTitle & "-" & lMessage
    Return lReturnValue
  End Function

  Public Shared Function Warning(ByVal lTitle As String, ByVal lMessage As String) As MsgBoxResult
    Dim lReturnValue As MsgBoxResult
    If Log.Trace.UnitTestsMode Then
      Log.Trace.Unit.SomethingToSay = "WARNING: " & lTitle & "-" & lMessage
      lReturnValue = MsgBoxResult.Ok
    Else
      lReturnValue = MsgBox(lMessage, MsgBoxStyle.Exclamation, lTitle)
    End If
    If (RDCommon.Trace.Recorder.RecordTrace) Then Log.Trace.Unit.SomethingToSay = "WARNING: " & lTitle & "-" & lMessage
    Return lReturnValue
  End Function

  Public Shared Function Info(ByVal lTitle As String, ByVal lMessage As String) As MsgBoxResult
    Dim lReturnValue As MsgBoxResult
    If Log.Trace.UnitTestsMode Then
      Log.Trace.Unit.SomethingToSay = "INFO: " & lTitle & "-" & lMessage
      lReturnValue = MsgBoxResult.Ok
    Else
      lReturnValue = MsgBox(lMessage, MsgBoxStyle.Information, lTitle)
    End If
    If (RDCommon.Trace.Recorder.RecordTrace) Then Log.Trace.Unit.SomethingToSay = "INFO: " & lTitle & "-" & lMessage
    Return lReturnValue
  End Function

  ''' <summary>
  ''' In unit-test mode the whole InputString is returned without being split on backslashes, and an
  ''' empty script throws instead of falling back to lDefault.
  ''' </summary>
  Public Shared Function Input(ByVal lTitle As String, ByVal lMessage As String, Optional ByVal lDefault As String = "") As String
    Dim lReturnValue As String = lDefault
    If Log.Trace.UnitTestsMode Then
      If (Log.Trace.Unit.InputString <> "") Then
        Log.Trace.Unit.SomethingToSay = "INPUT: " & lTitle & "-" & lMessage & "-" & Log.Trace.Unit.InputString
        lReturnValue = Log.Trace.Unit.InputString
      Else
        Throw New Exception("Input string cannot be empty!")
      End If
    Else
      lReturnValue = InputBox(lMessage, lTitle, lDefault)
    End If
    If (RDCommon.Trace.Recorder.RecordTrace) Then
      ' The entered text is stored before the tagged line is written, so the recording holds the
      ' actual answer given.
      RDCommon.Trace.Recorder.AddTraceInfo(lReturnValue)
      Log.Trace.Unit.SomethingToSay = "INPUT: " & lTitle & "-" & lMessage & "-" & lReturnValue
    End If
    Return lReturnValue
  End Function

  Public Shared Function QuestionYesNo(ByVal lTitle As String, ByVal lMessage As String) As MsgBoxResult
    Dim lReturnValue As MsgBoxResult
    If Log.Trace.UnitTestsMode Then
      Log.Trace.Unit.SomethingToSay = "QUESTION-YES-NO: " & lTitle & "-" & lMessage
      ' The scripted answer is the next backslash-separated token of InputString, e.g. "YES\NO"
      ' answers this call with Yes and the next call with No.
      Select Case GetCurrentInfo()
        Case "NO"
          lReturnValue = MsgBoxResult.No
        Case "YES"
          lReturnValue = MsgBoxResult.Yes
        Case Else
          Throw New Exception("Wrong parametrization, YES or NO is allowed!")
      End Select
    Else
      lReturnValue = MsgBox(lMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, lTitle)
    End If
    If (RDCommon.Trace.Recorder.RecordTrace) Then
      Log.Trace.Unit.SomethingToSay = "QUESTION-YES-NO: " & lTitle & "-" & lMessage
      Select Case lReturnValue
        Case MsgBoxResult.Yes
          ' Answers are recorded with the same YES/NO tokens that the unit-test branch reads back
          ' through GetCurrentInfo.
          RDCommon.Trace.Recorder.AddTraceInfo("YES")
        Case MsgBoxResult.No
          RDCommon.Trace.Recorder.AddTraceInfo("NO")
        Case Else
          Log.Debug.Fail("oh..", "")
      End Select
    End If
    Return lReturnValue
  End Function

  Public Shared Function QuestionWithCancel(ByVal lTitle As String, ByVal lMessage As String) As MsgBoxResult
    Dim lReturnValue As MsgBoxResult
    If Log.Trace.UnitTestsMode Then
      Log.Trace.Unit.SomethingToSay = "QUESTION-YES-NO-CANCEL: " & lTitle & "-" & lMessage
      Select Case GetCurrentInfo()
        Case "NO"
          lReturnValue = MsgBoxResult.No
        Case "YES"
          lReturnValue = MsgBoxResult.Yes
        Case "CANCEL"
          lReturnValue = MsgBoxResult.Cancel
        Case Else
          Throw New Exception("Wrong parametrization, YES or NO is allowed!")
      End Select
    Else
      ' With the MsgBoxStyle values OkCancel = 1 and YesNoCancel = 3, their bitwise Or is 3, so
      ' the box shows Yes, No and Cancel buttons.
      lReturnValue = MsgBox(lMessage, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNoCancel, lTitle)
    End If
    If (RDCommon.Trace.Recorder.RecordTrace) Then
      Log.Trace.Unit.SomethingToSay = "QUESTION-YES-NO-CANCEL: " & lTitle & "-" & lMessage
      Select Case lReturnValue
        Case MsgBoxResult.Yes
          RDCommon.Trace.Recorder.AddTraceInfo("YES")
        Case MsgBoxResult.No
          RDCommon.Trace.Recorder.AddTraceInfo("NO")
        Case MsgBoxResult.Cancel
          RDCommon.Trace.Recorder.AddTraceInfo("CANCEL")
        Case Else
          Log.Debug.Fail("oh..", "")
      End Select
    End If
    Return lReturnValue
  End Function
#End Region

#Region "Private Methods"
  ''' <summary>
  ''' Consumes one token from the scripted input. For "YES\NO\CANCEL" it returns "YES" and leaves
  ''' "NO\CANCEL". A string with no backslash is returned but left in place, so it keeps answering
  ''' later calls.
  ''' </summary>
  Private Shared Function GetCurrentInfo() As String
    Dim lReturnValue As String = Log.Trace.Unit.InputString
    If lReturnValue.IndexOf("\") > -1 Then
      lReturnValue = lReturnValue.Split("\"c)(0)
      Log.Trace.Unit.InputString = Log.Trace.Unit.InputString.Substring(Log.Trace.Unit.InputString.IndexOf("\") + 1)
    End If
    Return lReturnValue
  End Function

  ''' <summary>
  ''' This shadows Microsoft.VisualBasic.MsgBox, so every MsgBox call inside this class comes here
  ''' first. In unit-test mode it throws with the prompt as the message rather than opening a modal
  ''' box.
  ''' </summary>
  Private Shared Function MsgBox(ByVal Prompt As System.Object, Optional ByVal Buttons As Microsoft.VisualBasic.MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As System.Object = Nothing) As MsgBoxResult
    If Title Is Nothing OrElse Title.ToString = String.Empty Then
      Title = cTitle
    End If
    If Log.Trace.UnitTestsMode Then
      Throw New Exception(Prompt)
    End If
    Return Microsoft.VisualBasic.MsgBox(Prompt, Buttons, Title)
  End Function

#End Region

End Class
