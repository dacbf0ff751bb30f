' Keeps the main designer window's menus, toolbar and status bar in step with the report control's
' state. Control-raised events (element change, new report, undo stack change) feed
' SetCommandStatus, which then calls the cut/copy/paste, insert and format helpers, so each
' refresh recomputes every command state from the current selection, clipboard and undo lists.
' Status-bar panels are created once and then filled by handlers for element, position and unit
' events. The unit handler sets the shared pixel ratio and rounding places that the size and
' position texts rely on. The remaining handlers build the border and undo drop-downs and decide
' whether the form may close.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExSharedImageList


Partial Public Class RDfMain
    Inherits System.Windows.Forms.Form

#Region "Members"

#End Region

#Region "Methods"

#Region "Perform Status"

    ''' <summary>
    ''' Every command starts disabled, so a null element or one that cannot be copied leaves all
    ''' four off. Cut and copy are enabled together. Both paste commands need a non-empty clipboard
    ''' and an element that accepts the stored selection, and they use the same test, so they always
    ''' match.
    ''' </summary>
    Private Sub SetCutCopyPasteStatus(ByVal iElement As IRD_Element)

        cmdCut.Enabled = False
        cmdCopy.Enabled = False
        cmdPaste.Enabled = False
        cmdPasteContents.Enabled = False

        If iElement IsNot Nothing AndAlso iElement.CanCopy Then
            'element can be copied
            cmdCut.Enabled = True
            cmdCopy.Enabled = True

            If RDClipBoard.isEmpty Then
                cmdPaste.Enabled = False
                cmdPasteContents.Enabled = False
            Else
                cmdPaste.Enabled = iElement.CanPasteInto(RDClipBoard.StoredSelection)
                cmdPasteContents.Enabled = iElement.CanPasteInto(RDClipBoard.StoredSelection)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Recomputes every selection-dependent command from scratch, then decides the section and
    ''' column-align commands from the document and report alone, so those two do not depend on the
    ''' element that was passed in.
    ''' </summary>
    Private Sub SetCommandStatus(ByVal iElement As RDSelection)

        ' Undo and redo depend only on whether their lists hold entries, which is why the
        ' undo-stack handler calls this method again after each change.
        cmdUndo.Enabled = RDUndoFrameWork.UndoList.Count > 0
        cmdRedo.Enabled = RDUndoFrameWork.RedoList.Count > 0

        Dim loReport As RDReport
        Dim lbInsertRule As Boolean
        Dim lbResetHideKeyfigures As Boolean

        loReport = Me.RDControl.Controller.Report
        ' Deleting needs a report that exists and is not new. A freshly created, unsaved report
        ' keeps this command off.
        cmdDeleteReport.Enabled = loReport IsNot Nothing AndAlso Not loReport.IsNew

        cmdCheckDataprovider.Enabled = False

        ' Each of these insert commands stays available only until its page header or footer
        ' exists.
        cmdInsertPageHeader.Enabled = RDReportCommon.PageHeader Is Nothing
        cmdInsertPageFooter.Enabled = RDReportCommon.PageFooter Is Nothing

        ' If the document has no current selection, the argument is dropped. Everything below then
        ' takes the disabled path, even when a caller passed a non-null selection.
        If Me.RDControl.MainDocument.CurrentSelection Is Nothing Then
            iElement = Nothing
        End If

        ' Formatting is evaluated first and separately. It handles a null element on its own.
        SetFormatCommandsStatus(iElement)

        If iElement Is Nothing Then
            cmdDelete.Enabled = False
            cmdDelete.Text = RDCommon.GetTextFromBW("226", "Delete")
            SetCutCopyPasteStatus(iElement)

            SetInsertCommandsStatus(False)
            cmdColumnAlign.Enabled = False

            cmdInsertRule.Enabled = False
            mnuFormatHierarchy.Visible = False
            cmdMergeCells.Enabled = False
            cmdUnmergeCells.Enabled = False
        Else

            cmdDelete.Enabled = iElement.CanDelete
            cmdDelete.Text = iElement.MenuDeleteText
            SetCutCopyPasteStatus(iElement)

            SetInsertCommandsStatus(iElement.CanInsert)

            lbInsertRule = False
            lbResetHideKeyfigures = False
            Dim loRDSelection = TryCast(iElement, RDSelection)
            If loRDSelection IsNot Nothing Then
                Dim loRDElement = loRDSelection.RDElement
                ' Rule insertion and the hierarchy menu are considered only for elements whose
                ' block type is "dynamic". If the block's query is not of the Dynamic type, the
                ' data-provider check is offered instead, and rules stay off.
                If loRDElement IsNot Nothing AndAlso loRDElement.GetCorrespondingBlock IsNot Nothing AndAlso loRDElement.GetCorrespondingBlock.BlockType = "dynamic" Then
                    If loRDElement.GetCorrespondingBlock.Query.QueryType = com.sap.bi.et.ReportDesigner.RDQuery.eQueryType.Dynamic Then
                        ' Blocks and groups never allow rules. For other elements, Level indexes
                        ' the query's row dimensions. Level 0 leaves both flags false, while Level
                        ' 2, for example, looks at RowDimensions(2).
                        If TypeOf loRDElement Is RDBlock Or TypeOf loRDElement Is RDGroup Then
                            lbInsertRule = False
                        ElseIf loRDElement.Level > 0 Then
                            'must be a dimension value
                            If ((CType(loRDElement.GetCorrespondingBlock.Query.RowDimensions(loRDElement.Level), com.sap.bi.et.ReportDesigner.RDDimension)).IsStructure) Then
                                lbInsertRule = False
                            Else
                                lbInsertRule = True         'Except there are measures selected
                            End If
                            ' This test is separate from the structure test. An active hierarchy
                            ' shows the hierarchy format menu whether or not rules are allowed.
                            If (CType(loRDElement.GetCorrespondingBlock.Query.RowDimensions(loRDElement.Level), com.sap.bi.et.ReportDesigner.RDDimension)).HierarchyActive Then
                                lbResetHideKeyfigures = True
                            End If
                        End If
                    Else
                        cmdCheckDataprovider.Enabled = True
                    End If
                End If
            End If
            cmdInsertRule.Enabled = lbInsertRule
            mnuFormatHierarchy.Visible = lbResetHideKeyfigures

            'Merge only Makes sense for Selections 
            If TypeOf iElement Is RDSelection Then
                ' Merge and unmerge are decided by the selection itself through its CanMerge and
                ' CanUnmerge checks.
                cmdMergeCells.Enabled = (RDReportCommon.cRDSelection(iElement).CanMerge)
                cmdUnmergeCells.Enabled = (RDReportCommon.cRDSelection(iElement).CanUnmerge)
            Else
                cmdMergeCells.Enabled = False
                cmdUnmergeCells.Enabled = False
            End If

        End If

        If Me.RDControl.MainDocument.CurrentSelection Is Nothing Then
            cmdDeleteSection.Enabled = False
        Else
            cmdDeleteSection.Enabled = True
        End If

        ' Column alignment needs at least two blocks in the report. With 2 blocks it is enabled;
        ' with 1 block, or no report, it is disabled.
        If loReport IsNot Nothing AndAlso loReport.Blocks.Count > 1 Then
            cmdColumnAlign.Enabled = True
        Else
            cmdColumnAlign.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Text, graphic and chart insertion are always switched on or off together.
    ''' </summary>
    Private Sub SetInsertCommandsStatus(ByVal iStatus As Boolean)
        cmdInsertText.Enabled = iStatus
        cmdInsertGrafic.Enabled = iStatus
        cmdInsertChart.Enabled = iStatus
    End Sub

    '******************************************************************************
    'Arguments:             Name                    DataType        Description
    '                       iElement                IRD_Element     Element, whichs styles will be 
    '******************************************************************************
    Private Sub SetFormatCommandsStatus(ByVal iElement As IRD_Element)
        'Only to enable formatting if cell is selected
        Dim lbFormat As Boolean
        If iElement Is Nothing Then
            lbFormat = False
        Else
            lbFormat = iElement.CanFormat
        End If

        ' Swatches and font boxes are reset before anything else. This way a null element, a
        ' missing style or an exception part-way through never leaves values from the previous
        ' selection on screen.
        RepaintColor(cmdFontColor.ImageIndex, Color.LightGray)
        RepaintColor(cmdFillColor.ImageIndex, Color.LightGray)
        cmdFont.TextBoxValue = ""
        cmdFontSize.TextBoxValue = ""

        ' The format commands are first enabled as a group. The steps below may then turn the fill
        ' and alignment commands back off, depending on the cell format.
        If lbFormat Then

            mnuFormat.Enabled = True
            cmdEditFormat.Enabled = True
            cmdFont.Enabled = True
            cmdFontSize.Enabled = True
            cmdFontColor.Enabled = True
            cmdBold.Enabled = True
            cmdItalic.Enabled = True
            cmdFillColor.Enabled = True
            cmdAlignCenter.Enabled = True
            cmdAlignLeft.Enabled = True
            cmdAlignRight.Enabled = True
            cmdAlignTop.Enabled = True
            cmdAlignMiddle.Enabled = True
            cmdAlignBottom.Enabled = True

            ' Any exception here is logged and swallowed. Commands already set keep their state,
            ' and the border steps after the Try still run.
            Try
                Dim loCellStyle As RDCellStyle
                Dim lHorAlign As RDCellStyle.eHAlignVal
                Dim loRDText As RDTextStyle
                Dim lVertAlign As RDCellStyle.eVAlignVal

                Dim loFormat = iElement.Format
                If loFormat IsNot Nothing Then
                    loCellStyle = loFormat.CellStyle
                    loRDText = loFormat.TextStyle

                    If loCellStyle IsNot Nothing Then
                        ' The element has a style but no cell format of its own. Fill and every
                        ' alignment command are disabled and unchecked, and the fill swatch is
                        ' painted black.
                        If iElement.DoesNotHaveCellFormat Then
                            RepaintColor(cmdFillColor.ImageIndex, Color.Black)
                            mnuAlignment.Enabled = False
                            cmdAlignLeft.Checked = False
                            cmdAlignCenter.Checked = False
                            cmdAlignRight.Checked = False
                            cmdAlignTop.Checked = False
                            cmdAlignMiddle.Checked = False
                            cmdAlignBottom.Checked = False
                            cmdFillColor.Enabled = False
                            cmdAlignLeft.Enabled = False
                            cmdAlignCenter.Enabled = False
                            cmdAlignRight.Enabled = False
                            cmdAlignTop.Enabled = False
                            cmdAlignMiddle.Enabled = False
                            cmdAlignBottom.Enabled = False
                        Else
                            RepaintColor(cmdFillColor.ImageIndex, loCellStyle.BackgroundColor)
                            lHorAlign = loCellStyle.HorizontalAlign
                            ' BeginOfLine counts as left and EndOfLine counts as right, so either
                            ' value checks the matching button. Any other horizontal value leaves
                            ' all three buttons unchecked.
                            cmdAlignLeft.Checked = (lHorAlign = RDCellStyle.eHAlignVal.Left Or lHorAlign = RDCellStyle.eHAlignVal.BeginOfLine)
                            cmdAlignCenter.Checked = (lHorAlign = RDCellStyle.eHAlignVal.Center)
                            cmdAlignRight.Checked = (lHorAlign = RDCellStyle.eHAlignVal.Right Or lHorAlign = RDCellStyle.eHAlignVal.EndOfLine)

                            lVertAlign = loCellStyle.VerticalAlign
                            cmdAlignTop.Checked = (lVertAlign = RDCellStyle.eVAlignVal.Top)
                            cmdAlignMiddle.Checked = (lVertAlign = RDCellStyle.eVAlignVal.Middle)
                            cmdAlignBottom.Checked = (lVertAlign = RDCellStyle.eVAlignVal.Bottom)

                            cmdFillColor.Enabled = True
                            mnuAlignment.Enabled = True

                            cmdAlignLeft.Enabled = True
                            cmdAlignCenter.Enabled = True
                            cmdAlignRight.Enabled = True

                            cmdAlignTop.Enabled = True
                            cmdAlignMiddle.Enabled = True
                            cmdAlignBottom.Enabled = True

                        End If
                    Else
                        appl.Log.Debug.Fail("ohooo..")
                    End If


                    ' The text style is read independently of the cell style. Font, size, colour,
                    ' bold and italic can therefore show even when the cell style is missing.
                    If loRDText IsNot Nothing Then
                        RepaintColor(cmdFontColor.ImageIndex, loRDText.TextColor)
                        cmdFont.TextBoxValue = loRDText.FontFamily
                        cmdFontSize.TextBoxValue = CStr(loRDText.FontSize)
                        cmdBold.Checked = (loRDText.FontWeight = RDTextStyle.eFontWeight.Bold)
                        cmdItalic.Checked = (loRDText.FontStyle = RDTextStyle.eFontStyle.Italic)
                    Else
                        appl.Log.Debug.Fail("ohooo..")
                    End If
                Else
                    'keine Zelle selektiert
                    appl.Log.Debug.Fail("who does not have a format?")
                End If


            Catch ex As Exception
                appl.Log.Debug.Exception(ex)
            End Try

            cmdFillColor.UpdateUIOnAppIdle = True
            cmdFontColor.UpdateUIOnAppIdle = True

            ' Only the border command depends on the element's own CanBorder check. The format
            ' menu item below copies the result.
            cmdBorders.Enabled = iElement.CanBorder

        Else
            'no element selected
            cmdEditFormat.Enabled = False
            cmdFont.Enabled = False
            cmdFontSize.Enabled = False
            cmdBold.Enabled = False
            cmdItalic.Enabled = False
            cmdUnderline.Enabled = False
            cmdFontColor.Enabled = False
            cmdFillColor.Enabled = False
            mnuAlignment.Enabled = False
            cmdAlignLeft.Enabled = False
            cmdAlignCenter.Enabled = False
            cmdAlignRight.Enabled = False
            cmdAlignTop.Enabled = False
            cmdAlignMiddle.Enabled = False
            cmdAlignBottom.Enabled = False
            cmdBorders.Enabled = False
        End If

        ' The menu entry always mirrors the toolbar border command, in both branches.
        mnuBorders.Enabled = cmdBorders.Enabled

    End Sub

