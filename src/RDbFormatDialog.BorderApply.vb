' Handles the border and preview part of the format dialog. Text boxes set the preview size and
' its sample text. Clicks on the side markers, or on their check boxes, set or remove borders
' either on the cell format (Format) or on the internal-borders style (InternalBordersStyle).
' ApplyBorder and ApplyBorderInternal work as toggles: a side whose marker is visible and whose
' applied flag is set is cleared, and any other side gets the style, width and colour currently
' chosen. The six mSettingsAlreadyApplied flags are shared state, and the style and width combo
' boxes reset them so that a changed choice is reapplied instead of removing the border. Every
' handler returns at once while mInitializing is set, and the code sets that flag around its own
' control updates to stop events from re-entering.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.localisation
Imports com.sap.bi.et.common.localisation.etFieldNames
Imports com.sap.bi.et.common.messagehandling
Imports com.sap.bi.et.common.appl

Partial Public Class RDbFormatDialog
    Inherits System.Windows.Forms.UserControl

#Region " Members "
    ' Flag to mark programmatic initialization

#End Region

#Region "Border-Helper (not associated to an ui-event)"

    ''' <summary>
    ''' Reads a padding value from the given combo box and writes it into Format for one side,
    ''' together with style None, width 0 and Color.Empty; the final True flag differs from the
    ''' border calls further down. Text that is not an integer, such as "2px", shows the integer
    ''' error and returns. A negative value such as -1 shows the &gt;= 0 error. In both cases the
    ''' format and the preview stay unchanged.
    ''' </summary>
    Private Sub SetBorderPadding(ByVal cmbBorderPadding As ComboBox, ByVal iOrientation As RDReportCommon.eBorderOrientation)
        Dim lNewValue As Integer = -1

        Try
            lNewValue = Integer.Parse(cmbBorderPadding.Text)
        Catch lEx As Exception
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid", "", "", "", ""), _
                          RDCommon.GetTextFromBW("753", "Value must be an integer.", "", "", "", ""))
            Exit Sub
        End Try

        If (lNewValue >= 0) Then
            Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, lNewValue, False, False, False, True)
            ' Redraw only after a successful change, so the preview shows the new padding.
            pnlPreview.RenderContent()
        Else
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid", "", "", "", ""), _
                          RDCommon.GetTextFromBW("754", "Value must be >= 0.", "", "", "", ""))
        End If

    End Sub

#End Region

#Region "Text and Slze (ui-event)"
    ''' <summary>
    ''' Resizes the preview box to the typed width and centres it horizontally inside
    ''' pnlPreviewContent. Text that is not an integer reports an error and leaves the size as it
    ''' is.
    ''' </summary>
    Private Sub cmbPreviewWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPreviewWidth.TextChanged
        If mInitializing Then
            Exit Sub
        End If
        Try
            Dim iValue As Integer = -1
            Try
                iValue = Integer.Parse(cmbPreviewWidth.Text)
            Catch ex As Exception
                Message.Error(RDCommon.GetTextFromBW("752", "Input not valid", "", "", "", ""), _
                           RDCommon.GetTextFromBW("753", "Value must be an integer.", "", "", "", ""))
                Exit Sub
            End Try
            ' Example: typing 400 gives 335, typing -5 gives 130, and 0 through 335 pass
            ' unchanged. The combo text is rewritten with mInitializing set, so the TextChanged
            ' event this raises exits at once instead of running this handler again.
            If iValue < 0 OrElse iValue > 335 Then
                If iValue < 0 Then
                    iValue = 130
                    mInitializing = True
                    cmbPreviewWidth.Text = "130"
                    mInitializing = False
                Else
                    iValue = 335
                    mInitializing = True
                    cmbPreviewWidth.Text = "335"
                    mInitializing = False
                End If
            End If
            pnlPreviewOuter.Width = iValue
            ' Centring: with a content width of 345 and a box width of 130, (345 - 130) / 2 =
            ' 107.5, and CInt rounds half to even, giving 108. If the box is wider than the
            ' content, the result is negative and the box overhangs to the left.
            pnlPreviewOuter.Left = CInt((pnlPreviewContent.Width - pnlPreviewOuter.Width) / 2)
            pnlPreview.RenderContent()
        Catch ex As Exception
            ' Failures after parsing, for example while rendering, are only logged and the user
            ' sees no message.
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the width handler, for the vertical axis. The allowed range is 0 to 80, a
    ''' negative value resets to 18, a larger value is clamped to 80, and the box is centred
    ''' vertically.
    ''' </summary>
    Private Sub cmbPreviewHeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPreviewHeight.TextChanged
        If mInitializing Then
            Exit Sub
        End If
        Try
            Dim iValue As Integer = -1
            Try
                iValue = Integer.Parse(cmbPreviewHeight.Text)
            Catch ex As Exception
                Message.Error(RDCommon.GetTextFromBW("752", "Input not valid", "", "", "", ""), _
                           RDCommon.GetTextFromBW("753", "Value must be an integer.", "", "", "", ""))
                Exit Sub
            End Try
            If iValue < 0 OrElse iValue > 80 Then
                If iValue < 0 Then
                    iValue = 18
                    mInitializing = True
                    cmbPreviewHeight.Text = "18"
                    mInitializing = False
                Else
                    iValue = 80
                    mInitializing = True
                    cmbPreviewHeight.Text = "80"
                    mInitializing = False
                End If
            End If
            pnlPreviewOuter.Height = iValue
            ' Example: a content height of 100 and a value of 80 give a Top of 10.
            pnlPreviewOuter.Top = CInt((pnlPreviewContent.Height - pnlPreviewOuter.Height) / 2)
            pnlPreview.RenderContent()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the sample text into the preview and redraws it. Unlike the size boxes there is no
    ''' validation, so the text is passed on exactly as typed.
    ''' </summary>
    Private Sub txtPreviewText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPreviewText.TextChanged
        If mInitializing Then Exit Sub
        pnlPreview.DisplayString = txtPreviewText.Text
        pnlPreview.RenderContent()
    End Sub
#End Region

#Region "Border Buttons"
    ''' <summary>
    ''' MouseDown on either the clickable area or the marker panel of the top side toggles the top
    ''' border. Only a single left click acts; the second MouseDown of a double click has Clicks = 2
    ''' and is ignored, so a fast double click toggles only once.
    ''' </summary>
    Private Sub pnlBorderApplyTop_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyTop.MouseDown, pnlBorderVisualizationTop.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorder(RDReportCommon.eBorderOrientation.Top, pnlBorderVisualizationTop, btnBorderVisibilityTop)
        End If
    End Sub

    ''' <summary>
    ''' Bottom-side counterpart, toggling through Format in the same way.
    ''' </summary>
    Private Sub pnlBorderApplyBottom_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyBottom.MouseDown, pnlBorderVisualizationBottom.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorder(RDReportCommon.eBorderOrientation.Bottom, pnlBorderVisualizationBottom, btnBorderVisibilityBottom)
        End If
    End Sub

    Private Sub pnlBorderApplyRight_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyRight.MouseDown, pnlBorderVisualizationRight.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorder(RDReportCommon.eBorderOrientation.Right, pnlBorderVisualizationRight, btnBorderVisibilityRight)
        End If
    End Sub

    Private Sub pnlBorderApplyLeft_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyLeft.MouseDown, pnlBorderVisualizationLeft.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorder(RDReportCommon.eBorderOrientation.Left, pnlBorderVisualizationLeft, btnBorderVisibilityLeft)
        End If
    End Sub

    ''' <summary>
    ''' The horizontal inner line is stored on InternalBordersStyle under the Top orientation, which
    ''' ApplyBorderInternal treats as the horizontal case.
    ''' </summary>
    Private Sub pnlBorderApplyHorizontal_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyHorizontal.MouseDown, pnlBorderVisualizationHorizontal.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorderInternal(RDReportCommon.eBorderOrientation.Top, pnlBorderVisualizationHorizontal, btnBorderVisibilityHorizontal)
        End If
    End Sub

    ''' <summary>
    ''' The vertical inner line uses the Left orientation of InternalBordersStyle.
    ''' </summary>
    Private Sub pnlBorderApplyVertical_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyVertical.MouseDown, pnlBorderVisualizationVertical.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorderInternal(RDReportCommon.eBorderOrientation.Left, pnlBorderVisualizationVertical, btnBorderVisibilityVertical)
        End If
    End Sub

    ''' <summary>
    ''' The centre area has no marker panel of its own. A click toggles the horizontal line and then
    ''' the vertical line, each on its own, so if only one of them is applied the click removes that
    ''' one and adds the other.
    ''' </summary>
    Private Sub pnlBorderApplyCenter_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBorderApplyCenter.MouseDown
        If mInitializing Then Exit Sub
        If e.Clicks = 1 AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ApplyBorderInternal(RDReportCommon.eBorderOrientation.Top, pnlBorderVisualizationHorizontal, btnBorderVisibilityHorizontal)
            ApplyBorderInternal(RDReportCommon.eBorderOrientation.Left, pnlBorderVisualizationVertical, btnBorderVisibilityVertical)
        End If
    End Sub

    ''' <summary>
    ''' Assigning any value, True or False, clears all six applied flags, and the value itself is
    ''' not read. After that, the next click on a visible marker reapplies the current settings
    ''' instead of removing the border.
    ''' </summary>
    Private WriteOnly Property SettingsAlreadyApplied() As Boolean
        Set(ByVal Value As Boolean)
            mSettingsAlreadyAppliedTop = False
            mSettingsAlreadyAppliedBottom = False
            mSettingsAlreadyAppliedRight = False
            mSettingsAlreadyAppliedLeft = False
            mSettingsAlreadyAppliedHorizontal = False
            mSettingsAlreadyAppliedVertical = False

        End Set
    End Property
