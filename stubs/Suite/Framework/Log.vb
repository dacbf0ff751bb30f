' Stand-in for the suite's logging utility (com.sap.bi.et.common.appl.Log): writes to System.Diagnostics.Trace,
' never throws, never shows UI; keeps the unit-test switches and the queue of scripted answers.
Namespace com.sap.bi.et.common.appl

    ''' <summary>Logging facade: Push, Log.Debug.*, Log.Trace.* and the unit-test hooks.</summary>
    Public NotInheritable Class Log

#Region "Levels"
        ''' <summary>Severity of a log entry, from the most to the least important.</summary>
        Public Enum Level
            severe = 0
            [Error] = 1
            major = 2
            Warning = 3
            Moderate = 4
            Minor = 5
            Info = 6
            Info2 = 7
            Output = 8
            Entry = 9
            TraceFlow = 10
            Trace = 11
            PM_COMMAND = 12
            Data = 13
            Code = 14
            Detailed = 15
            Debug = 16
            Verbose = 17
            jedi = 18
            Full = 19
        End Enum

        Private Shared mTraceLevel As Level = Level.Info

        ''' <summary>Entries up to this level are written.</summary>
        Public Shared Property TraceLevel() As Level
            Get
                Return mTraceLevel
            End Get
            Set(ByVal iValue As Level)
                mTraceLevel = iValue
            End Set
        End Property
#End Region

#Region "Push"
        ''' <summary>Writes an information entry.</summary>
        Public Shared Sub Push(ByVal iMessage As String)
            Write(Level.Info, iMessage, Nothing)
        End Sub

        ''' <summary>Writes an information entry with a detail.</summary>
        Public Shared Sub Push(ByVal iMessage As String, ByVal iDetail As Object)
            Write(Level.Info, iMessage, iDetail)
        End Sub

        ''' <summary>Writes an entry of the given level.</summary>
        Public Shared Sub Push(ByVal iLevel As Level, ByVal iMessage As String, Optional ByVal iDetail As Object = Nothing)
            Write(iLevel, iMessage, iDetail)
        End Sub

        ''' <summary>Writes one line to System.Diagnostics.Trace when the level is within TraceLevel; never throws.</summary>
        Private Shared Sub Write(ByVal iLevel As Level, ByVal iMessage As String, ByVal iDetail As Object)
            Try
                If iLevel > mTraceLevel Then Exit Sub
                Dim lLine As String = DateTime.Now.ToString("HH:mm:ss.fff") & " [" & iLevel.ToString() & "] " & iMessage
                If iDetail IsNot Nothing AndAlso iDetail.ToString() <> "" Then lLine &= " | " & iDetail.ToString()
                System.Diagnostics.Trace.WriteLine(lLine)
            Catch
            End Try
        End Sub
#End Region

#Region "Checks"
        ''' <summary>Checks that only write what they find (Log.Debug and Log.Trace share them).</summary>
        Public MustInherit Class Checks

            ''' <summary>Logs an error when the condition is false.</summary>
            Public Shared Sub Assert(ByVal iCondition As Boolean, Optional ByVal iMessage As String = "", Optional ByVal iDetail As String = "")
                If Not iCondition Then Write(Level.Error, "ASSERT: " & iMessage, iDetail)
            End Sub

            ''' <summary>Logs an exception with its stack.</summary>
            Public Shared Sub Exception(ByVal iException As System.Exception, Optional ByVal iMessage As String = Nothing)
                If iException Is Nothing Then
                    Write(Level.Error, "EXCEPTION: " & iMessage, Nothing)
                Else
                    Write(Level.Error, "EXCEPTION: " & iMessage & " " & iException.GetType().Name & ": " & iException.Message, iException.StackTrace)
                End If
            End Sub

            ''' <summary>Logs a failure.</summary>
            Public Shared Sub Fail(ByVal iMessage As String, Optional ByVal iDetail As String = "")
                Write(Level.Error, "FAIL: " & iMessage, iDetail)
            End Sub

            ''' <summary>Logs a place the code did not expect to reach.</summary>
            Public Shared Sub StopHere(ByVal iMessage As String)
                Write(Level.Warning, "STOP: " & iMessage, Nothing)
            End Sub

        End Class

        ''' <summary>Developer checks.</summary>
        Public NotInheritable Class Debug
            Inherits Checks
        End Class

        ''' <summary>Checks that are also traced in production, and the unit-test hooks.</summary>
        Public NotInheritable Class Trace
            Inherits Checks

            Private Shared mUnitTestsMode As Boolean

            ''' <summary>True while a unit test or a trace replay drives the designer: no dialogs, answers come from Unit.InputString.</summary>
            Public Shared Property UnitTestsMode() As Boolean
                Get
                    Return mUnitTestsMode
                End Get
                Set(ByVal iValue As Boolean)
                    mUnitTestsMode = iValue
                End Set
            End Property

            ''' <summary>Scripted input and recorded prompts of unit tests and trace replays.</summary>
            Public NotInheritable Class Unit

                Private Shared mAnswers As New Queue(Of String)
                Private Shared mInput As String = ""
                Private Shared mSaid As String = ""
                Private Shared mQueryFolder As String = ""

                ''' <summary>The current scripted answer; when it is empty the next queued answer becomes current.
                ''' The code may overwrite it (e.g. with the rest of a "A\B" answer).</summary>
                Public Shared Property InputString() As String
                    Get
                        If mInput = "" AndAlso mAnswers.Count > 0 Then mInput = mAnswers.Dequeue()
                        Return mInput
                    End Get
                    Set(ByVal iValue As String)
                        mInput = If(iValue, "")
                    End Set
                End Property

                ''' <summary>Drops the current answer, so that the next read takes the next queued one.</summary>
                Public Shared Sub NextInput()
                    mInput = ""
                End Sub

                ''' <summary>Drops the current and all queued answers.</summary>
                Public Shared Sub ClearInput()
                    mInput = ""
                    mAnswers.Clear()
                End Sub

                ''' <summary>The last prompt the designer recorded instead of showing it; setting it logs it.</summary>
                Public Shared Property SomethingToSay() As String
                    Get
                        Return mSaid
                    End Get
                    Set(ByVal iValue As String)
                        mSaid = If(iValue, "")
                        Write(Level.Info, "SAY: " & mSaid, Nothing)
                    End Set
                End Property

                ''' <summary>Folder with the query files (&lt;query&gt;.xml) that unit tests read instead of the server.</summary>
                Public Shared Property RD_QueryInpurOfflineFolder() As String
                    Get
                        Return mQueryFolder
                    End Get
                    Set(ByVal iValue As String)
                        mQueryFolder = If(iValue, "")
                    End Set
                End Property

            End Class

        End Class
#End Region

    End Class

    ''' <summary>The level names as a type of their own (compared with Log.TraceLevel).</summary>
    Public NotInheritable Class LogLevel
        Public Const Debug As Log.Level = Log.Level.Debug
    End Class

End Namespace