#End Region

#Region "Statusbar"

    ''' <summary>
    ''' Writes the text to the first panel and repaints the bar immediately, so the text appears
    ''' even while the UI thread stays busy. Failures from the panel lookup are ignored.
    ''' </summary>
    Private Sub UpdateStatusbar(ByVal IString As String, ByVal iImageindex As Integer)

        Try
            MainStatusBar.Panels.Item(0).Text = IString
        Catch

        End Try
        MainStatusBar.Refresh()

    End Sub

    ''' <summary>
    ''' Creates the five text panels in display order and subscribes to the control's unit, element
    ''' and position events. Each panel is created before the handler that fills it is attached.
    ''' </summary>
    Private Sub AddControlsToStatusBar()

        mStatusBarCopyCut = New RDStatusBarTextPanel
        mStatusBarCopyCut.Width = 200
        mStatusBarCopyCut.Content = ""
        Me.MainStatusBar.AddPanel(mStatusBarCopyCut)


        mStatusBarUnit = New RDStatusBarTextPanel
        mStatusBarUnit.Width = 50
        mStatusBarUnit.Content = ""
        Me.MainStatusBar.AddPanel(mStatusBarUnit)
        AddHandler RDControl.StatusBarUpdateUnit, AddressOf Me.UpdateUnitInStatusBar

        mStatusBarSize = New RDStatusBarTextPanel
        mStatusBarSize.Width = 120
        mStatusBarSize.Content = ""
        Me.MainStatusBar.AddPanel(mStatusBarSize)
        AddHandler RDControl.StatusBarUpdateElement, AddressOf Me.UpdateElementInStatusBar

        mStatusBarSelection = New RDStatusBarTextPanel
        mStatusBarSelection.Width = 200
        mStatusBarSelection.Content = ""
        Me.MainStatusBar.AddPanel(mStatusBarSelection)

        mStatusBarPosition = New RDStatusBarTextPanel
        mStatusBarPosition.Width = 120
        mStatusBarPosition.Content = ""
        Me.MainStatusBar.AddPanel(mStatusBarPosition)
        AddHandler RDControl.StatusBarUpdatePosition, AddressOf Me.UpdatePositionInStatusBar

        ' These two panels show block and clipboard coordinates. Those are filled only under
        ' Excel-like numbering, so the panels are hidden otherwise.
        If Not RDReportCommon.UseExcelLikeNumbering Then
            mStatusBarCopyCut.Visible = False
            mStatusBarSelection.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A null element blanks the size and selection panels. The copy/cut panel keeps its last text.
    ''' </summary>
    Private Sub UpdateElementInStatusBar(ByVal iElement As IRD_Element)

        If iElement Is Nothing Then
            mStatusBarSize.Content = ""
            mStatusBarSelection.Content = ""
        Else
            If RDReportCommon.UseExcelLikeNumbering Then
                ' The selection text is the block's position, a separator, and the translated
                ' coordinates of the element.
                mStatusBarSelection.Content = iElement.GetCorrespondingBlock.PositionInCollection & " | " & RDCommon.TranslateSelection(iElement.GetCoordinates())

                If RDClipBoard.isEmpty Then
                    ' The clipboard panel is refreshed only when an element change arrives, not
                    ' when the clipboard itself changes.
                    mStatusBarCopyCut.Content = "EMPTY"
                Else
                    Dim lCutCopy As String = ""
                    If RDClipBoard.IsCutMode Then
                        lCutCopy = "CUT | "
                    Else
                        lCutCopy = "COPY | "
                    End If
                    ' The clipboard text uses the block position and the coordinates of the
                    ' stored selection.
                    mStatusBarCopyCut.Content = lCutCopy & RDClipBoard.StoredSelection.GetCorrespondingBlock.PositionInCollection & " | " & RDCommon.TranslateSelection(RDClipBoard.StoredSelection.GetCoordinates())
                End If

            End If

            ' A width or height of -1 means there is no size to show, and the panel is blanked.
            ' Otherwise pixels are scaled by the current unit ratio and rounded. For example,
            ' Width 37 with a ratio of 0.1 and two places gives "W: 3.7".
            If iElement.Width <> -1 AndAlso iElement.Height <> -1 Then
                mStatusBarSize.Content = "W: " & Math.Round(iElement.Width * mRatioFromPixels, mDecimalPlacesForDisplay) _
                            & "   H: " & Math.Round(iElement.Height * mRatioFromPixels, mDecimalPlacesForDisplay) & ""
            Else
                mStatusBarSize.Content = ""
            End If
        End If

    End Sub


    ''' <summary>
    ''' Both coordinates are only rounded with the current decimal places, and no pixel ratio is
    ''' applied. Until a unit event arrives, the places field keeps whatever value it was
    ''' initialised with.
    ''' </summary>
    Private Sub UpdatePositionInStatusBar(ByVal iLeft As Double, ByVal iTop As Double)

        mStatusBarPosition.Content = "X: " & Math.Round(iLeft, mDecimalPlacesForDisplay) _
                    & "   Y: " & Math.Round(iTop, mDecimalPlacesForDisplay) & ""

    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Private Sub UpdateUnitInStatusBar(ByVal iScale As RDRulerControl.enumScaleMode)

        ' Maps the ruler's scale mode to a report unit. The cminch mode is shown and converted as
        ' inch.
        Dim liExchangeScale As RDReportCommon.eUnit
        Select Case iScale
            Case RDRulerControl.enumScaleMode.cminch
                mStatusBarUnit.Content = RDReportCommon.eUnit.inch.ToString
                liExchangeScale = RDReportCommon.eUnit.inch
            Case RDRulerControl.enumScaleMode.cm
                mStatusBarUnit.Content = RDReportCommon.eUnit.cm.ToString
                liExchangeScale = RDReportCommon.eUnit.cm
            Case RDRulerControl.enumScaleMode.pixel
                mStatusBarUnit.Content = RDReportCommon.eUnit.pixel.ToString
                liExchangeScale = RDReportCommon.eUnit.pixel
            Case RDRulerControl.enumScaleMode.point
                mStatusBarUnit.Content = RDReportCommon.eUnit.points.ToString
                liExchangeScale = RDReportCommon.eUnit.points
            Case Else
                appl.Log.Trace.Fail("not supported")
        End Select

        ' The places and the ratio must both be updated before the element refresh below, or the
        ' size text would still use the old unit.
        SetDecimalPlacesForDisplay(liExchangeScale)

        ' Calculate factor for displaying values of the statusbar
        mRatioFromPixels = RDfPageSetup.GetRatio(RDReportCommon.eUnit.pixel, liExchangeScale)

        'update element
        If RDControl.MainDocument.CurrentSelection Is Nothing Then
            UpdateElementInStatusBar(Nothing)
        Else
            UpdateElementInStatusBar(RDControl.MainDocument.CurrentSelection.RDElement)
        End If
    End Sub


    ''' <summary>
    ''' Rounding places per unit: two for cm and inch, one for points, none for pixels. Any other
    ''' unit keeps the zero set first.
    ''' </summary>
    Private Sub SetDecimalPlacesForDisplay(ByVal iScale As RDReportCommon.eUnit)
        mDecimalPlacesForDisplay = 0
        Select Case iScale
            Case RDReportCommon.eUnit.cm
                mDecimalPlacesForDisplay = 2
            Case RDReportCommon.eUnit.inch
                mDecimalPlacesForDisplay = 2
            Case RDReportCommon.eUnit.pixel
                mDecimalPlacesForDisplay = 0
            Case RDReportCommon.eUnit.points
                mDecimalPlacesForDisplay = 1
        End Select
    End Sub