#End Region

#Region "Border Buttons Visibility CheckbBoxes"
    '---------

    Private Sub btnBorderVisibilityTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderVisibilityTop.CheckedChanged
        ' Changing the check box runs the same toggle as a marker click. The box's new Checked
        ' value is not read; ApplyBorder sets it afterwards from the marker's visibility.
        If mInitializing Then Exit Sub
        ApplyBorder(RDReportCommon.eBorderOrientation.Top, pnlBorderVisualizationTop, btnBorderVisibilityTop)
    End Sub

    '---------

    Private Sub btnBorderVisibilityBottom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderVisibilityBottom.CheckedChanged
        If mInitializing Then Exit Sub
        ApplyBorder(RDReportCommon.eBorderOrientation.Bottom, pnlBorderVisualizationBottom, btnBorderVisibilityBottom)
    End Sub

    '---------

    Private Sub btnBorderVisibilityLeft_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderVisibilityLeft.CheckedChanged
        If mInitializing Then Exit Sub
        ApplyBorder(RDReportCommon.eBorderOrientation.Left, pnlBorderVisualizationLeft, btnBorderVisibilityLeft)
    End Sub

    '---------

    Private Sub btnBorderVisibilityRight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderVisibilityRight.CheckedChanged
        If mInitializing Then Exit Sub
        ApplyBorder(RDReportCommon.eBorderOrientation.Right, pnlBorderVisualizationRight, btnBorderVisibilityRight)
    End Sub

    '---------

    Private Sub btnBorderVisibilityHorizontal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderVisibilityHorizontal.CheckedChanged
        ' Check box for the horizontal inner line, routed to ApplyBorderInternal with the Top
        ' orientation.
        If mInitializing Then Exit Sub
        ApplyBorderInternal(RDReportCommon.eBorderOrientation.Top, pnlBorderVisualizationHorizontal, btnBorderVisibilityHorizontal)
    End Sub

    '---------

    Private Sub btnBorderVisibilityVertical_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderVisibilityVertical.CheckedChanged
        If mInitializing Then Exit Sub
        ApplyBorderInternal(RDReportCommon.eBorderOrientation.Left, pnlBorderVisualizationVertical, btnBorderVisibilityVertical)
    End Sub

    '---------

    Private Sub cmbBorderStyleSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderStyleSelect.SelectedIndexChanged
        ' A new style makes every visible marker reapply on its next click rather than clear.
        SettingsAlreadyApplied = False
    End Sub

    Private Sub cmbBorderWidthSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderWidthSelect.SelectedIndexChanged
        ' Same reset when a new width is chosen.
        SettingsAlreadyApplied = False
    End Sub


    ''' <summary>
    ''' Toggles one outer side of Format. iOrientation picks the side, pnlBorderApply is that side's
    ''' marker panel and btnBorderVisibility is its check box. The side is removed only when its
    ''' marker is visible and its applied flag is set. Otherwise the border is defined from the
    ''' current style index, width text and colour, and the marker is sized to match.
    ''' </summary>
    Private Sub ApplyBorder(ByVal iOrientation As RDReportCommon.eBorderOrientation, ByVal pnlBorderApply As Panel, ByVal btnBorderVisibility As CheckBox)
        If mInitializing Then Exit Sub
        Try
            ' Stays True unless the side was removed, so a visible marker whose flag was cleared
            ' by a style or width change falls through and is reapplied.
            Dim lCheckApplyUnclickLines As Boolean = True
            If pnlBorderApply.Visible Then
                ' Second click indicates unclick -> remove formatting settings
                Select Case iOrientation
                    Case RDReportCommon.eBorderOrientation.Top
                        If mSettingsAlreadyAppliedTop Then
                            ' Removal writes style None, width 0 and Color.Empty for this side.
                            Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, 0, True, False, False, False)
                            pnlBorderApply.Visible = False
                            mSettingsAlreadyAppliedTop = False
                            lCheckApplyUnclickLines = False
                        End If
                    Case RDReportCommon.eBorderOrientation.Bottom
                        If mSettingsAlreadyAppliedBottom Then
                            Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, 0, True, False, False, False)
                            pnlBorderApply.Visible = False
                            mSettingsAlreadyAppliedBottom = False
                            lCheckApplyUnclickLines = False
                        End If
                    Case RDReportCommon.eBorderOrientation.Left
                        If mSettingsAlreadyAppliedLeft Then
                            Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, 0, True, False, False, False)
                            pnlBorderApply.Visible = False
                            mSettingsAlreadyAppliedLeft = False
                            lCheckApplyUnclickLines = False
                        End If
                    Case RDReportCommon.eBorderOrientation.Right
                        If mSettingsAlreadyAppliedRight Then
                            Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, 0, True, False, False, False)
                            pnlBorderApply.Visible = False
                            mSettingsAlreadyAppliedRight = False
                            lCheckApplyUnclickLines = False
                        End If
                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select
            End If

            If lCheckApplyUnclickLines Then
                ' style settings are applied for the first time
                Dim lBorderWidth As Integer = -1
                Dim lBorderPresent As Boolean = False
                ' A width that is not an integer keeps -1. For example, the text "thin" gives
                ' lBorderWidth -1 and lBorderPresent False, while "0" gives 0 and True. Both
                ' values are passed to DefineBorder together.
                Try
                    lBorderWidth = Integer.Parse(cmbBorderWidthSelect.Text)
                Catch lEx As Exception
                    lBorderPresent = False
                End Try
                If lBorderWidth >= 0 Then
                    lBorderPresent = True
                Else
                    lBorderPresent = False
                End If

                Dim lBorderColorPresent As Boolean = False
                ' The marker takes the chosen colour only when the colour panel is not flagged as
                ' empty. The panel's BackColor is passed to DefineBorder in either case, with
                ' lBorderColorPresent alongside it.
                If Not (mPnlBorderColorSelectBackColorEmpty) Then
                    lBorderColorPresent = True
                    pnlBorderApply.BackColor = pnlBorderColorSelect.BackColor
                End If

                ' Index 0 means no line and hides the marker; indexes 1, 2 and 3 map to Solid,
                ' Dashed and Dotted and show it. Any other index, including -1 when nothing is
                ' selected, writes nothing, but the sizing below still runs and sets the applied
                ' flag.
                Select Case cmbBorderStyleSelect.SelectedIndex
                    Case 0
                        Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = False
                    Case 1
                        Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Solid, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = True
                    Case 2
                        Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Dashed, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = True
                    Case 3
                        Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Dotted, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = True
                    Case Else
                        Log.Trace.Fail("not supported", "")
                End Select

                Select Case iOrientation
                    Case RDReportCommon.eBorderOrientation.Top
                        ' The marker size is read back from Format.CellStyle rather than taken
                        ' from lBorderWidth, so it reflects what DefineBorder stored.
                        pnlBorderApply.Height = Format.CellStyle.BorderWidthTop ' Application should now display same size as preview will
                        mSettingsAlreadyAppliedTop = True
                    Case RDReportCommon.eBorderOrientation.Bottom
                        pnlBorderApply.Height = Format.CellStyle.BorderWidthBottom
                        ' The bottom marker grows upward from a fixed edge at 95: a width of 3
                        ' gives Top = 95 - 3 + 1 = 93.
                        pnlBorderApply.Top = (95 - Format.CellStyle.BorderWidthBottom) + 1
                        mSettingsAlreadyAppliedBottom = True
                    Case RDReportCommon.eBorderOrientation.Left
                        pnlBorderApply.Width = Format.CellStyle.BorderWidthLead
                        mSettingsAlreadyAppliedLeft = True
                    Case RDReportCommon.eBorderOrientation.Right
                        pnlBorderApply.Width = Format.CellStyle.BorderWidthTrail
                        ' The right marker grows leftward from a fixed edge at 150: a width of 3
                        ' gives Left = 150 - 3 + 1 = 148.
                        pnlBorderApply.Left = (150 - Format.CellStyle.BorderWidthTrail) + 1
                        mSettingsAlreadyAppliedRight = True
                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select

            End If

            ' The check box is synced to the marker with mInitializing set, so its CheckedChanged
            ' handler exits instead of calling ApplyBorder again.
            mInitializing = True
            btnBorderVisibility.Checked = pnlBorderApply.Visible
            mInitializing = False
            ' Redraw so the preview shows the added or removed side.
            pnlPreview.RenderContent()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same toggle as ApplyBorder, but for the inner lines on InternalBordersStyle, with Top
    ''' meaning the horizontal line and Left the vertical one. It uses the horizontal and vertical
    ''' applied flags and does not redraw the preview itself.
    ''' </summary>
    Private Sub ApplyBorderInternal(ByVal iOrientation As RDReportCommon.eBorderOrientation, ByVal pnlBorderApply As Panel, ByVal btnBorderVisibility As CheckBox)
        If mInitializing Then Exit Sub

        Try
            Dim lCheckApplyUnclickLines As Boolean = True
            ' Removal happens only when the marker is visible and the matching flag is set;
            ' otherwise the current settings are applied.
            If pnlBorderApply.Visible Then
                ' Second click indicates unclick -> remove formatting settings
                Select Case iOrientation
                    Case RDReportCommon.eBorderOrientation.Top
                        If mSettingsAlreadyAppliedHorizontal Then
                            InternalBordersStyle.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, 0, True, False, False, False)
                            pnlBorderApply.Visible = False
                            mSettingsAlreadyAppliedHorizontal = False
                            lCheckApplyUnclickLines = False
                        End If
                    Case RDReportCommon.eBorderOrientation.Left
                        If mSettingsAlreadyAppliedVertical Then
                            InternalBordersStyle.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, Color.Empty, 0, True, False, False, False)
                            pnlBorderApply.Visible = False
                            mSettingsAlreadyAppliedVertical = False
                            lCheckApplyUnclickLines = False
                        End If
                    Case Else
                        Log.Debug.Fail("not supported", "")
                End Select
            End If

            If lCheckApplyUnclickLines Then
                ' style settings are applied for the first time
                Dim lBorderWidth As Integer = -1
                Dim lBorderPresent As Boolean = False
                Try
                    ' Same parsing rule as in ApplyBorder: text that is not an integer leaves -1
                    ' and marks the width as absent.
                    lBorderWidth = Integer.Parse(cmbBorderWidthSelect.Text)
                Catch lEx As Exception
                    lBorderPresent = False
                End Try
                If lBorderWidth >= 0 Then
                    lBorderPresent = True
                Else
                    lBorderPresent = False
                End If

                Dim lBorderColorPresent As Boolean = False
                If Not (mPnlBorderColorSelectBackColorEmpty) Then
                    lBorderColorPresent = True
                    pnlBorderApply.BackColor = pnlBorderColorSelect.BackColor
                End If

                ' Index mapping as in ApplyBorder: 0 hides the marker, and 1, 2 and 3 select
                ' Solid, Dashed and Dotted.
                Select Case cmbBorderStyleSelect.SelectedIndex
                    Case 0
                        InternalBordersStyle.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = False
                    Case 1
                        InternalBordersStyle.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Solid, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = True
                    Case 2
                        InternalBordersStyle.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Dashed, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = True
                    Case 3
                        InternalBordersStyle.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Dotted, lBorderWidth, pnlBorderColorSelect.BackColor, 0, True, lBorderPresent, lBorderColorPresent, False)
                        pnlBorderApply.Visible = True
                    Case Else
                        Log.Trace.Fail("not supported", "")
                End Select

                Select Case iOrientation
                    Case RDReportCommon.eBorderOrientation.Top
                        pnlBorderApply.Height = InternalBordersStyle.BorderWidthTop ' Application should now display same size as preview will
                        ' The horizontal marker is centred on y = 56. Width 1 sits at 56, and
                        ' width 4 gives 56 - CInt(2) + 1 = 55. CInt rounds half to even, so width
                        ' 3 gives 56 - 2 + 1 = 55 and width 5 also gives 55.
                        If (InternalBordersStyle.BorderWidthTop = 1) Then
                            pnlBorderApply.Top = 56
                        Else
                            pnlBorderApply.Top = (56 - CInt(InternalBordersStyle.BorderWidthTop / 2)) + 1
                        End If
                        mSettingsAlreadyAppliedHorizontal = True
                    Case RDReportCommon.eBorderOrientation.Left
                        pnlBorderApply.Width = InternalBordersStyle.BorderWidthLead
                        ' The vertical marker is centred on x = 84 in the same way: width 1 sits
                        ' at 84, and width 6 gives 84 - 3 + 1 = 82.
                        If (InternalBordersStyle.BorderWidthLead = 1) Then
                            pnlBorderApply.Left = 84
                        Else
                            pnlBorderApply.Left = (84 - CInt(InternalBordersStyle.BorderWidthLead / 2)) + 1
                        End If
                        mSettingsAlreadyAppliedVertical = True
                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select
            End If

            ' Sync the check box without re-entering its CheckedChanged handler.
            mInitializing = True
            btnBorderVisibility.Checked = pnlBorderApply.Visible
            mInitializing = False

        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

#End Region

End Class
