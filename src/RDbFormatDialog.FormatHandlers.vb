' Event handlers for the formatting dialog's text, cell and border controls turn each control
' change into a property on Format and then repaint pnlPreview with RenderContent. The shared flag
' mInitializing makes handlers return at once while code sets controls itself. The KeyUp handlers
' raise it while moving a list selection to match typed text, so the format is updated only when
' focus leaves the text box or the list is clicked. Border changes made through an All control are
' passed on by setting the four side controls while mChangingPropertiesAll is raised, so each
' side's own handler does the work. LoadBorderStyles must fill the border combos before their
' indices mean anything to SetBorderStyles.
#Region "Imports"

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl

#End Region

Partial Public Class RDbFormatDialog
    Inherits Windows.Forms.UserControl


#Region "private functions"

    ''' <summary>
    ''' Fills all six border-style combos from one array, so a given index means the same style in
    ''' each: 0 None, 1 Solid, 2 Dashed, 3 Dotted. SetBorderStyles and cmbBorderStyleAll rely on
    ''' that shared order.
    ''' </summary>
    Private Sub LoadBorderStyles()
        Dim lItemRange As String() = Nothing

        ' Below SP10 only None and Solid are offered, so indices 2 and 3 cannot be selected. The
        ' Dashed and Dotted branches of SetBorderStyles are reached only on an SP10 or later
        ' backend.
        If Info.Backend.isMinimumSP10 Then
            lItemRange = New String() {RDCommon.GetTextFromBW("345", "None"), _
                                RDCommon.GetTextFromBW("046", "Solid"), _
                                RDCommon.GetTextFromBW("047", "Dashed"), _
                                RDCommon.GetTextFromBW("048", "Dotted")}
        Else
            lItemRange = New String() {RDCommon.GetTextFromBW("345", "None"), _
                                RDCommon.GetTextFromBW("046", "Solid")}
        End If

        ' Each combo is cleared before the range is added, so calling this again replaces the
        ' entries instead of appending duplicates.
        cmbBorderStyleAll.Items.Clear()
        cmbBorderStyleAll.Items.AddRange(lItemRange)

        cmbBorderStyleTop.Items.Clear()
        cmbBorderStyleTop.Items.AddRange(lItemRange)

        cmbBorderStyleBottom.Items.Clear()
        cmbBorderStyleBottom.Items.AddRange(lItemRange)

        cmbBorderStyleLeft.Items.Clear()
        cmbBorderStyleLeft.Items.AddRange(lItemRange)

        cmbBorderStyleRight.Items.Clear()
        cmbBorderStyleRight.Items.AddRange(lItemRange)

        cmbBorderStyleSelect.Items.Clear()
        cmbBorderStyleSelect.Items.AddRange(lItemRange)
    End Sub

#End Region

#Region "Samples"

#Region "Text Format"

    ''' <summary>
    ''' Returns False only when the user declines an unlisted font family; with no text style, or
    ''' with the family found, it returns True without asking. The family counts as listed only if
    ''' some entry both equals Format.TextStyle.FontFamily and starts with the current txtTextFamily
    ''' text. For example, family Arial with text Ari passes, while the same family with text Times
    ''' is treated as unlisted and prompts. An empty text box matches every entry, so only equality
    ''' matters then.
    ''' </summary>
    Public Function CheckFormating() As Boolean

        If Format.HasTextStyle Then
            Dim lFontFamily As String = Format.TextStyle.FontFamily
            Dim lFontFamilyInList As Boolean = False

            For Each lFont As String In lstTextFamily.Items
                If lFont.StartsWith(txtTextFamily.Text) Then
                    If lFont = lFontFamily Then
                        lFontFamilyInList = True
                        Exit For
                    End If
                End If
            Next
            ' The prompt shows the family name above the question, and the Yes/No answer becomes
            ' the return value directly.
            If Not lFontFamilyInList Then
                If Message.QuestionYesNo(RDCommon.GetTextFromBW("763", "Not Supported Font Family"), _
                             Format.TextStyle.FontFamily & vbCrLf & _
                             RDCommon.GetTextFromBW("764", "Do you still want to use this Font?")) = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Applies the family when the text box loses focus. The list selection wins over the typed
    ''' text because the KeyUp handler has already moved it to the first match. Typing ari with
    ''' Arial in the list applies Arial, while text with no match leaves no selection and is applied
    ''' exactly as typed.
    ''' </summary>
    Private Sub txtTextFamily_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextFamily.LostFocus
        If mInitializing Then Return
        Try
            If lstTextFamily.SelectedItem IsNot Nothing Then
                Format.FontFamily = lstTextFamily.SelectedItem.ToString()
            Else
                Format.FontFamily = txtTextFamily.Text
            End If

            ' The same three calls, in the same order, follow every family and style-list change
            ' in this region: check the format, reset the text controls, then render the preview.
            Format.CheckIfAllowedAndInform()
            ResetUI_Text()

            pnlPreview.RenderContent()

        Catch lException As System.Exception
            ' Failures are only logged at debug level; no message is shown to the user.
            Log.Debug.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the list selection in step with the typed text without touching Format. An exact,
    ''' case-sensitive entry match is tried first, then the first entry in list order whose
    ''' lower-cased text starts with the lower-cased input. Empty text or no match selects Nothing,
    ''' which clears the selection.
    ''' </summary>
    Private Sub txtTextFamily_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTextFamily.KeyUp
        Dim lFoundKey As String = Nothing

        If lstTextFamily.Items.Contains(txtTextFamily.Text) Then
            lFoundKey = txtTextFamily.Text
        Else
            If txtTextFamily.Text <> String.Empty Then
                For Each lFontFamily As String In lstTextFamily.Items
                    If lFontFamily.ToLower.StartsWith(txtTextFamily.Text.ToLower) Then
                        lFoundKey = lFontFamily
                        Exit For
                    End If
                Next
            End If
        End If
        ' mInitializing is raised around the selection change so
        ' lstTextFamily_SelectedIndexChanged returns at once. The family is applied later by the
        ' LostFocus handler or by clicking the list.
        mInitializing = True
        lstTextFamily.SelectedItem = lFoundKey
        mInitializing = False
    End Sub

    ''' <summary>
    ''' A list click copies the entry into the text box and applies it. If the selection is cleared
    ''' while mInitializing is False, SelectedItem is Nothing and ToString throws; the Catch only
    ''' logs it, and Format keeps its family.
    ''' </summary>
    Private Sub lstTextFamily_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTextFamily.SelectedIndexChanged
        If mInitializing Then Return
        Try
            txtTextFamily.Text = lstTextFamily.SelectedItem.ToString

            Format.FontFamily = txtTextFamily.Text

            Format.CheckIfAllowedAndInform()
            ResetUI_Text()

            pnlPreview.RenderContent()

        Catch lException As System.Exception
            Log.Debug.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the typed size as a 16-bit integer before applying it. Text that is not a number,
    ''' or lies outside -32768 to 32767 (such as 40000), shows an error. A valid number is still
    ''' overridden by a list selection, which the KeyUp handler keeps only when the text equals an
    ''' entry exactly, so the two normally agree.
    ''' </summary>
    Private Sub txtTextSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextSize.LostFocus
        If mInitializing Then Return
        Dim lFontSize As Short
        Try
            Try
                lFontSize = Int16.Parse(txtTextSize.Text)
            Catch lEx As System.Exception
                Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("753", "Value has to be an integer!"))
                ' The box is refilled from Format.FontSize, so it again shows the size actually in
                ' effect.
                txtTextSize.Text = Format.FontSize.ToString
                Return
            End Try

            If lstTextSize.SelectedItem IsNot Nothing Then
                Format.FontSize = CType(lstTextSize.SelectedItem.ToString(), Short)
            Else
                Format.FontSize = lFontSize
            End If

            ' Size changes run neither CheckIfAllowedAndInform nor ResetUI_Text; only the preview
            ' is redrawn.
            pnlPreview.RenderContent()

        Catch lException As System.Exception
            ' Errors after parsing are logged at trace level, unlike the debug level used by the
            ' family and style handlers.
            Log.Trace.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' Size matching is exact only, without the prefix search used for family and style. Typing 1
    ''' clears the selection even when 10 is listed, and typing 10 selects it.
    ''' </summary>
    Private Sub txtTextSize_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTextSize.KeyUp
        Dim lFoundKey As String = Nothing

        If lstTextSize.Items.Contains(txtTextSize.Text) Then
            lFoundKey = txtTextSize.Text
        End If
        mInitializing = True
        lstTextSize.SelectedItem = lFoundKey
        mInitializing = False
    End Sub

    ''' <summary>
    ''' Copies the clicked size into the text box and parses it again as Int16. A list entry that
    ''' does not parse shows the invalid-input message and leaves Format.FontSize unchanged.
    ''' </summary>
    Private Sub lstTextSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTextSize.SelectedIndexChanged
        If mInitializing Then Return
        txtTextSize.Text = lstTextSize.SelectedItem.ToString()
        Try
            Dim lFontSize As Short = Int16.Parse(txtTextSize.Text)
            Format.FontSize = lFontSize
            pnlPreview.RenderContent()
        Catch lEx As System.Exception
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("753", "Value has to be an integer!"))
        End Try
    End Sub

    ''' <summary>
    ''' Maps the list position to a style and weight pair, so the list order must stay 0 normal, 1
    ''' bold, 2 italic, 3 bold italic. Any other index is logged as a trace failure and Format keeps
    ''' its previous style and weight, though the check, reset and render still run.
    ''' </summary>
    Private Sub lstTextStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTextStyle.SelectedIndexChanged
        If mInitializing Then Return
        Try
            ' mInitializing is raised only while the chosen entry is copied into txtTextStyle. It
            ' is lowered before Format is changed, so the rest of the handler runs normally.
            mInitializing = True
            txtTextStyle.Text = lstTextStyle.SelectedItem.ToString

            mInitializing = False
            Select Case lstTextStyle.SelectedIndex
                Case 0
                    Format.FontStyle = RDTextStyle.eFontStyle.Normal
                    Format.FontWeight = RDTextStyle.eFontWeight.Normal
                Case 1
                    Format.FontStyle = RDTextStyle.eFontStyle.Normal
                    Format.FontWeight = RDTextStyle.eFontWeight.Bold
                Case 2
                    Format.FontStyle = RDTextStyle.eFontStyle.Italic
                    Format.FontWeight = RDTextStyle.eFontWeight.Normal
                Case 3
                    Format.FontStyle = RDTextStyle.eFontStyle.Italic
                    Format.FontWeight = RDTextStyle.eFontWeight.Bold
                Case Else
                    Log.Trace.Fail("wrong index selected", "")
            End Select

            Format.CheckIfAllowedAndInform()
            ResetUI_Text()

            pnlPreview.RenderContent()

        Catch lException As System.Exception
            Log.Debug.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' When focus leaves the style box with nothing selected, index 0 is selected. mInitializing is
    ''' False here, so that selection raises lstTextStyle_SelectedIndexChanged, which sets normal
    ''' style and weight before this handler continues.
    ''' </summary>
    Private Sub txtTextStyle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextStyle.LostFocus
        If mInitializing Then Return
        Try
            If lstTextStyle.SelectedItem Is Nothing Then
                lstTextStyle.SelectedIndex = 0
            End If

            Format.CheckIfAllowedAndInform()
            ResetUI_Text()

            pnlPreview.RenderContent()

        Catch lException As System.Exception
            Log.Debug.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same matching as the family box, but when nothing matches, including empty text,
    ''' the first entry is selected instead of clearing the selection. The change happens under
    ''' mInitializing, so Format is not updated here.
    ''' </summary>
    Private Sub txtTextStyle_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTextStyle.KeyUp
        Dim lFoundKey As String = Nothing

        If lstTextStyle.Items.Contains(txtTextStyle.Text) Then
            lFoundKey = txtTextStyle.Text
        Else
            If txtTextStyle.Text <> String.Empty Then
                For Each lTextStyle As String In lstTextStyle.Items
                    If lTextStyle.ToLower.StartsWith(txtTextStyle.Text.ToLower) Then
                        lFoundKey = lTextStyle
                        Exit For
                    End If
                Next
            End If
        End If
        mInitializing = True
        If lFoundKey Is Nothing Then
            lstTextStyle.SelectedIndex = 0
        Else
            lstTextStyle.SelectedItem = lFoundKey
        End If
        mInitializing = False
    End Sub

    ''' <summary>
    ''' Bold and italic are independent toggles: each sets only its own axis on Format, so checking
    ''' bold after italic gives bold italic. Unlike the style list, they skip
    ''' CheckIfAllowedAndInform and ResetUI_Text and only redraw the preview.
    ''' </summary>
    Private Sub btnTextBold_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextBold.CheckedChanged
        If mInitializing Then Return
        Try
            If btnTextBold.Checked Then
                Format.FontWeight = RDTextStyle.eFontWeight.Bold
            Else
                Format.FontWeight = RDTextStyle.eFontWeight.Normal
            End If

            pnlPreview.RenderContent()

        Catch lException As System.Exception
            Log.Debug.Exception(lException)
        End Try
    End Sub

    Private Sub btnTextItalic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextItalic.CheckedChanged
        If mInitializing Then Return
        Try
            If btnTextItalic.Checked Then
                Format.FontStyle = RDTextStyle.eFontStyle.Italic
            Else
                Format.FontStyle = RDTextStyle.eFontStyle.Normal
            End If

            pnlPreview.RenderContent()

        Catch lException As System.Exception
            Log.Debug.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the check state into Format.TextWrapping and redraws. There is no Try here, so an
    ''' exception from the setter or the renderer propagates out of the event handler.
    ''' </summary>
    Private Sub chkTextWrapping_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTextWrapping.CheckedChanged
        If mInitializing Then Return

        If chkTextWrapping.Checked Then
            Format.TextWrapping = True
        Else
            Format.TextWrapping = False
        End If

        pnlPreview.RenderContent()
    End Sub

    ''' <summary>
    ''' Opens the text color dialog starting from the swatch's current color. Only when the dialog
    ''' call returns True are Format.TextColor, the swatch and the HTML-style name label updated and
    ''' the preview redrawn; otherwise nothing changes.
    ''' </summary>
    Private Sub btnFontForegroundColorSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFontForegroundColorSelect.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlFontForegroundColor.BackColor
        If RDCommon.StartColorDialogTextColor(lColor) Then
            Format.TextColor = lColor
            pnlFontForegroundColor.BackColor = lColor
            lblFontForegroundColorName.Text = BExTypeConversions.ColorConversion.ColorToHTMLColor(lColor, False)
            pnlPreview.RenderContent()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the swatch runs the same code as the button, including its mInitializing
    ''' guard.
    ''' </summary>
    Private Sub pnlFontForegroundColor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFontForegroundColor.DoubleClick
        btnFontForegroundColorSelect_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Follows the foreground-color pattern, but uses the text background dialog and writes
    ''' Format.TextBackgroundColor.
    ''' </summary>
    Private Sub lblFontBackgroundColorSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFontBackgroundColorSelect.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlFontBackgroundColor.BackColor
        If RDCommon.StartColorDialogTextBackgroundColor(lColor) Then
            Format.TextBackgroundColor = lColor
            pnlFontBackgroundColor.BackColor = lColor
            lblFontBackgroundColorName.Text = BExTypeConversions.ColorConversion.ColorToHTMLColor(lColor, False)
            pnlPreview.RenderContent()
        End If
    End Sub

    Private Sub pnlFontBackgroundColor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFontBackgroundColor.DoubleClick
        lblFontBackgroundColorSelect_Click(sender, e)
    End Sub

#End Region

#Region "Cell Formatting"

    ''' <summary>
    ''' Follows the same dialog pattern for the cell background and writes Format.BackgroundColor.
    ''' </summary>
    Private Sub btnCellBackgroundColorSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCellBackgroundColorSelect.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlCellBackgroundColor.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            Format.BackgroundColor = lColor
            pnlCellBackgroundColor.BackColor = lColor
            lblCellBackgroundColorName.Text = BExTypeConversions.ColorConversion.ColorToHTMLColor(lColor, False)
            pnlPreview.RenderContent()
        End If

    End Sub

    Private Sub pnlCellBackgroundColor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCellBackgroundColor.DoubleClick
        btnCellBackgroundColorSelect_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The combo position maps to alignment, so the entries must be ordered Left, Center, Right,
    ''' BeginOfLine, EndOfLine. An index outside 0 to 4, including -1 for no selection, is logged
    ''' and leaves the alignment unchanged, while the preview is still redrawn.
    ''' </summary>
    Private Sub cmbHorizontalAlignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbHorizontalAlignment.SelectedIndexChanged
        If mInitializing Then Return
        Select Case cmbHorizontalAlignment.SelectedIndex
            Case 0
                Format.HorizontalAlign = RDCellStyle.eHAlignVal.Left
            Case 1
                Format.HorizontalAlign = RDCellStyle.eHAlignVal.Center
            Case 2
                Format.HorizontalAlign = RDCellStyle.eHAlignVal.Right
            Case 3
                Format.HorizontalAlign = RDCellStyle.eHAlignVal.BeginOfLine
            Case 4
                Format.HorizontalAlign = RDCellStyle.eHAlignVal.EndOfLine
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select

        pnlPreview.RenderContent()

    End Sub

    ''' <summary>
    ''' Uses the same mapping for vertical alignment with three entries, in the order Top, Middle,
    ''' Bottom.
    ''' </summary>
    Private Sub cmbVerticalAlignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVerticalAlignment.SelectedIndexChanged
        If mInitializing Then Return
        Select Case cmbVerticalAlignment.SelectedIndex
            Case 0
                Format.VerticalAlign = RDCellStyle.eVAlignVal.Top
            Case 1
                Format.VerticalAlign = RDCellStyle.eVAlignVal.Middle
            Case 2
                Format.VerticalAlign = RDCellStyle.eVAlignVal.Bottom
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select

        pnlPreview.RenderContent()

    End Sub

    ''' <summary>
    ''' The check state goes to Format.CellWrapping, which is kept apart from the text wrapping flag
    ''' set by chkTextWrapping.
    ''' </summary>
    Private Sub chkCellWrapping_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCellWrapping.CheckedChanged
        If mInitializing Then Return

        If chkCellWrapping.Checked Then
            Format.CellWrapping = True
        Else
            Format.CellWrapping = False
        End If

        pnlPreview.RenderContent()
    End Sub
#End Region

#Region "Border Style Properties"

    ''' <summary>
    ''' Each side's style handler applies that one side and then calls SetBorderAllProperties. These
    ''' handlers also run when cmbBorderStyleAll sets the side indices, because they check only
    ''' mInitializing.
    ''' </summary>
    Private Sub cmbBorderStyleTop_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderStyleTop.SelectedIndexChanged
        If mInitializing Then Return

        SetBorderStyles(cmbBorderStyleTop, RDReportCommon.eBorderOrientation.Top)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderStyleBottom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderStyleBottom.SelectedIndexChanged
        If mInitializing Then Return

        SetBorderStyles(cmbBorderStyleBottom, RDReportCommon.eBorderOrientation.Bottom)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderStyleLeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderStyleLeft.SelectedIndexChanged
        If mInitializing Then Return

        SetBorderStyles(cmbBorderStyleLeft, RDReportCommon.eBorderOrientation.Left)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderStyleRight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderStyleRight.SelectedIndexChanged
        If mInitializing Then Return

        SetBorderStyles(cmbBorderStyleRight, RDReportCommon.eBorderOrientation.Right)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderStyleAll_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderStyleAll.SelectedIndexChanged
        If mInitializing Then Return

        ' Every style in the list (None, Solid and, from SP10 on, Dashed and Dotted) is pushed to
        ' the four sides. An index beyond the list is logged as not supported.
        If cmbBorderStyleAll.SelectedIndex < cmbBorderStyleAll.Items.Count Then
            ' mChangingPropertiesAll stays True while all four side handlers run, so anything
            ' reading it during those calls sees the change as coming from the All control; it is
            ' lowered once the last side is set. Each side handler redraws the preview itself, so
            ' no render call follows here.
            mChangingPropertiesAll = True
            cmbBorderStyleTop.SelectedIndex = cmbBorderStyleAll.SelectedIndex
            cmbBorderStyleBottom.SelectedIndex = cmbBorderStyleAll.SelectedIndex
            cmbBorderStyleLeft.SelectedIndex = cmbBorderStyleAll.SelectedIndex
            cmbBorderStyleRight.SelectedIndex = cmbBorderStyleAll.SelectedIndex
            mChangingPropertiesAll = False
        Else
            If cmbBorderStyleAll.SelectedIndex <> 2 Then
                Log.Trace.Fail("not supported", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a style combo index into a DefineBorder call for one side, using the index order built
    ''' by LoadBorderStyles. SetBorderStyles, SetBorderWidth and SetBorderColor each pass True in a
    ''' different one of the first three Boolean arguments (style first, width second, color third)
    ''' together with the one value they change. An index outside 0 to 3 is logged and nothing is
    ''' defined, but the preview is still redrawn.
    ''' </summary>
    Private Sub SetBorderStyles(ByVal cmbBorderStyle As Windows.Forms.ComboBox, ByVal iOrientation As RDReportCommon.eBorderOrientation)
        Select Case cmbBorderStyle.SelectedIndex
            Case 0
                Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, 0, System.Drawing.Color.Empty, 0, True, False, False, False)
            Case 1
                Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Solid, 0, System.Drawing.Color.Empty, 0, True, False, False, False)
            Case 2
                Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Dashed, 0, System.Drawing.Color.Empty, 0, True, False, False, False)
            Case 3
                Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.Dotted, 0, System.Drawing.Color.Empty, 0, True, False, False, False)
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select

        pnlPreview.RenderContent()
    End Sub

    ''' <summary>
    ''' Per-side border colors reuse the cell background color dialog. A confirmed color goes
    ''' through SetBorderColor for that side, and then SetBorderAllProperties runs.
    ''' </summary>
    Private Sub btnBorderColorSelectTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderColorSelectTop.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlBorderColorTop.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            SetBorderColor(RDReportCommon.eBorderOrientation.Top, lColor, pnlBorderColorTop, txtBorderColorTopName)
            SetBorderAllProperties()
        End If
    End Sub

    Private Sub btnBorderColorSelectBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderColorSelectBottom.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlBorderColorBottom.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            SetBorderColor(RDReportCommon.eBorderOrientation.Bottom, lColor, pnlBorderColorBottom, txtBorderColorBottomName)
            SetBorderAllProperties()
        End If
    End Sub

    Private Sub btnBorderColorSelectLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderColorSelectLeft.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlBorderColorLeft.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            SetBorderColor(RDReportCommon.eBorderOrientation.Left, lColor, pnlBorderColorLeft, txtBorderColorLeftName)
            SetBorderAllProperties()
        End If
    End Sub

    Private Sub btnBorderColorSelectRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderColorSelectRight.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlBorderColorRight.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            SetBorderColor(RDReportCommon.eBorderOrientation.Right, lColor, pnlBorderColorRight, txtBorderColorRightName)
            SetBorderAllProperties()
        End If
    End Sub

    ''' <summary>
    ''' The All color is defined once with orientation All, then copied to the four side swatches so
    ''' they show the new color. SetBorderAllProperties is not called on this path.
    ''' </summary>
    Private Sub btnBorderColorSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderColorSelectAll.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlBorderColorAll.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            SetBorderColor(RDReportCommon.eBorderOrientation.All, lColor, pnlBorderColorAll, txtBorderColorAllName)

            pnlBorderColorTop.BackColor = pnlBorderColorAll.BackColor
            pnlBorderColorBottom.BackColor = pnlBorderColorAll.BackColor
            pnlBorderColorLeft.BackColor = pnlBorderColorAll.BackColor
            pnlBorderColorRight.BackColor = pnlBorderColorAll.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other color buttons, this one neither calls DefineBorder nor redraws. It records
    ''' the color in the swatch and text box, clears mPnlBorderColorSelectBackColorEmpty and sets
    ''' SettingsAlreadyApplied to False.
    ''' </summary>
    Private Sub btnBorderColorSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorderColorSelect.Click
        If mInitializing Then Return
        Dim lColor As System.Drawing.Color = pnlBorderColorSelect.BackColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            pnlBorderColorSelect.BackColor = lColor
            mPnlBorderColorSelectBackColorEmpty = False
            txtBorderColorSelect.Text = BExTypeConversions.ColorConversion.ColorToHTMLColor(lColor, False)
            SettingsAlreadyApplied = False
        End If
    End Sub

    Private Sub pnlBorderColorSelect_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBorderColorSelect.DoubleClick
        btnBorderColorSelect_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Defines only the color for one side or for all sides, then puts the color and its HTML-style
    ''' string into the given swatch and text box and redraws. It passes style None and width 0,
    ''' with only the color flag set.
    ''' </summary>
    Private Sub SetBorderColor(ByVal iOrientation As RDReportCommon.eBorderOrientation, _
                               ByVal lColor As System.Drawing.Color, _
                               ByVal iPanel As Windows.Forms.Panel, _
                               ByVal iText As Windows.Forms.TextBox)
        Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, _
                                0, lColor, 0, False, False, True, False)
        iPanel.BackColor = lColor
        iText.Text = BExTypeConversions.ColorConversion.ColorToHTMLColor(lColor, False)
        pnlPreview.RenderContent()
    End Sub

    ''' <summary>
    ''' Wired to TextChanged despite its name, so it runs on every edit, whether typed or picked
    ''' from the list. An intermediate text, such as an empty box after deleting the last digit,
    ''' raises the invalid-input message.
    ''' </summary>
    Private Sub cmbBorderWidthTop_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderWidthTop.TextChanged
        If mInitializing Then Return

        SetBorderWidth(cmbBorderWidthTop, RDReportCommon.eBorderOrientation.Top)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderWidthBottom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderWidthBottom.TextChanged
        If mInitializing Then Return

        SetBorderWidth(cmbBorderWidthBottom, RDReportCommon.eBorderOrientation.Bottom)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderWidthLeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderWidthLeft.TextChanged
        If mInitializing Then Return

        SetBorderWidth(cmbBorderWidthLeft, RDReportCommon.eBorderOrientation.Left)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderWidthRight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderWidthRight.TextChanged
        If mInitializing Then Return

        SetBorderWidth(cmbBorderWidthRight, RDReportCommon.eBorderOrientation.Right)
        SetBorderAllProperties()
    End Sub

    ''' <summary>
    ''' Validates the All width, then writes the same text into the four side combos under
    ''' mChangingPropertiesAll. Each side's TextChanged handler parses it again, defines that side's
    ''' width and calls SetBorderAllProperties. Text that is not an integer, or is too large for
    ''' Integer, shows the integer message; a negative value such as -2 shows the &gt;= 0 message
    ''' and leaves the sides untouched.
    ''' </summary>
    Private Sub cmbBorderWidthAll_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderWidthAll.TextChanged
        If mInitializing Then Return

        Dim lWidth As Integer = -1
        Try
            lWidth = Integer.Parse(cmbBorderWidthAll.Text)
        Catch lEx As System.Exception
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("753", "Value must be an integer."))
            Return
        End Try

        If lWidth >= 0 Then
            mChangingPropertiesAll = True

            cmbBorderWidthTop.Text = cmbBorderWidthAll.Text
            cmbBorderWidthBottom.Text = cmbBorderWidthAll.Text
            cmbBorderWidthLeft.Text = cmbBorderWidthAll.Text
            cmbBorderWidthRight.Text = cmbBorderWidthAll.Text

            mChangingPropertiesAll = False

            ' One more redraw runs after all sides are set, on top of those done by each side
            ' handler.
            pnlPreview.RenderContent()
        Else
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("754", "Value must be >= 0."))
        End If
    End Sub

    ''' <summary>
    ''' Parses the width, defines it for one side and redraws. For example, text 2 on the Top combo
    ''' defines width 2 for the top side, while text abc or -1 only shows a message and defines
    ''' nothing.
    ''' </summary>
    Private Sub SetBorderWidth(ByVal cmbBorderWidth As Windows.Forms.ComboBox, ByVal iOrientation As RDReportCommon.eBorderOrientation)

        Dim lWidth As Integer = -1

        Try
            lWidth = Integer.Parse(cmbBorderWidth.Text)
        Catch lEx As System.Exception
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("753", "Value must be an integer."))
            Return
        End Try

        If lWidth >= 0 Then
            Format.DefineBorder(iOrientation, RDCellStyle.eBorderStyle.None, _
                                lWidth, System.Drawing.Color.Empty, 0, False, True, False, False)
            pnlPreview.RenderContent()
        Else
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("754", "Value must be >= 0."))
        End If
    End Sub

    ''' <summary>
    ''' The padding side handlers mirror the width ones but pass the work to SetBorderPadding.
    ''' </summary>
    Private Sub cmbBorderPaddingTop_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderPaddingTop.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbBorderPaddingTop, RDReportCommon.eBorderOrientation.Top)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderPaddingBottom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderPaddingBottom.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbBorderPaddingBottom, RDReportCommon.eBorderOrientation.Bottom)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderPaddingLeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderPaddingLeft.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbBorderPaddingLeft, RDReportCommon.eBorderOrientation.Left)
        SetBorderAllProperties()
    End Sub

    Private Sub cmbBorderPaddingRight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderPaddingRight.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbBorderPaddingRight, RDReportCommon.eBorderOrientation.Right)
        SetBorderAllProperties()
    End Sub

    ''' <summary>
    ''' Applies the same validation and the same copying to each side as the All width, here for the
    ''' four padding combos.
    ''' </summary>
    Private Sub cmbBorderPaddingAll_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBorderPaddingAll.TextChanged
        If mInitializing Then Return

        Dim lPadding As Integer = -1
        Try
            lPadding = Integer.Parse(cmbBorderPaddingAll.Text)
        Catch lEx As System.Exception
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("753", "Value must be an integer."))
            Return
        End Try

        If lPadding >= 0 Then
            mChangingPropertiesAll = True

            cmbBorderPaddingTop.Text = cmbBorderPaddingAll.Text
            cmbBorderPaddingBottom.Text = cmbBorderPaddingAll.Text
            cmbBorderPaddingLeft.Text = cmbBorderPaddingAll.Text
            cmbBorderPaddingRight.Text = cmbBorderPaddingAll.Text

            mChangingPropertiesAll = False

            pnlPreview.RenderContent()
        Else
            Message.Error(RDCommon.GetTextFromBW("752", "Input not valid"), RDCommon.GetTextFromBW("754", "Value must be >= 0."))
        End If
    End Sub

    ''' <summary>
    ''' The cmbPaddingSelect combos call SetBorderPadding for their side but, unlike the
    ''' cmbBorderPadding handlers, skip SetBorderAllProperties.
    ''' </summary>
    Private Sub cmbPaddingTop_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPaddingSelectTop.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbPaddingSelectTop, RDReportCommon.eBorderOrientation.Top)
    End Sub

    Private Sub cmbPaddingBottom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPaddingSelectBottom.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbPaddingSelectBottom, RDReportCommon.eBorderOrientation.Bottom)
    End Sub

    Private Sub cmbPaddingLeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPaddingSelectLeft.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbPaddingSelectLeft, RDReportCommon.eBorderOrientation.Left)
    End Sub

    Private Sub cmbPaddingRight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPaddingSelectRight.TextChanged
        If mInitializing Then Return

        SetBorderPadding(cmbPaddingSelectRight, RDReportCommon.eBorderOrientation.Right)
    End Sub

#End Region


#End Region

End Class