#End Region

#Region "Clipboard Shortcuts"

    ''' <summary>
    ''' Assigns the standard Ctrl+X, Ctrl+C and Ctrl+V shortcuts to the three clipboard menu
    ''' commands.
    ''' </summary>
    Private Sub ActivateClipboard()
        cmdCut.Shortcut = Shortcut.CtrlX
        cmdCopy.Shortcut = Shortcut.CtrlC
        cmdPaste.Shortcut = Shortcut.CtrlV
    End Sub

    ''' <summary>
    ''' With Shortcut.None, the clipboard menu commands no longer respond to these key combinations.
    ''' </summary>
    Private Sub DeActivateClipboard()
        cmdCut.Shortcut = Shortcut.None
        cmdCopy.Shortcut = Shortcut.None
        cmdPaste.Shortcut = Shortcut.None
    End Sub


#End Region

#End Region

#Region "Events"

#Region "RDControl Events"

    ''' <summary>
    ''' Rebuilds the undo drop-down from scratch on every change to the undo stack. It then
    ''' refreshes the commands, because undo and redo enablement depends on the list counts.
    ''' </summary>
    Private Sub RDControl_UndoStackChanged() Handles RDControl.UndoStackChanged
        Try
            ' The undo drop-down lists the undo stack, the most recent action first.
            ctlUndoListbox.Items.Clear()
            For Each lOperation As String In RDUndoFrameWork.UndoList
                ctlUndoListbox.Items.Add(lOperation)
            Next
            SetCommandStatus(Me.RDControl.MainDocument.CurrentSelection)
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the actions from the most recent one down to the one under the pointer and says how
    ''' many would be undone.
    ''' </summary>
    Private Sub ctlUndoListbox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctlUndoListbox.MouseMove
        Try
            ' A pointer position outside any item is treated as the last item, so every entry is
            ' marked. For example, with 5 items and the pointer on index 2, items 0 to 2 are
            ' selected and the label reads "Undo 3 Actions".
            Dim lIndex As Integer = ctlUndoListbox.IndexFromPoint(e.Location)
            If lIndex < 0 Then lIndex = ctlUndoListbox.Items.Count - 1
            For i As Integer = 0 To ctlUndoListbox.Items.Count - 1
                ' An empty list skips the loop, and the label then reads "Undo 0 Actions".
                ctlUndoListbox.SetSelected(i, i <= lIndex)
            Next
            ctlLabelUndoAction.Text = "Undo " & CStr(lIndex + 1) & " Actions"
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the actions from the most recent one down to the one under the pointer through
    ''' RDUndoFrameWork and closes the drop-down (the click itself toggles the marking of a MultiSimple list).
    ''' </summary>
    Private Sub ctlUndoListbox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctlUndoListbox.MouseUp
        Try
            Dim lIndex As Integer = ctlUndoListbox.IndexFromPoint(e.Location)
            ' The popup is closed before the undo runs. A click that hits no item only closes it,
            ' without undoing anything.
            ctlPopUpCont.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Done)
            If lIndex >= 0 Then RDUndoFrameWork.UndoAction(lIndex)
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Save is enabled exactly when the control holds a report. The title and all command states
    ''' are then reset as if nothing were selected.
    ''' </summary>
    Private Sub RDControl_NewReport() Handles RDControl.NewReport
        Try
            If Me.RDControl.Controller.Report IsNot Nothing Then
                cmdSave.Enabled = True
            Else
                cmdSave.Enabled = False
            End If
            SetAppTitle()
            ' Passing Nothing runs the same path as a cleared selection, so every selection-based
            ' command starts disabled for the new report.
            RDControl_ElementChanged(Nothing)
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    Private Sub RDControl_ElementChanged(ByVal iElement As IRD_Element) Handles RDControl.ElementChanged
        Try
            ' This first call is overridden inside SetCommandStatus. When the element is not an
            ' RDSelection, Nothing is passed there, so cut, copy and paste end up disabled for
            ' that element.
            SetCutCopyPasteStatus(iElement)
            If TypeOf iElement Is RDSelection Then
                SetCommandStatus(RDReportCommon.cRDSelection(iElement))
            Else
                SetCommandStatus(Nothing)
            End If
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    Private Sub RdControl_BeforeReportClose() Handles RDControl.BeforeReportClose
        Try
            ' Passes the control's close notification on as this form's own BeforeCloseReport
            ' event.
            RaiseEvent BeforeCloseReport()
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each time the border drop-down is selected, the previous container is disposed and a new one
    ''' is built with a fresh border editor. No container or handler is reused.
    ''' </summary>
    Private Sub DropDownBorder_Selected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorders.Selected
        Try
            If cmdBorders.PopupControlContainer IsNot Nothing Then
                cmdBorders.PopupControlContainer.Dispose()
            End If
            Dim loControlContainer As New Syncfusion.Windows.Forms.PopupControlContainer
            Dim loEditBorderCtl As New EditBorderCtl

            AddHandler loEditBorderCtl.SetBorder, AddressOf HandlerSetBorder
            cmdBorders.PopupControlContainer = loControlContainer

            ' The container takes the editor's size so that the popup fits it exactly.
            cmdBorders.PopupControlContainer.Width = loEditBorderCtl.Width
            cmdBorders.PopupControlContainer.Height = loEditBorderCtl.Height

            cmdBorders.PopupControlContainer.Controls.Add(loEditBorderCtl)

        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the border editor picks an orientation. The popup is closed first, and the border
    ''' is then applied to the current selection through the control.
    ''' </summary>
    Private Sub HandlerSetBorder(ByVal iBorder As RDReportCommon.eBorderOrientation)
        cmdBorders.PopupControlContainer.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Done)

        RDControl.FormatSetBorder(iBorder)
    End Sub

    ''' <summary>
    ''' The window closes only when ExitApplication returns True. If ExitApplication throws, the
    ''' exception is logged and e.Cancel keeps the value it had.
    ''' </summary>
    Private Sub RDfMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If ExitApplication() Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub

#End Region

#Region "Menu Events"

    ''' <summary>
    ''' Each time the View menu opens, its check marks are read again from the docking manager's
    ''' pane visibility, the page's group-level flag and the ruler setting.
    ''' </summary>
    Private Sub mnuView_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView.Popup
        'Hint: Popup wird zweimal aufgerufen; erster Popup liegt irgendwie im PopTrackCount des Barmanagers
        'ohne, dass je eine Dekrementierung stattfindet

        Try
            cmdShowReportStructure.Checked = Me.RDControl.DockingManager1.GetDockVisibility(Me.RDControl.trvwReport)
            cmdShowFieldCatalog.Checked = Me.RDControl.DockingManager1.GetDockVisibility(Me.RDControl.trvwFieldCatalog)
            cmdShowPropertiesDlg.Checked = Me.RDControl.DockingManager1.GetDockVisibility(Me.RDControl.RdPropertyContainer)
            cmdShowFormatCatalog.Checked = Me.RDControl.DockingManager1.GetDockVisibility(Me.RDControl.sgrdFormat)
            cmdShowGroupLevel.Checked = Me.RDControl.MainDocument.MainPage.ShowGroupLevel
            cmdShowRuler.Checked = RDCommon.RulerVisible
        Catch ex As Exception
            appl.Log.Debug.Exception(ex)
        End Try
    End Sub


#End Region

#End Region
End Class
