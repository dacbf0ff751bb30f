' Shows one report cell as a strip of clickable fields, one per text-styled component, framed by
' thin docked panels in the cell's background color, and lets the user select, drag, delete or
' edit those components in place. The constructor stores the cell and builds the strip through
' UpdateButtons and GenerateField; a process-wide flag, fixed in the shared constructor, decides
' whether fields are Labels or Buttons. Field mouse handlers keep a shared current-field
' reference, arm a drag on a left press and start it on the next move, and defer a double click
' until the release. ActivateTextControl swaps the fields for a textbox whose keys ProcessKeyDown
' handles. SaveTextEdit, reached by Enter or by leaving the textbox, writes the text back to the
' component and raises EditingFinished.
Imports com.sap.bi.et.common.appl

Partial Public Class RDCellButtonBar

    ''' <summary>
    ''' Fill color of every unselected field; the shared constructor swaps it for a light blue when
    ''' label rendering is on.
    ''' </summary>
    Private Shared cFieldBackColor As System.Drawing.Color = Drawing.Color.LightGray
    ''' <summary>
    ''' The same value, 5, goes into every RenderFieldBackgroundImage call in this class.
    ''' </summary>
    Private Shared cLeftSelectionWidth As Int32 = 5
    ''' <summary>
    ''' The cell being shown, set once by the constructor; every handler reads its components
    ''' through it, and UpdateButtons does nothing while it is Nothing.
    ''' </summary>
    Private pCell As RDCell
    Public Event CellSelected(ByVal iCell As RDCell)
    Public Event EditingFinished()
    ''' <summary>
    ''' Set only in the shared constructor, so every bar in the process builds the same field type;
    ''' GenerateField and CastField both read it, and CastField's cast only succeeds because the two
    ''' agree.
    ''' </summary>
    Private Shared cRenderCellAsLabel As Boolean = False

    Shared Sub New()
        ' Label rendering is on when the registry value "RD"/"CELLRENDER_LABEL" is true or the
        ' environment variable RD_CELLRENDER is exactly "LABEL"; an unset variable compares as
        ' False.
        cRenderCellAsLabel = com.sap.bi.et.common.BExRegistryServices.RegistryGetBool("RD", "CELLRENDER_LABEL", False) OrElse Environment.GetEnvironmentVariable("RD_CELLRENDER") = "LABEL"
        If cRenderCellAsLabel Then
            cFieldBackColor = Drawing.Color.FromArgb(190, 215, 240)
        End If
    End Sub

    Private Sub MyRaiseEventCellSelected()
        RaiseEvent CellSelected(pCell)
    End Sub

    Sub New(ByVal iCell As RDCell)
        MyBase.New()

        InitializeComponent()

        ' pCell must be set before UpdateButtons, which reads its size, colors and components.
        pCell = iCell
        UpdateButtons()


    End Sub

    ''' <summary>
    ''' Set by a left press on a field and cleared by the first MouseMove, which starts the drag, or
    ''' by MouseUp if the mouse never moved.
    ''' </summary>
    Private _mouseDown As Boolean = False
    ''' <summary>
    ''' Set by a press whose click count is 2 and consumed on MouseUp, which then runs the
    ''' double-click handler.
    ''' </summary>
    Private mDoubleClickPressed As Boolean = False
    ''' <summary>
    ''' True only while DoDragDrop runs; DoDragDrop blocks until the drop or cancel, so this covers
    ''' the whole drag.
    ''' </summary>
    Private mDragging As Boolean = False

    ''' <summary>
    ''' True from the press that arms a drag on one of the bar's fields until that drag ends; the
    ''' bar is its source.
    ''' </summary>
    Public ReadOnly Property Dragging() As Boolean
        Get
            Return _mouseDown OrElse mDragging
        End Get
    End Property

    Public Event ComponentDoubleClick(ByVal lComp As RDCellComponent, ByVal Row As Int32, ByVal col As Int32)
    Public Event RDbElementSelected(ByRef iElement As com.sap.bi.et.ReportDesigner.RDSelection)
    Public Event FinishedTextEdit(ByVal iElement As IRD_Element)

    Friend WithEvents pnlLeft As New System.Windows.Forms.Panel
    Friend WithEvents pnlRight As New System.Windows.Forms.Panel
    Friend WithEvents pnlTop As New System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As New System.Windows.Forms.Panel
    ''' <summary>
    ''' Shared by every bar, so a field selected in one bar stays current for all bars until some
    ''' field raises Leave.
    ''' </summary>
    Private Shared mSelectedField As System.Windows.Forms.Control
    ''' <summary>
    ''' Which end of a Shift selection in the textbox the arrow keys move; reset by Home or End
    ''' without Shift and by a mouse press in the textbox.
    ''' </summary>
    Private Enum Going
        Left = 0
        Right = 1
        NoWhere = 2
    End Enum
    Private mGoing As Going = Going.NoWhere

    ''' <summary>
    ''' WinForms docks children from the back of the z-order forward, and each Add appends at the
    ''' back; with fields A then B the final order is [pnlRight, B, A, pnlBottom, pnlLeft], so
    ''' pnlLeft docks first and the strip reads pnlLeft, A, B, pnlRight left to right, above
    ''' pnlBottom.
    ''' </summary>
    Private Sub UpdateButtons()
        If pCell Is Nothing Then Exit Sub

        Dim lTotalComponents As Int32 = 0

        Me.BackColor = pCell.VisibleFormat.CellStyle.BackgroundColor
        ' Field widths in GenerateField are derived from this width, so it must be set before any
        ' field is built.
        Me.Width = pCell.MergedWidth

        Me.Height = pCell.MergedHeight

        pnlTop.Height = 1
        pnlTop.BackColor = pCell.VisibleFormat.CellStyle.BackgroundColor
        pnlTop.Dock = DockStyle.Top
        If cRenderCellAsLabel Then
            pnlTop.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, pnlTop.BackColor, pnlTop.BackColor, cLeftSelectionWidth, pnlTop.Width, pnlTop.Height, False)
        End If

        pnlBottom.Height = 1
        pnlBottom.BackColor = pCell.VisibleFormat.CellStyle.BackgroundColor
        pnlBottom.Dock = DockStyle.Bottom
        If cRenderCellAsLabel Then
            pnlBottom.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, pnlBottom.BackColor, pnlBottom.BackColor, cLeftSelectionWidth, pnlBottom.Width, pnlBottom.Height, False)
        End If

        pnlLeft.Width = 10
        pnlLeft.BackColor = pCell.VisibleFormat.CellStyle.BackgroundColor
        pnlLeft.Dock = DockStyle.Left
        If cRenderCellAsLabel Then
            pnlLeft.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, pnlLeft.BackColor, pnlLeft.BackColor, cLeftSelectionWidth, pnlLeft.Width, pnlLeft.Height, False)
        End If

        pnlRight.Width = 4
        pnlRight.BackColor = pCell.VisibleFormat.CellStyle.BackgroundColor
        pnlRight.Dock = DockStyle.Left

        Me.Controls.Add(pnlBottom)
        Me.Controls.Add(pnlLeft)
        Me.Controls.Add(pnlRight)

        ' With no components pnlRight fills the bar, so any click lands on a panel and
        ' pnlLeftRight_MouseDown selects the cell.
        If pCell.Components.Count = 0 Then
            pnlRight.Dock = DockStyle.Fill
        Else
            For Each mComp As RDCellComponent In pCell.Components.Values
                ' Expander images get no field but are counted, and GenerateField subtracts the
                ' count from the component total when sharing out width; components without a text
                ' style get neither a field nor a place in the count.
                If mComp.Type <> RDCellComponent.eComponentType.ExpanderImage Then
                    If mComp.VisibleFormat.HasTextStyle Then
                        ' lTotalComponents holds only the expanders met before this component in
                        ' Values order, not the cell's total.
                        Dim bcButton As System.Windows.Forms.Control = GenerateField(mComp, lTotalComponents)
                        Me.Controls.Add(bcButton)
                        bcButton.BringToFront()
                    End If
                Else
                    lTotalComponents += 1
                End If
            Next
        End If

        ' Bringing pnlRight to the front makes it dock last, to the right of every field.
        pnlRight.BringToFront()
    End Sub

    Private Function GenerateField(ByVal lComp As RDCellComponent, ByVal lNumExpander As Int32) As System.Windows.Forms.Control
        If cRenderCellAsLabel Then Return GenerateFieldAsLabel(lComp, lNumExpander)
        Return GenerateFieldAsButton(lComp, lNumExpander)
    End Function

    Private Function GenerateFieldAsLabel(ByVal lComp As RDCellComponent, ByVal lNumExpander As Int32) As System.Windows.Forms.Control
        Dim bcButton As New System.Windows.Forms.Label
        bcButton.Font = lComp.VisibleFormat.TextStyle.Font
        bcButton.BackColor = cFieldBackColor
        bcButton.Text = lComp.DisplayString
        ' The strip between pnlLeft (10) and pnlRight (4) is split evenly: a cell 100 wide with
        ' two non-expander components gives (100-14)/2 = 43. The divisor includes this component,
        ' which is never an expander, so it is at least 1; the Double quotient is rounded into
        ' Width.
        bcButton.Width = (Me.Width - (pnlLeft.Width + pnlRight.Width)) / (pCell.Components.Count - lNumExpander)
        bcButton.Height = Me.Height - pnlTop.Height - pnlBottom.Height
        bcButton.Dock = DockStyle.Left
        ' Every handler recovers the component from Tag, so it is the only link from a field back
        ' to its component.
        bcButton.Tag = lComp
        bcButton.FlatStyle = FlatStyle.Flat
        bcButton.BorderStyle = BorderStyle.None

        bcButton.TextAlign = ContentAlignment.MiddleCenter


        ' Passing the field color where the Gold color goes in Button1_MouseDown draws the
        ' unselected look.
        bcButton.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(cFieldBackColor, cFieldBackColor, Me.BackColor, cLeftSelectionWidth, bcButton.Width, bcButton.Height + 1, True)


        RDReportCommon.Controller.RDControl.SetXPContextMenu(bcButton, lComp.getContextMenu)
        ' These six handlers are also wired in GenerateFieldAsButton and removed in KillControls;
        ' the three lists must stay alike.
        AddHandler bcButton.DoubleClick, AddressOf Me.Button1_doubleClick
        AddHandler bcButton.MouseUp, AddressOf Me.Button1_MouseUp
        AddHandler bcButton.MouseDown, AddressOf Me.Button1_MouseDown
        AddHandler bcButton.MouseMove, AddressOf Me.Button1_MouseMove
        AddHandler bcButton.LostFocus, AddressOf Me.Button1_LostFocus
        AddHandler bcButton.Leave, AddressOf Me.Button1_Leave

        Return bcButton
    End Function
    ''' <summary>
    ''' Same as GenerateFieldAsLabel, but with a flat Button and no background image; Left docking
    ''' gives it the full height.
    ''' </summary>
    Private Function GenerateFieldAsButton(ByVal lComp As RDCellComponent, ByVal lNumExpander As Int32) As System.Windows.Forms.Control
        Dim bcButton As New System.Windows.Forms.Button
        bcButton.Font = lComp.VisibleFormat.TextStyle.Font
        bcButton.BackColor = cFieldBackColor
        bcButton.Text = lComp.DisplayString
        bcButton.Width = (Me.Width - (pnlLeft.Width + pnlRight.Width)) / (pCell.Components.Count - lNumExpander)
        bcButton.Dock = DockStyle.Left
        bcButton.Tag = lComp
        bcButton.FlatStyle = FlatStyle.Flat
        RDReportCommon.Controller.RDControl.SetXPContextMenu(bcButton, lComp.getContextMenu)
        AddHandler bcButton.DoubleClick, AddressOf Me.Button1_doubleClick
        AddHandler bcButton.MouseUp, AddressOf Me.Button1_MouseUp
        AddHandler bcButton.MouseDown, AddressOf Me.Button1_MouseDown
        AddHandler bcButton.MouseMove, AddressOf Me.Button1_MouseMove
        AddHandler bcButton.LostFocus, AddressOf Me.Button1_LostFocus
        AddHandler bcButton.Leave, AddressOf Me.Button1_Leave

        Return bcButton
    End Function

    ''' <summary>
    ''' Throws InvalidCastException unless sender is the type chosen by cRenderCellAsLabel, which
    ''' the catch blocks of the callers log.
    ''' </summary>
    Private Function CastField(ByVal sender As Object) As System.Windows.Forms.Control
        If cRenderCellAsLabel Then Return CType(sender, System.Windows.Forms.Label)
        Return CType(sender, System.Windows.Forms.Button)
    End Function
    Private Sub Button1_doubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Log.Push(Log.Level.Detailed, "Button1_doubleClick", Nothing)
            ' A label field raises DoubleClick before its MouseUp, so the second press opens once.
            mDoubleClickPressed = False
            ' The component comes from the field's Tag; a field without one ends the handler.
            Dim mComp As RDCellComponent = CType(CType(sender, System.Windows.Forms.Control).Tag, RDCellComponent)

            If mComp Is Nothing Then Exit Sub


            ' SuppressEvents is saved and set for the edit, then restored, so a caller's setting
            ' survives.
            Dim temp As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True


            ' Only custom text opens the in-place textbox and BWChart opens its editor; every
            ' other type is ignored.
            If mComp.Type = RDCellComponent.eComponentType.CustomText Then
                ActivateTextControl(mComp)
            ElseIf mComp.Type = RDCellComponent.eComponentType.BWChart Then
                mComp.LaunchChartEditior()
            End If

            RDCommon.SuppressEvents = temp
        Catch exc As System.Exception
            Log.Trace.Exception(exc, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the shared mSelectedField, so setting it affects every bar.
    ''' </summary>
    Private Property CurrentSelectedField() As System.Windows.Forms.Control
        Get
            Return mSelectedField
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            mSelectedField = Value
        End Set
    End Property
    ''' <summary>
    ''' A press on a field that is not current paints it selected and makes it current; a press on
    ''' the current field only refocuses it and sets mOldSelectedCast so the component-click notice
    ''' is not raised twice.
    ''' </summary>
    Private Sub Button1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Log.Push(Log.Level.Detailed, "ButtonBar_MouseDown: " & e.Button.ToString, Nothing)
            Dim mComp As System.Windows.Forms.Control = CastField(sender)
            Dim mOldSelectedCast As Boolean = False
            ' Parsed as (mComp Is CurrentSelectedField) = False.
            If mComp Is CurrentSelectedField = False Then
                mComp.BackColor = cFieldBackColor
                If cRenderCellAsLabel Then
                    mComp.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, cFieldBackColor, Me.BackColor, cLeftSelectionWidth, mComp.Width, mComp.Height, True)
                    ' Clearing the panel images removes the Gold cell frame painted by
                    ' pnlLeftRight_MouseDown, so only the field shows as selected.
                    pnlLeft.BackgroundImage = Nothing
                    pnlTop.BackgroundImage = Nothing
                    pnlBottom.BackgroundImage = Nothing
                End If
                CurrentSelectedField = mComp
                mComp.Select()
                mComp.Focus()
                mComp.Refresh()
            Else
                mOldSelectedCast = True
                mComp.Focus()
            End If

            ' A second click is routed to the double-click handler once the press has ended, so a
            ' modal editor does not hold the press open.
            If e.Clicks = 2 Then
                mDoubleClickPressed = True
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

                ' A right press raises the component click only for a newly selected field, but
                ' always rebuilds the bar's context menu from the pressed component.
                If Not mOldSelectedCast Then
                    ' Top and Left are passed twice, recording a one-cell range.
                    If RDCommon.Trace.Recorder.RecordTrace Then RDCommon.Trace.Recorder.AddTraceSelection(pCell.GetCorrespondingBlock.PositionInCollection, pCell.GetCoordinates.Top, pCell.GetCoordinates.Left, pCell.GetCoordinates.Top, pCell.GetCoordinates.Left)
                    RDGridGlobals.RaiseEventComponentClicked(CType(Me.CastField(sender).Tag, RDCellComponent))
                End If
                RDReportCommon.Controller.RDControl.SetXPContextMenu(Me, CType(Me.CastField(sender).Tag, RDCellComponent).getContextMenu)
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ' e.X is relative to the field, so the field's Left is added to place the menu
                    ' in the bar's coordinates.
                    Me.ContextMenu.Show(Me, New System.Drawing.Point(CastField(sender).Left + e.X, e.Y))
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

                ' Arms the drag; the next MouseMove on the field starts it.
                _mouseDown = True
                If Not mOldSelectedCast Then
                    If RDCommon.Trace.Recorder.RecordTrace Then RDCommon.Trace.Recorder.AddTraceSelection(pCell.GetCorrespondingBlock.PositionInCollection, pCell.GetCoordinates.Top, pCell.GetCoordinates.Left, pCell.GetCoordinates.Top, pCell.GetCoordinates.Left)
                    RDGridGlobals.RaiseEventComponentClicked(CType(Me.CastField(sender).Tag, RDCellComponent))
                End If

            End If
        Catch exc As System.Exception
            Log.Trace.Exception(exc, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The first move after a left press starts the drag with the field's component as its data,
    ''' allowing copy or move.
    ''' </summary>
    Private Sub Button1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If _mouseDown Then
            _mouseDown = False
            mDragging = True
            RDReportCommon.DragSource = RDReportCommon.eDragSource.Grid
            Me.DoDragDrop(CastField(sender).Tag, System.Windows.Forms.DragDropEffects.Copy Or System.Windows.Forms.DragDropEffects.Move)
            mDragging = False
            RDReportCommon.DragSource = RDReportCommon.eDragSource.Grid
            ' A bar closed while its drag was armed or ran (RDHierCellLabel.KillControls) is
            ' disposed when the drag ends, here or on the release.
            If Me.Parent Is Nothing Then Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Ends any armed press, runs a deferred double click, and disposes a bar that was detached
    ''' while the press lasted.
    ''' </summary>
    Private Sub Button1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _mouseDown = False
        If mDoubleClickPressed Then Button1_doubleClick(sender, New System.EventArgs)
        If Me.Parent Is Nothing Then Me.Dispose()
    End Sub
    ''' <summary>
    ''' Repaints the field unselected but leaves CurrentSelectedField set; only Leave clears it.
    ''' </summary>
    Private Sub Button1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mSender As System.Windows.Forms.Control = CastField(sender)

        If Not mSender Is Nothing Then
            mSender.BackColor = cFieldBackColor
            If cRenderCellAsLabel Then
                mSender.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(cFieldBackColor, cFieldBackColor, Me.BackColor, cLeftSelectionWidth, mSender.Width, mSender.Height, True)
            End If
        End If

    End Sub
    Private Sub Button1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        CurrentSelectedField = Nothing
    End Sub
    ''' <summary>
    ''' Hit-tests a press given in the bar's client coordinates against its children using strict
    ''' bounds, so a press on a field's edge pixel misses. Only Buttons are tested, so with label
    ''' rendering it returns False.
    ''' </summary>
    Public Function ForwardedEventOnButton(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim mX As Integer = e.X
        Dim mY As Integer = e.Y
        For Each mC As System.Windows.Forms.Control In Me.Controls
            If TypeOf mC Is System.Windows.Forms.Button AndAlso mC.Top < mY AndAlso mC.Top + mC.Height > mY AndAlso mC.Left < mX AndAlso mC.Left + mC.Width > mX Then
                Button1_MouseDown(mC, e)
                ' The press came to the cell picture, which holds the mouse; the field takes it, so
                ' the release reaches Button1_MouseUp and ends the press.
                mC.Capture = True
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Replaces every child with the textbox and the frame panels; Controls.Clear removes the
    ''' fields but does not dispose them.
    ''' </summary>
    Public Sub ActivateTextControl(ByVal iCellComponent As RDCellComponent)
        If iCellComponent Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' Tag carries the component so SaveTextEdit knows where the edited text goes.
        Me.pTextbox.Text = iCellComponent.DisplayString
        Me.pTextbox.Dock = DockStyle.Left
        ' With pnlRight docked right and the textbox added first, the textbox docks last and sits
        ' between pnlLeft and pnlRight.
        Me.pnlRight.Dock = DockStyle.Right
        Me.pTextbox.ForeColor = iCellComponent.VisibleFormat.TextStyle.TextColor
        Me.pTextbox.Tag = iCellComponent
        Me.pTextbox.Width = Me.Width - pnlLeft.Width - pnlRight.Width
        Me.Controls.Clear()
        Me.Controls.Add(Me.pTextbox)
        Me.Controls.Add(pnlLeft)
        Me.Controls.Add(pnlRight)
        Me.Controls.Add(pnlBottom)

        Me.pTextbox.Visible = True
        ' Focus is needed so that leaving the textbox raises Leave, which saves the edit.
        Me.pTextbox.Focus()
        Me.pTextbox.SelectAll()
        Me.Cursor = Cursors.Arrow
        Me.Refresh()
    End Sub
    Public Sub ProcessKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pTextbox.KeyDown
        Try
            ' Only an open edit takes the editing keys; the hidden textbox still holds its last text.
            If pTextbox.Visible Then
                ' Keys.Enter and Keys.Return have the same value, so this matches either name.
                If e.KeyCode = Windows.Forms.Keys.Enter Or e.KeyCode = Windows.Forms.Keys.Return Then
                    If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                        ' Shift+Enter inserts a line break at the caret and keeps any selected
                        ' text; with "ab" and the caret at 1 the text becomes "a", CRLF, "b" and
                        ' the caret moves to 3. At position 0 nothing happens.
                        If Me.pTextbox.SelectionStart > 0 Then
                            Dim mOldLength As Int32 = Me.pTextbox.Text.Length - Me.pTextbox.SelectionStart
                            Dim mNewSelectionStart As Int32 = Me.pTextbox.SelectionStart + 2
                            Me.pTextbox.Text = Me.pTextbox.Text.Substring(0, Me.pTextbox.SelectionStart) & vbCrLf & Me.pTextbox.Text.Substring(Me.pTextbox.SelectionStart, mOldLength)
                            Me.pTextbox.SelectionStart = mNewSelectionStart
                        End If
                    ElseIf (ModifierKeys And Keys.Alt) = Keys.Alt Or (ModifierKeys And Keys.Control) = Keys.Control Then

                        'Alt+Return is for rotating cell...
                    Else

                        ' Plain Enter commits the edit.
                        SaveTextEdit()


                    End If
                ElseIf e.KeyCode = Keys.Left Then
                    ' At position 0 the key is left unhandled, so the textbox's own handling runs.
                    If Me.pTextbox.SelectionStart > 0 Then
                        If (ModifierKeys And Keys.Shift) <> Keys.Shift Then
                            Me.pTextbox.SelectionStart -= 1
                            Me.pTextbox.SelectionLength = 0
                        Else
                            Dim mOldSelectionLength As Int32 = Me.pTextbox.SelectionLength
                            ' Extending leftward moves the start back; pressing Left while
                            ' extending rightward shrinks from the right end, e.g. start 2 length
                            ' 3 becomes start 2 length 2, and at length 0 the direction flips to
                            ' Left.
                            Select Case mGoing
                                Case Going.NoWhere
                                    Me.pTextbox.SelectionStart -= 1
                                    Me.pTextbox.SelectionLength = mOldSelectionLength + 1
                                    mGoing = Going.Left
                                Case Going.Left
                                    Me.pTextbox.SelectionStart -= 1
                                    Me.pTextbox.SelectionLength = mOldSelectionLength + 1
                                    mGoing = Going.Left
                                Case Going.Right
                                    If Me.pTextbox.SelectionLength > 0 Then
                                        Me.pTextbox.SelectionStart = Me.pTextbox.SelectionStart
                                        Me.pTextbox.SelectionLength = mOldSelectionLength - 1
                                    Else
                                        Me.pTextbox.SelectionStart -= 1
                                        Me.pTextbox.SelectionLength = mOldSelectionLength + 1
                                        mGoing = Going.Left
                                    End If
                            End Select
                        End If
                        e.Handled = True
                    End If
                ElseIf e.KeyCode = Keys.Right Then
                    ' Only a caret before the end is handled here; at the end the key falls
                    ' through to the textbox.
                    If Me.pTextbox.SelectionStart >= 0 Then
                        If Me.pTextbox.SelectionStart < Me.pTextbox.Text.Length Then
                            If (ModifierKeys And Keys.Shift) <> Keys.Shift Then
                                Me.pTextbox.SelectionStart += 1
                                Me.pTextbox.SelectionLength = 0
                            Else
                                Dim mOldSelectionLength As Int32 = Me.pTextbox.SelectionLength
                                Select Case mGoing
                                    Case Going.NoWhere
                                        Me.pTextbox.SelectionStart = Me.pTextbox.SelectionStart
                                        Me.pTextbox.SelectionLength = mOldSelectionLength + 1
                                        mGoing = Going.Right
                                    Case Going.Left
                                        ' Pressing Right while extending leftward shrinks from the
                                        ' left end: start 1 length 3 becomes start 2 length 2.
                                        If Me.pTextbox.SelectionLength > 0 Then
                                            Me.pTextbox.SelectionStart += 1
                                            Me.pTextbox.SelectionLength = mOldSelectionLength - 1
                                        Else

                                            Me.pTextbox.SelectionStart = Me.pTextbox.SelectionStart
                                            Me.pTextbox.SelectionLength = mOldSelectionLength + 1
                                            mGoing = Going.Right
                                        End If
                                    Case Going.Right
                                        Me.pTextbox.SelectionStart = Me.pTextbox.SelectionStart
                                        Me.pTextbox.SelectionLength = mOldSelectionLength + 1
                                        mGoing = Going.Right
                                End Select

                            End If
                            e.Handled = True
                        End If
                    End If

                Else

                    ' Only a caret inside non-empty text is handled; a caret at the end leaves the
                    ' key unhandled, so it reaches the field-delete branch below.
                    If e.KeyCode = Keys.Delete Then
                        If Me.pTextbox.SelectionStart >= 0 AndAlso Me.pTextbox.Text <> String.Empty AndAlso Me.pTextbox.SelectionStart < Me.pTextbox.Text.Length Then

                            'Gesamtexter Text - Postion nach dem letzten Buchstaben
                            ' - anzahl gelöschte Buchstaben
                            If Me.pTextbox.SelectionLength > 0 Then
                                ' mComplete counts characters after the selection: "abcdef" with
                                ' start 1 and length 2 gives 6-1-2 = 3, so "a" joins "def".
                                Dim mComplete As Int32 = Me.pTextbox.Text.Length - Me.pTextbox.SelectionStart - Me.pTextbox.SelectionLength
                                Dim mOldSelectionStart As Int32 = Me.pTextbox.SelectionStart
                                Me.pTextbox.Text = Me.pTextbox.Text.Substring(0, Me.pTextbox.SelectionStart) _
                                                   & Me.pTextbox.Text.Substring(Me.pTextbox.SelectionStart + Me.pTextbox.SelectionLength, mComplete)
                                Me.pTextbox.SelectionStart = mOldSelectionStart
                                Me.pTextbox.SelectionLength = 0
                            Else
                                ' Without a selection one character after the caret goes: "abcd"
                                ' with the caret at 1 becomes "acd" and the caret stays at 1.
                                Dim mComplete As Int32 = Me.pTextbox.Text.Length - Me.pTextbox.SelectionStart - 1
                                Dim mOldSelectionStart As Int32 = Me.pTextbox.SelectionStart
                                Me.pTextbox.Text = Me.pTextbox.Text.Substring(0, Me.pTextbox.SelectionStart) + Me.pTextbox.Text.Substring(Me.pTextbox.SelectionStart + 1, mComplete)
                                Me.pTextbox.SelectionStart = mOldSelectionStart
                                Me.pTextbox.SelectionLength = 0
                            End If
                            e.Handled = True
                        End If 'selstart >0
                    ElseIf e.KeyCode = Keys.End Then
                        If (ModifierKeys And Keys.Shift) <> Keys.Shift Then
                            Me.pTextbox.SelectionStart = Me.pTextbox.Text.Length
                            Me.pTextbox.SelectionLength = 0
                            mGoing = Going.NoWhere
                        Else
                            Dim mSelStart As Int32 = Me.pTextbox.SelectionStart
                            Me.pTextbox.SelectionStart = Me.pTextbox.SelectionStart
                            ' Shift+End selects from the caret to the end, whatever was selected
                            ' before.
                            Me.pTextbox.SelectionLength = Me.pTextbox.Text.Length - mSelStart
                            mGoing = Going.Right
                        End If
                        e.Handled = True
                    ElseIf e.KeyCode = Keys.Home Then
                        If (ModifierKeys And Keys.Shift) <> Keys.Shift Then
                            Me.pTextbox.SelectionStart = 0
                            Me.pTextbox.SelectionLength = 0
                            mGoing = Going.NoWhere
                        Else
                            Dim mSelStart As Int32 = Me.pTextbox.SelectionStart
                            Me.pTextbox.SelectionStart = 0
                            ' Shift+Home selects from 0 up to the caret.
                            Me.pTextbox.SelectionLength = mSelStart
                            mGoing = Going.Left
                        End If
                        e.Handled = True
                    End If
                End If
            End If
            ' Keys not consumed above reach here, including every key while the textbox is hidden
            ' and Delete with the caret at the end of the text.
            If Not e.Handled Then
                If e.KeyCode = Keys.Delete Then
                    ' CurrentSelectedField is Shared and cleared only when a field raises Leave, so
                    ' only a field of this cell is deleted.
                    Dim i = CurrentSelectedField
                    If i Is Nothing OrElse Not pCell.Components.ContainsValue(i.Tag) Then Exit Sub

                    ' Holding Shift skips the confirmation; answering No consumes the key without
                    ' deleting.
                    If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift Then
                        If Message.QuestionYesNo(RDCommon.GetTextFromBW("931", "Delete Element", "", "", "", "") _
                          , RDCommon.GetTextFromBW("932", "Do you want to delete selected element?", "", "", "", "") _
                        & vbCrLf & RDCommon.GetTextFromBW("933", "Hold Shift button pressed to skip this question.", "", "", "", "")) = vbNo Then
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                    ' The cell is announced as selected before the component is removed from it.
                    pCell.RaiseEventCellSelected()
                    pCell.DeleteChild(RDReportCommon.cRDCellComponent(i.Tag))
                    e.Handled = True
                ElseIf e.KeyCode = Keys.Insert Then
                    ' Insert opens a text edit the same way as a double click on a frame panel.
                    InsertTextComponentIntoCell()
                    e.Handled = True
                ElseIf e.KeyCode = Keys.F2 Then
                Else
                    e.Handled = False
                End If
            End If
        Catch exc As System.Exception
            Log.Trace.Exception(exc, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' mSavingText stops a Leave raised while SaveTextEdit hides the textbox from starting a second
    ''' save.
    ''' </summary>
    Private Sub pTextbox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pTextbox.Leave
        If mSavingText Then Exit Sub

        SaveTextEdit()
    End Sub

    Private mSavingText As Boolean
    Public Sub SaveTextEdit()
        ' A hidden textbox means no edit is open, so Enter followed by Leave saves only once.
        If pTextbox.Visible = False Then Exit Sub

        mSavingText = True
        Log.Push(Log.Level.Detailed, "CellButtonbar: CheckEdits -> SaveTextEdit", Nothing)

        Dim bcTemp As RDCellComponent

        Dim temp As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        ' Tag was set by ActivateTextControl; with no component the text is dropped and only the
        ' event setting is restored.
        bcTemp = RDReportCommon.cRDCellComponent(pTextbox.Tag)
        pTextbox.Visible = False
        If bcTemp Is Nothing = False Then
            bcTemp.DisplayString = pTextbox.Text
            bcTemp.Parent = pCell
            ' Events are restored before OnElementChanged so that notice and EditingFinished are
            ' not suppressed.
            RDCommon.SuppressEvents = temp
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ComponentsTree, pCell, Nothing)
            RaiseEvent EditingFinished()
        Else
            RDCommon.SuppressEvents = temp
        End If


        mSavingText = False
    End Sub

    ''' <summary>
    ''' Any press on a frame panel selects the whole cell and, in label mode, paints the Gold frame.
    ''' Without Shift or Control, a left double click opens a text edit and any other press loads
    ''' the cell's context menu; with either modifier neither happens.
    ''' </summary>
    Private Sub pnlLeftRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLeft.MouseDown, pnlRight.MouseDown, pnlTop.MouseDown, pnlBottom.MouseDown
        Try

            CType(sender, System.Windows.Forms.Panel).Select()
            RaiseEvent CellSelected(pCell)
            If cRenderCellAsLabel Then
                pnlLeft.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, pnlLeft.BackColor, pnlLeft.BackColor, cLeftSelectionWidth, pnlLeft.Width, pnlLeft.Height, False)
                pnlTop.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, pnlTop.BackColor, pnlTop.BackColor, cLeftSelectionWidth, pnlTop.Width, pnlTop.Height, False)
                pnlBottom.BackgroundImage = RDReportCommon.RenderFieldBackgroundImage(Drawing.Color.Gold, pnlBottom.BackColor, pnlBottom.BackColor, cLeftSelectionWidth, pnlBottom.Width, pnlBottom.Height, False)
            End If

            If (ModifierKeys And Keys.Shift) <> Keys.Shift AndAlso (ModifierKeys And Keys.Control) <> Keys.Control Then
                If e.Clicks = 2 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                    'Open new TextBox
                    InsertTextComponentIntoCell()
                Else
                    RDReportCommon.Controller.RDControl.SetXPContextMenu(Me, pCell.getContextMenu)
                End If
            End If
        Catch ee As System.Exception
            Log.Trace.Exception(ee, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' An empty cell gets a new text component, inserted and opened for editing. Otherwise each
    ''' custom-text component of custom type is opened in turn; each call replaces the last, so with
    ''' several such components the last one in the collection ends up in the textbox.
    ''' </summary>
    Public Sub InsertTextComponentIntoCell()
        Dim temp As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        If pCell.GetChildCollection.Count = 0 Then
            Dim mComp As New RDCellComponent(pCell)
            mComp.CreateTextField()
            pCell.InsertField(mComp)
            Me.ActivateTextControl(mComp)
        Else
            Dim mComp As RDCellComponent
            ' Item is indexed from 1 here.
            For mPos As Int32 = 1 To pCell.GetChildCollection.Count
                mComp = RDReportCommon.cRDCellComponent(pCell.GetChildCollection.Item(mPos))
                If mComp.Type = RDCellComponent.eComponentType.CustomText AndAlso mComp.CustomTextType = RDCellComponent.eCustomTextType.CustomText Then
                    Me.ActivateTextControl(mComp)
                End If
            Next
        End If
        RDCommon.SuppressEvents = temp
    End Sub

    Public Sub KillControls()
        Try
            ' Walking backwards keeps removals from shifting the indexes still to be visited;
            ' removing a handler that was never added, as on the panels, does nothing.
            For i As Int32 = Me.Controls.Count To 1 Step -1

                Log.Push(Log.Level.Detailed, "RDCellButtonBar: Kill Controls", Nothing)
                Dim bc As System.Windows.Forms.Control = Me.Controls.Item(i - 1)
                RemoveHandler bc.DoubleClick, AddressOf Me.Button1_doubleClick
                RemoveHandler bc.MouseUp, AddressOf Me.Button1_MouseUp
                RemoveHandler bc.MouseDown, AddressOf Me.Button1_MouseDown
                RemoveHandler bc.MouseMove, AddressOf Me.Button1_MouseMove
                RemoveHandler bc.LostFocus, AddressOf Me.Button1_LostFocus
                RemoveHandler bc.Leave, AddressOf Me.Button1_Leave
                bc.Hide()
                ' Children are hidden and removed but not disposed.
                Me.Controls.Remove(bc)
            Next
        Catch ee As System.Exception
            Log.Debug.Exception(ee, Nothing)
        End Try
    End Sub

    Private Sub pTextbox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pTextbox.MouseDown
        ' A mouse press moves the caret, so the Shift-arrow direction starts over.
        Me.mGoing = Going.NoWhere
    End Sub

    Private Sub RDCellButtonBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' A press on the bar itself, outside all children, only logs.
        Log.Debug.StopHere("No information provided")
    End Sub



End Class
