' Routes every toolbar and menu click of the main designer window to the designer control, the
' undo framework or the help browser, and keeps the window title in step with the loaded report.
' The click handler logs entry, gives focus to and repaints the control, dispatches on the clicked
' item's ID, logs exit and then rebuilds the title. Startup and shutdown both work with the shared
' thread controller. Load shows test and trace commands only when registry flags are set, makes
' sure a report exists and then resumes the controller, while ExitApplication suspends it around
' the save prompt and then either stops it or restores it.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExRegistryServices
Imports Syncfusion.Windows.Forms.Tools

Imports com.sap.bi.et.common.appl


Partial Public Class RDfMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameterless callback signature, so a listener gets no arguments and must read any state it
    ''' needs from the form or its controller.
    ''' </summary>
    Public Delegate Sub BeforeCloseReportEventHandler()

    '****************************************************************************************************
    '* All events incoming from the XPToolbars are handled here                                         *
    '* they are relayed to the RDControl if possible, else directly to the desired application           *
    '****************************************************************************************************
    Private Sub MainFrameBarManager1_ItemClicked(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Tools.XPMenus.BarItemClickedEventArgs) Handles ctlMainFrameBarManager.ItemClicked
        ' Any exception thrown by a command is logged and swallowed here so it never leaves the
        ' event handler; in that case the exit log entry and the title refresh below are skipped.
        Try
            Log.Push(Log.Level.Data, "-> User pressed item:" + args.ClickedBarItem.ID, Nothing)
            '* Focus must be given to the designer control all time, otherwise some commands have no affect
            RDControl.Focus()
            '* redraw control bofore execution, but wait until all repaint stuff of the last cmd is done
            RDControl.Refresh()
            ' Dispatch compares the clicked item's ID string against each command's ID, and only
            ' the first matching Case runs.
            Select Case args.ClickedBarItem.ID
                'File
                Case cmdNew.ID, cmdClose.ID : RDControl.startNewReport()
                Case cmdOpen.ID : RDControl.loadReport()
                Case cmdExit.ID : Me.Close()
                ' The Boolean is the only difference between Save (False) and Save As (True).
                Case cmdSave.ID : RDControl.SaveToBackend(False)
                Case cmdSaveAs.ID : RDControl.SaveToBackend(True)
                Case cmdSaveToFile.ID : RDControl.SaveToFile()
                Case cmdDeleteReport.ID : RDControl.DeleteReport()
                Case cmdPageSetup.ID : RDControl.ShowPageSetup()

                    'Edit
                Case cmdPrintPreview.ID : RDControl.LaunchTool(RDCommon.eBExTool.ExportPDF, False)

                Case cmdPublishToRole.ID : RDControl.LaunchTool(RDCommon.eBExTool.OpenSave, False)
                ' Publishing to the portal and launching the broadcaster open the same tool and
                ' differ only in the Boolean flag.
                Case cmdPublishToPCD.ID : RDControl.LaunchTool(RDCommon.eBExTool.Broadcaster, True)
                Case cmdLaunchBroadcaster.ID : RDControl.LaunchTool(RDCommon.eBExTool.Broadcaster, False)
                Case cmdEditDescription.ID : RDControl.EditDescription()
                Case cmdExecute.ID : RDControl.Execute()
                    'OLE functions
                Case cmdCut.ID : RDControl.Cut()
                Case cmdCopy.ID : RDControl.Copy()
                Case cmdPaste.ID : RDControl.Paste()
                Case cmdPasteContents.ID : RDControl.PasteContents()

                Case cmdDelete.ID : RDControl.DeleteElement()
                Case cmdDeleteSection.ID : RDControl.DeleteSection(True)
                Case cmdUndo.ID : RDUndoFrameWork.UnDo()
                Case cmdRedo.ID : RDUndoFrameWork.Redo()

                    'View
                Case cmdShowReportStructure.ID : RDControl.SetWindowVisibility(RDCommon.eToggleVisibility.ReportStructure, Not cmdShowReportStructure.Checked)
                ' Each View toggle passes the negation of the item's Checked state at click time,
                ' so a checked item (window shown) sends False and an unchecked one sends True.
                Case cmdShowFieldCatalog.ID : RDControl.SetWindowVisibility(RDCommon.eToggleVisibility.FieldCatalog, Not cmdShowFieldCatalog.Checked)
                Case cmdShowPropertiesDlg.ID : RDControl.SetWindowVisibility(RDCommon.eToggleVisibility.PropertyDlg, Not cmdShowPropertiesDlg.Checked)
                Case cmdShowFormatCatalog.ID : RDControl.SetWindowVisibility(RDCommon.eToggleVisibility.FormatCatalog, Not cmdShowFormatCatalog.Checked)
                Case cmdShowGroupLevel.ID : RDControl.SetWindowVisibility(RDCommon.eToggleVisibility.GroupLevel, Not cmdShowGroupLevel.Checked)
                Case cmdShowRuler.ID : RDControl.SetWindowVisibility(RDCommon.eToggleVisibility.Ruler, Not cmdShowRuler.Checked)
                    'Insert
                Case cmdInsertSectionQuery.ID : RDControl.InsertSection("dynamic")
                ' InsertSection takes the section kind as a string: "dynamic" for a query-bound
                ' section, "static" for a plain one, or "PageHeader"/"PageFooter"; checking the
                ' data provider reloads the query fields instead.
                Case cmdCheckDataprovider.ID : RDControl.UpdateQueryFields()
                Case cmdInsertPageHeader.ID : RDControl.InsertSection("PageHeader")
                Case cmdInsertPageFooter.ID : RDControl.InsertSection("PageFooter")
                Case cmdInsertSection.ID : RDControl.InsertSection("static")

                Case cmdInsertText.ID : RDControl.InsertIntoCell(RDCellComponent.eComponentType.CustomText)
                Case cmdInsertGrafic.ID : RDControl.InsertIntoCell(RDCellComponent.eComponentType.Image)
                Case cmdInsertChart.ID : RDControl.InsertIntoCell(RDCellComponent.eComponentType.BWChart)

                    'Format
                Case cmdEditFormat.ID : RDControl.EditFormat()
                ' The theme name is read from the combo box's text, so it can be typed as well as
                ' picked.
                Case cmdThemes.ID : RDControl.SwitchTheme(cmdThemes.TextBoxValue)
                Case cmdFont.ID
                    ' The font name is taken as typed, so it may not be in the dropdown yet.
                    Dim sFont As String = cmdFont.TextBoxValue
                    RDControl.FormatFont(cmdFont.ID, sFont)
                    ' A newly used font name is added to the dropdown once; the Contains check
                    ' keeps repeated use of the same name from adding duplicates.
                    If Not cmdFont.ChoiceList.Contains(sFont) Then
                        cmdFont.ChoiceList.Add(sFont)
                    End If
                ' Font name and font size both go through FormatFont, which is told which one to
                ' set by the item ID passed with the value.
                Case cmdFontSize.ID : RDControl.FormatFont(cmdFontSize.ID, cmdFontSize.TextBoxValue)
                Case cmdBorderNone.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.None)
                Case cmdBorderAll.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.All)
                Case cmdBorderRight.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.Right)
                Case cmdBordersLeft.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.Left)
                Case cmdBorderTop.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.Top)
                Case cmdBordersBottom.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.Bottom)
                Case cmdInsertRule.ID : RDControl.InsertRule()

                ' True inserts row patterns for hierarchy levels and False inserts them for
                ' hierarchy nodes.
                Case cmdAddHierLevels.ID : RDControl.InsertHierRowpatterns(True)
                Case cmdAddHierNodes.ID : RDControl.InsertHierRowpatterns(False)

                    'Tools
                Case cmdLaunchQueryDesigner.ID : RDControl.LaunchTool(RDCommon.eBExTool.QueryDesigner, False)
                Case cmdLaunchWebAnalyzer.ID : RDControl.LaunchTool(RDCommon.eBExTool.WebAnalyzer, False)
                Case cmdShowOptions.ID : RDControl.ShowOptions()

                    'Help
                Case cmdShowDocumentation.ID
                    Try
                        Dim sTempPath As String = ""
                        ' The documentation URL for the designer topic is opened with
                        ' Process.Start, which hands it to the system's default handler.
                        System.Diagnostics.Process.Start(Communication.BExURLServices.GetDocuUrl(Communication.BExURLServices.BExTopic.Designer, sTempPath, Nothing))

                    Catch cerror As Communication.BExURLServices.CommunicationError
                        ' Only CommunicationError is handled here with message text 723 (fallback
                        ' "Error in help command"); any other exception reaches the outer catch.
                        Message.Error("", RDCommon.GetTextFromBW("723", "Error in help command", "", "", "", ""))
                    End Try
                Case cmdShowAboutBox.ID : RDControl.ShowAboutBox()

                Case cmdFillColor.ID
                    Dim c As System.Drawing.Color
                    ' FormatColor receives only the item ID, and that ID tells it whether to
                    ' change the fill or the font color.
                    RDControl.FormatColor(cmdFillColor.ID)
                Case cmdFontColor.ID
                    Dim c As System.Drawing.Color
                    RDControl.FormatColor(cmdFontColor.ID)
                Case cmdBold.ID : RDControl.FormatBIU("bold")
                Case cmdItalic.ID : RDControl.FormatBIU("italic")
                Case cmdAlignLeft.ID : RDControl.FormatSetAlignment(RDCellStyle.eHAlignVal.Left)
                Case cmdAlignCenter.ID : RDControl.FormatSetAlignment(RDCellStyle.eHAlignVal.Center)
                Case cmdAlignRight.ID : RDControl.FormatSetAlignment(RDCellStyle.eHAlignVal.Right)
                ' Vertical alignments use their own enum, distinct from the horizontal one used by
                ' the three cases above.
                Case cmdAlignTop.ID : RDControl.FormatSetAlignment(RDCellStyle.eVAlignVal.Top)
                Case cmdAlignMiddle.ID : RDControl.FormatSetAlignment(RDCellStyle.eVAlignVal.Middle)
                Case cmdAlignBottom.ID : RDControl.FormatSetAlignment(RDCellStyle.eVAlignVal.Bottom)
                Case cmdMergeCells.ID : RDControl.MergeCells()
                Case cmdUnmergeCells.ID : RDControl.UnMergeCells()


                ' Matched by a literal ID and doing nothing, so this item never reaches Case Else
                ' and its debug failure.
                Case "SaveAsTemplate"

                    'Legacy cases
                Case cmdColumnAlign.ID : RDControl.AlignColumns()
                ' The older Borders item behaves exactly like Border All.
                Case cmdBorders.ID : RDControl.FormatSetBorder(RDReportCommon.eBorderOrientation.All)

                    'Tracing commands
                Case cmdStartTrace.ID : RDControl.StartTrace()
                Case cmdStopTrace.ID : RDControl.StopTrace()
                Case cmdRunTrace.ID : RDControl.RunTrace()

                Case Else
                    ' Unknown IDs run no command; they are only reported through the debug log.
                    Log.Debug.Fail("Case Else", "")
            End Select

            ' This entry is written only if the command returned normally, so a "->" entry in the
            ' log without a matching "<-" marks a command that threw.
            Log.Push(Log.Level.Data, "<- User pressed item:" + args.ClickedBarItem.ID, Nothing)

            ' Called after every successful command because New, Open, Save As and Close can
            ' replace the report or change its description.
            SetAppTitle()
        Catch ex As System.Exception
            Log.Trace.Exception(ex, "Main Loop Catch")
        End Try
    End Sub

    '****************************************************************************************************
    '* set application title based on registry values
    '****************************************************************************************************
    Private Sub SetAppTitle()
        ' With a report loaded the title becomes application name, description and technical name,
        ' e.g. description "Sales" and technical name "ZSALES" give "<name> - Sales [ZSALES]";
        ' without one it is the name alone.
        Dim appname As String = RDReportCommon.BExRD
        If RDControl.Controller.Report Is Nothing Then
            Text = appname
        Else
            Text = appname & " - " & RDControl.Controller.Report.Description & " [" & RDControl.Controller.Report.TechName & "]"
        End If
    End Sub

    '****************************************************************************************************
    '* If Process is stopped this sub is always called up from the system
    '****************************************************************************************************
    Private Function ExitApplication() As Boolean
        ' Returns True when the application may end and False when the user answers the save
        ' prompt with anything other than Yes or No, such as Cancel.
        Dim erg As MsgBoxResult
        ' With no report there is nothing to save, so the background threads are stopped at once.
        If RDControl.Controller.Report Is Nothing = True Then
            RDThreadController.Instance.Stop()
            Return True
        Else
            Try
                ' Background work is paused before the save prompt; it is later either stopped for
                ' exit or restored if exit is cancelled.
                RDThreadController.Instance.Suspend()
                erg = RDControl.Controller.SaveModifiedReport()
                ' Yes (saved) and No (discarded) both mean the user chose to go on, so the report
                ' is closed before the threads stop.
                If erg = MsgBoxResult.Yes Or erg = MsgBoxResult.No Then
                    RDControl.Controller.CloseReport()
                    RDThreadController.Instance.Stop()
                    Return True
                Else
                    RDThreadController.Instance.Restore()
                    Return False
                End If
            Catch ex As System.Exception
                Log.Trace.Exception(ex, Nothing)
                ' A failure while saving or closing still lets the application end rather than
                ' keeping the window open.
                Return True
            End Try
        End If
    End Function

    '****************************************************************************************************
    '* All further initializations- Automaton,etc. must be inistialized here
    '****************************************************************************************************
    Private Sub RDfMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Save To File appears only when the RD TEST_MODE registry flag is true.
        cmdSaveToFile.Visible = False
        If RegistryGetBool("RD", "TEST_MODE", False) = True Then
            cmdSaveToFile.Visible = True
        End If
        ' The three trace commands are hidden by default and shown together only when the RD TRACE
        ' setting is true.
        cmdStartTrace.Visible = False
        cmdStopTrace.Visible = False
        cmdRunTrace.Visible = False
        If GetRegAppSettingBool("RD", "TRACE", False) Then
            cmdStartTrace.Visible = True
            cmdStopTrace.Visible = True
            cmdRunTrace.Visible = True
        End If

        Dim report As RDReport = RDControl.Controller.Report
        ' A new empty report is started when none is loaded yet, so the structure reload below
        ' always has a report to work on.
        If report Is Nothing Then RDControl.startNewReport()
        ' Showing the structure is no change to the report: NoRedraw keeps it unmodified.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ReloadReportStructure Or RDCommon.RedrawMode.NoRedraw, Nothing, Nothing)
        ' Suspended since RDControl.Init; requests made meanwhile run now.
        RDThreadController.Instance.Restore()
    End Sub

End Class
