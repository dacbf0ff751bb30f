' Shows the outcome of a trace test run as a stack of per-call status rows plus an overall
' pass/fail colour, and offers link actions that push the run's results into version control
' through the p4 command. A caller adds rows with AddCall while the run proceeds, then calls
' FinalizeTest, which stores the trace folder, trace file name and diff file path in the form's
' fields. The diff link and both check-in links read those fields, so they act on real paths only
' after FinalizeTest has run. Updating references copies each OUTPUT file over its REFERENCES
' counterpart. Checking in opens every reference, query and fixed trace file with edit and add,
' and registers the trace in a runner batch file.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.Communication

Public Class frmTraceReport
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Builds one CallStatus row and moves it to child index 0. Docking lays out children from the
    ''' highest index down, so index 0 places each new row beneath the earlier ones and keeps rows
    ''' in the order they were added; without the move the newest row would appear at the top.
    ''' </summary>
    Public Sub AddCall(ByVal iCall As String, _
                       ByVal iDesc As String, _
                       ByVal iStatus As Boolean)

        Dim lCallStatus As New CallStatus(iCall, iDesc, iStatus)

        pnlCalls.Controls.Add(lCallStatus)
        pnlCalls.Controls.SetChildIndex(lCallStatus, 0)

    End Sub

    ''' <summary>
    ''' Set only by FinalizeTest and read by the link handlers; until then they hold empty strings,
    ''' so the handlers build paths such as \OUTPUT\ with no folder in front.
    ''' </summary>
    Private mDiffFile As String = ""
    Private mTraceFolder As String = ""
    Private mTraceFile As String = ""

    Public Sub FinalizeTest(ByVal lTraceFolder As String, _
                            ByVal lTraceFile As String, _
                            ByVal lDiffFile As String, _
                            ByVal lResult As Boolean)

        mDiffFile = lDiffFile
        mTraceFolder = lTraceFolder
        mTraceFile = lTraceFile

        ' Green marks a passing run, red any other result.
        If lResult = True Then
            Me.pnlStatusAll.BackColor = Color.Green
        Else
            Me.pnlStatusAll.BackColor = Color.Red
        End If

    End Sub

    Private Sub lblDiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDiff.Click

        ' The diff path is wrapped in double quotes so that a path containing spaces reaches the
        ' browser launcher as one argument.
        Call BExURLServices.LaunchWebBrowser("""" & mDiffFile & """", 1)

    End Sub

    Private Sub lblUpdaterefs_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblUpdaterefs.LinkClicked

        Try

            Dim lNoOfError As Integer = 0

            Dim lAllFiles As ArrayList
            Dim lFile As String
            Dim lFileCont As String
            Dim lFileRef As String

            ' Lists all files under the trace folder's OUTPUT directory; each path is mapped to
            ' the same relative path under REFERENCES by swapping the folder segment, e.g.
            ' C:\t\OUTPUT\a.xml becomes C:\t\REFERENCES\a.xml.
            lAllFiles = BExDirectoryServices.GetFiles(mTraceFolder & "\OUTPUT\", "*.*", True, 0)

            For Each lFile In lAllFiles

                lFileRef = lFile.Replace("\OUTPUT\", "\REFERENCES\")

                lFileCont = BExFileServices.FileToStringFN(lFile)

                ' A file whose text contains lowercase 'exception' (case-sensitive match) is
                ' counted and reported, and its reference is left untouched; every other file
                ' overwrites its reference.
                If lFileCont.IndexOf("exception") > -1 Then
                    lNoOfError += 1
                    Call Message.Warning("", "Exception in File: " & lFileRef)
                Else
                    ' Edit before the write and add after it, so references already under version
                    ' control and newly created ones both end up opened.
                    Call BExFileServices.ExecuteBatchFN("p4", "edit """ & lFileRef & """", True, 5000)
                    Call BExFileServices.StringToFileFN(lFileRef, lFileCont)
                    Call BExFileServices.ExecuteBatchFN("p4", "add """ & lFileRef & """", True, 5000)
                End If

            Next lFile

            ' A single file containing 'exception' makes the summary report NOT OK, even though
            ' the clean files have still been copied.
            If lNoOfError = 0 Then
                Call Message.Info("", "Trace References-Update: OK")
            Else
                Call Message.Error("", "Trace References-Update: NOT OK (some OUTPUT files have word 'exception' inside !)")
            End If

        Catch ex As System.Exception

            ' Any failure, such as an unreadable file, ends the loop and is only logged; files
            ' handled before it keep their new contents.
            Log.Trace.Exception(ex, Nothing)

        End Try

    End Sub

    Private Sub lblCheckIn_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblCheckIn.LinkClicked

        Try

            Dim lAllRefFiles As ArrayList
            Dim lAllQryFiles As ArrayList
            Dim lFileContS As String
            Dim lFileContR As String
            Dim lFileRef As String
            Dim lFileB As String

            ' Every file under REFERENCES and then under QUERIES gets edit followed by add, so
            ' tracked files and new ones are both opened.
            lAllRefFiles = BExDirectoryServices.GetFiles(mTraceFolder & "\REFERENCES\", "*.*", True, 0)

            Dim lFileRefLoc As String
            For Each lFileRefLoc In lAllRefFiles

                Call BExFileServices.ExecuteBatchFN("p4", "edit """ & lFileRefLoc & """", True, 5000)
                Call BExFileServices.ExecuteBatchFN("p4", "add """ & lFileRefLoc & """", True, 5000)

            Next lFileRefLoc

            lAllQryFiles = BExDirectoryServices.GetFiles(mTraceFolder & "\QUERIES\", "*.*", True, 0)

            Dim lFileQryLoc As String
            For Each lFileQryLoc In lAllQryFiles

                Call BExFileServices.ExecuteBatchFN("p4", "edit """ & lFileQryLoc & """", True, 5000)
                Call BExFileServices.ExecuteBatchFN("p4", "add """ & lFileQryLoc & """", True, 5000)

            Next lFileQryLoc

            ' The trace file and four fixed XML files beside it are opened the same way, e.g.
            ' folder C:\t and trace run1 give C:\t\run1.trc.
            Call BExFileServices.ExecuteBatchFN("p4", "edit """ & mTraceFolder & "\" & mTraceFile & ".trc""", True, 5000)
            Call BExFileServices.ExecuteBatchFN("p4", "add """ & mTraceFolder & "\" & mTraceFile & ".trc""", True, 5000)

            Call BExFileServices.ExecuteBatchFN("p4", "edit """ & mTraceFolder & "\BExThemesOffline.xml""", True, 5000)
            Call BExFileServices.ExecuteBatchFN("p4", "add """ & mTraceFolder & "\BExThemesOffline.xml""", True, 5000)

            Call BExFileServices.ExecuteBatchFN("p4", "edit """ & mTraceFolder & "\INITIAL_REPORT.xml""", True, 5000)
            Call BExFileServices.ExecuteBatchFN("p4", "add """ & mTraceFolder & "\INITIAL_REPORT.xml""", True, 5000)

            Call BExFileServices.ExecuteBatchFN("p4", "edit """ & mTraceFolder & "\INITIAL_REPORT_RD.xml""", True, 5000)
            Call BExFileServices.ExecuteBatchFN("p4", "add """ & mTraceFolder & "\INITIAL_REPORT_RD.xml""", True, 5000)

            Call BExFileServices.ExecuteBatchFN("p4", "edit """ & mTraceFolder & "\INITIAL_REPORT_RI.xml""", True, 5000)
            Call BExFileServices.ExecuteBatchFN("p4", "add """ & mTraceFolder & "\INITIAL_REPORT_RI.xml""", True, 5000)

            ' Runner batch file in the shared temp location, where each trace is registered once.
            lFileB = RDCommon.TempPath & "RDTraceRunner\veriexec.bat"

            lFileContR = BExFileServices.FileToStringFN(lFileB)

            ' Skips the update when the batch already holds the -trace argument for this exact
            ' trace, so repeated check-ins add no duplicate lines.
            If lFileContR.IndexOf("-trace """ & mTraceFolder & "\" & mTraceFile & ".trc""") > -1 Then
                'already updated ! 
            Else
                Call BExFileServices.ExecuteBatchFN("p4", "edit """ & lFileB & """", True, 5000)
                ' Inserts the runner line directly above the end marker; if the marker text is
                ' absent, Replace changes nothing and the file is written back unchanged.
                lFileContS = lFileContR.Replace("rem -- END OF TRACE --", "RDTraceRunner.exe -trace """ & mTraceFolder & "\" & mTraceFile & ".trc""" & vbCrLf & "rem -- END OF TRACE --")
                Call BExFileServices.StringToFileFN(lFileB, lFileContS)
                Call BExFileServices.ExecuteBatchFN("p4", "add """ & lFileB & """", True, 5000)
            End If

            ' Writes a one-line expected-output file named after the trace, e.g. run1.txt
            ' containing "OK: C:\t\run1.trc", opened and added like the other files.
            lFileRef = RDCommon.TempPath & "RDTraceRunner\verioutputref\" & mTraceFile & ".txt"
            Call BExFileServices.ExecuteBatchFN("p4", "edit """ & lFileRef & """", True, 5000)
            Call BExFileServices.StringToFileFN(lFileRef, "OK: " & mTraceFolder & "\" & mTraceFile & ".trc")
            Call BExFileServices.ExecuteBatchFN("p4", "add """ & lFileRef & """", True, 5000)

            Call Message.Info("", "Trace Chek-In: OK")

        Catch ex As System.Exception

            ' Failures are only logged, and steps done before the failure stay in effect.
            Log.Trace.Exception(ex, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Bordered row showing a call label, a description and a green or red status square; it docks
    ''' to the top of its parent at a fixed height of 40, so rows stack vertically.
    ''' </summary>
    Public Class CallStatus
        Inherits Panel

        Public Sub New(ByVal iCall As String, _
                       ByVal iDesc As String, _
                       ByVal iStatus As Boolean)

            ' Layout is suspended while the child controls are positioned, then resumed at the end
            ' without forcing a layout pass.
            Me.SuspendLayout()

            Me.lblCount1 = New System.Windows.Forms.Label()
            Me.lblDesc1 = New System.Windows.Forms.Label()
            Me.pnlStat1 = New System.Windows.Forms.Panel()
            ' 
            ' lblCount1 
            ' 
            Me.lblCount1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblCount1.Location = New System.Drawing.Point(10, 10)
            Me.lblCount1.Name = "lblCount1"
            Me.lblCount1.Size = New System.Drawing.Size(50, 23)
            Me.lblCount1.TabIndex = 0
            Me.lblCount1.Text = "9999"
            ' 
            ' lblDesc1 
            ' 
            Me.lblDesc1.Location = New System.Drawing.Point(60, 10)
            Me.lblDesc1.Name = "lblDesc1"
            Me.lblDesc1.Size = New System.Drawing.Size(420, 25)
            Me.lblDesc1.TabIndex = 1
            Me.lblDesc1.Text = "Description"
            ' 
            ' pnlStat1 
            ' 
            Me.pnlStat1.Location = New System.Drawing.Point(500, 10)
            Me.pnlStat1.Name = "pnlStat1"
            Me.pnlStat1.Size = New System.Drawing.Size(30, 20)
            Me.pnlStat1.TabIndex = 2
            ' 
            ' CallStatus 
            ' 
            Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.Controls.Add(Me.pnlStat1)
            Me.Controls.Add(Me.lblDesc1)
            Me.Controls.Add(Me.lblCount1)
            Me.Dock = System.Windows.Forms.DockStyle.Top
            Me.Location = New System.Drawing.Point(0, 0)
            Me.Name = "pnlCallStatus"
            Me.Size = New System.Drawing.Size(568, 40)
            Me.TabIndex = 0

            ' The placeholder texts set above are replaced here by the caller's values.
            Me.lblCount1.Text = iCall
            Me.lblDesc1.Text = iDesc

            If iStatus = True Then
                Me.pnlStat1.BackColor = Color.Green
            Else
                Me.pnlStat1.BackColor = Color.Red
            End If

            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents lblCount1 As System.Windows.Forms.Label
        Friend WithEvents lblDesc1 As System.Windows.Forms.Label
        Friend WithEvents pnlStat1 As System.Windows.Forms.Panel

    End Class

End Class
