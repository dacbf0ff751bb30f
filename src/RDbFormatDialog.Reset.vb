' Fills the format dialog's controls from an RDFormat and keeps its preview panel in step. On
' Load, captions come from RDCommon.GetTextFromBW with English fallbacks, and the font, alignment,
' border width, padding and preview-size lists are filled. After that, ResetUI runs if a format
' was already assigned. ResetUI copies alignment, wrapping, colors and borders into the controls,
' passes text settings to ResetUI_Text and each border side to ResetBorders, and then summarizes
' the four sides with SetBorderAllProperties. While code fills controls, mInitializing is held
' True, and the lists must be filled before ResetUI selects items in them by position.
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports com.sap.bi.et.common.appl


Partial Public Class RDbFormatDialog

    Inherits System.Windows.Forms.UserControl

#Region "Properties"
    ''' <summary>
    ''' Storing a format also hands it to pnlPreview but does not refresh the other controls. They
    ''' are filled by ResetUI, which the Load handler calls only when mFormat is already set.
    ''' </summary>
    Public Property Format() As RDFormat
        Get
            Return Me.mFormat
        End Get
        Set(ByVal Value As RDFormat)
            Me.mFormat = Value
            Me.pnlPreview.Format = Me.mFormat
        End Set
    End Property

    ''' <summary>
    ''' Cell style used for internal borders. ResetUI replaces it with a new custom RDCellStyle when
    ''' the owner element has horizontal or vertical internal borders; otherwise the field keeps its
    ''' earlier value.
    ''' </summary>
    Public ReadOnly Property InternalBordersStyle() As RDCellStyle
        Get
            Return Me.mBorderCellStyle
        End Get
    End Property

#End Region

#Region "Methods"
#Region "private Methods"
    ''' <summary>
    ''' Copies Me.Format into every tab. It reads alignment, wrapping, colors and borders through
    ''' tFormat, and reads Me.Format.OwnerElement for preview size and internal borders. Border
    ''' values must reach the per-side controls before SetBorderAllProperties compares them.
    ''' </summary>
    Private Sub ResetUI()
        ' The flag is set back to False after the Try block, so it ends False even when an
        ' exception was caught. Unlike ResetUI_Text and SetBorderAllProperties, it does not
        ' restore an earlier value.
        Me.mInitializing = True
        Try
            ' tFormat decides which parts appear. Text groups need both HasTextStyle and
            ' CanEditTextStyle; otherwise they are hidden and the not-editable notice shows. Cell
            ' and border tabs need HasCellStyle, and without it both tabs are removed from tabPage
            ' rather than hidden.
            Dim tFormat As RDFormat = Me.Format

            ' text
            If tFormat.HasTextStyle AndAlso tFormat.CanEditTextStyle Then
                pnlTextNotEditable.Visible = False
                Me.ResetUI_Text()
            Else
                grpTextFont.Visible = False
                grpTextColor.Visible = False
                grpTextAdditional.Visible = False
                pnlTextNotEditable.Visible = True
            End If

            ' cell
            If tFormat.HasCellStyle Then
                ' alignment
                If tFormat.HorizontalAlign = RDCellStyle.eHAlignVal.Left Then
                    cmbHorizontalAlignment.SelectedIndex = 0
                ElseIf tFormat.HorizontalAlign = RDCellStyle.eHAlignVal.Center Then
                    cmbHorizontalAlignment.SelectedIndex = 1
                ElseIf tFormat.HorizontalAlign = RDCellStyle.eHAlignVal.Right Then
                    cmbHorizontalAlignment.SelectedIndex = 2
                ElseIf tFormat.HorizontalAlign = RDCellStyle.eHAlignVal.BeginOfLine Then
                    cmbHorizontalAlignment.SelectedIndex = 3
                ElseIf tFormat.HorizontalAlign = RDCellStyle.eHAlignVal.EndOfLine Then
                    cmbHorizontalAlignment.SelectedIndex = 4
                Else
                    Log.Trace.Fail("not supported")
                End If

                ' Same mapping for vertical alignment against the Load list: Top 0, Middle 1
                ' (captioned Center), Bottom 2.
                If tFormat.VerticalAlign = RDCellStyle.eVAlignVal.Top Then
                    cmbVerticalAlignment.SelectedIndex = 0
                ElseIf tFormat.VerticalAlign = RDCellStyle.eVAlignVal.Middle Then
                    cmbVerticalAlignment.SelectedIndex = 1
                ElseIf tFormat.VerticalAlign = RDCellStyle.eVAlignVal.Bottom Then
                    cmbVerticalAlignment.SelectedIndex = 2
                Else
                    Log.Trace.Fail("not supported")
                End If

                ' wrapping
                If tFormat.CellWrapping Then
                    chkCellWrapping.Checked = True
                Else
                    chkCellWrapping.Checked = False
                End If

                ' background color
                pnlCellBackgroundColor.BackColor = tFormat.CellStyle.BackgroundColor
                ' An empty Color means the style has no background of its own, so the label shows
                ' the localized default caption instead of an HTML color string. The panel still
                ' receives the empty color.
                If tFormat.CellStyle.BackgroundColor.IsEmpty Then
                    lblCellBackgroundColorName.Text = RDCommon.GetTextFromBW("310", "Default")
                Else
                    lblCellBackgroundColorName.Text = com.sap.bi.et.common.BExTypeConversions.ColorConversion.ColorToHTMLColor(tFormat.CellStyle.BackgroundColor)
                End If

                ' borders
                Me.ResetBorders(RDReportCommon.eBorderOrientation.Top, Me.cmbBorderStyleTop, Me.cmbBorderWidthTop, Me.pnlBorderVisualizationTop, Me.btnBorderVisibilityTop, Me.pnlBorderColorTop, Me.txtBorderColorTopName, Me.cmbBorderPaddingTop, tFormat.CellStyle.BorderStyleTop, tFormat.CellStyle.BorderWidthTop, tFormat.CellStyle.BorderColorTop, tFormat.CellStyle.PaddingTop)
                ' Top above and the three sides below pass through ResetBorders in the same way,
                ' with left and right reading the style's Lead and Trail values. All four must be
                ' filled before SetBorderAllProperties runs, because it compares the per-side
                ' controls.
                Me.ResetBorders(RDReportCommon.eBorderOrientation.Bottom, Me.cmbBorderStyleBottom, Me.cmbBorderWidthBottom, Me.pnlBorderVisualizationBottom, Me.btnBorderVisibilityBottom, Me.pnlBorderColorBottom, Me.txtBorderColorBottomName, Me.cmbBorderPaddingBottom, tFormat.CellStyle.BorderStyleBottom, tFormat.CellStyle.BorderWidthBottom, tFormat.CellStyle.BorderColorBottom, tFormat.CellStyle.PaddingBottom)
                Me.ResetBorders(RDReportCommon.eBorderOrientation.Left, Me.cmbBorderStyleLeft, Me.cmbBorderWidthLeft, Me.pnlBorderVisualizationLeft, Me.btnBorderVisibilityLeft, Me.pnlBorderColorLeft, Me.txtBorderColorLeftName, Me.cmbBorderPaddingLeft, tFormat.CellStyle.BorderStyleLead, tFormat.CellStyle.BorderWidthLead, tFormat.CellStyle.BorderColorLead, tFormat.CellStyle.PaddingLead)
                Me.ResetBorders(RDReportCommon.eBorderOrientation.Right, Me.cmbBorderStyleRight, Me.cmbBorderWidthRight, Me.pnlBorderVisualizationRight, Me.btnBorderVisibilityRight, Me.pnlBorderColorRight, Me.txtBorderColorRightName, Me.cmbBorderPaddingRight, tFormat.CellStyle.BorderStyleTrail, tFormat.CellStyle.BorderWidthTrail, tFormat.CellStyle.BorderColorTrail, tFormat.CellStyle.PaddingTrail)

                ' Padding
                Me.cmbPaddingSelectTop.Text = tFormat.CellStyle.PaddingTop.ToString
                ' These combos get the padding as plain text, so a value missing from the list,
                ' such as 17, still shows.
                Me.cmbPaddingSelectBottom.Text = tFormat.CellStyle.PaddingBottom.ToString
                Me.cmbPaddingSelectLeft.Text = tFormat.CellStyle.PaddingLead.ToString
                Me.cmbPaddingSelectRight.Text = tFormat.CellStyle.PaddingTrail.ToString

                ' border settings
                Me.SetBorderAllProperties()

                ' preview
                Log.Trace.Assert(Me.Format.OwnerElement IsNot Nothing, "No information provided")

                ' With this flag True, the preview box is always 280 by 60, whatever the owner
                ' element is.
                Dim tIsFixedPreviewSize As Boolean = True

                ' set width and settings (for now fixed values)
                If tIsFixedPreviewSize Then
                    Me.pnlPreviewOuter.Width = 280
                    Me.cmbPreviewWidth.Text = "280"
                ElseIf TypeOf Me.Format.OwnerElement Is RDCell Or TypeOf Me.Format.OwnerElement Is RDColumn Then
                    Me.pnlPreviewOuter.Width = Me.Format.OwnerElement.Width
                    Me.cmbPreviewWidth.Text = Me.Format.OwnerElement.Width.ToString
                Else
                    Me.pnlPreviewOuter.Width = 130
                    Me.cmbPreviewWidth.Text = "130"
                End If
                ' Centers the box in pnlPreviewContent. The division gives a Double that CType
                ' rounds to even. A content width of 401 gives (401 - 280) / 2 = 60.5 and Left 60,
                ' while 403 gives 61.5 and Left 62.
                Me.pnlPreviewOuter.Left = CType((Me.pnlPreviewContent.Width - Me.pnlPreviewOuter.Width) / 2, Integer)

                ' set height and settings (for now fixed values)
                If tIsFixedPreviewSize Then
                    Me.pnlPreviewOuter.Height = 60
                    Me.cmbPreviewHeight.Text = "60"
                ElseIf TypeOf Me.Format.OwnerElement Is RDCell Or TypeOf Me.Format.OwnerElement Is RDRow Then
                    Me.pnlPreviewOuter.Height = Me.Format.OwnerElement.Height
                    Me.cmbPreviewHeight.Text = Me.Format.OwnerElement.Height.ToString
                Else
                    Me.pnlPreviewOuter.Height = 18
                    Me.cmbPreviewHeight.Text = "18"
                End If
                ' Vertical centering works the same way: a content height of 100 puts the 60-pixel
                ' box at Top 20.
                Me.pnlPreviewOuter.Top = CType((Me.pnlPreviewContent.Height - Me.pnlPreviewOuter.Height) / 2, Integer)

                ' After the text box gets the format's text, the preview's DisplayString is
                ' cleared, replacing the sample string set in Load.
                Me.txtPreviewText.Text = Me.Format.Text

                ' render main preview area
                Me.pnlPreview.DisplayString = ""

            Else
                ' Both tabs are removed only on this path; the text tab is handled separately
                ' above.
                Me.tabPage.TabPages.Remove(Me.tabCell)
                Me.tabPage.TabPages.Remove(Me.tabBorderSelect)
            End If

            ' for inner borders always show UI for cell style
            If Me.Format.OwnerElement.HasHorizontalInternalBorders OrElse Me.Format.OwnerElement.HasVerticalInternalBorders Then
                ' A fresh style is created on every reset, so any earlier InternalBordersStyle
                ' object is replaced. This runs when either kind of internal border exists.
                Me.mBorderCellStyle = New RDCellStyle(False, RDbFormat.eStyleContext.Custom, "")
            End If

            ' inner borders
            If Me.Format.OwnerElement.HasHorizontalInternalBorders AndAlso Me.Format.OwnerElement.HasVerticalInternalBorders Then
                ' The center apply panel shows only when the owner has both horizontal and
                ' vertical internal borders. OwnerElement is used here outside the cell-style
                ' branch, so a format without an owner throws. The Catch then logs it and skips
                ' the remaining visibility settings and the preview render.
                Me.pnlBorderApplyCenter.Visible = True
            Else
                Me.pnlBorderApplyCenter.Visible = False
            End If

            ' - horizontal
            If Me.Format.OwnerElement.HasHorizontalInternalBorders Then
                ' The apply panel, both corner panels and the visibility toggle for horizontal
                ' internal borders show together. The visualization panel starts hidden in both
                ' branches.
                Me.pnlBorderApplyHorizontal.Visible = True
                Me.pnlBorderVisualizationHorizontal.Visible = False
                Me.pnlCornerHorLeft.Visible = True
                Me.pnlCornerHorRight.Visible = True
                Me.btnBorderVisibilityHorizontal.Visible = True
            Else
                Me.pnlBorderApplyHorizontal.Visible = False
                Me.pnlBorderVisualizationHorizontal.Visible = False
                Me.pnlCornerHorLeft.Visible = False
                Me.pnlCornerHorRight.Visible = False
                Me.btnBorderVisibilityHorizontal.Visible = False
            End If
            ' - vertical
            If Me.Format.OwnerElement.HasVerticalInternalBorders Then
                ' Vertical internal borders follow the same pattern, using the top and bottom
                ' corner panels.
                Me.pnlBorderApplyVertical.Visible = True
                Me.pnlBorderVisualizationVertical.Visible = False
                Me.pnlCornerVerTop.Visible = True
                Me.pnlCornerVerBottom.Visible = True
                Me.btnBorderVisibilityVertical.Visible = True
            Else
                Me.pnlBorderApplyVertical.Visible = False
                Me.pnlBorderVisualizationVertical.Visible = False
                Me.pnlCornerVerTop.Visible = False
                Me.pnlCornerVerBottom.Visible = False
                Me.btnBorderVisibilityVertical.Visible = False
            End If

            ' Rendering comes last so the preview sees every value set above. Border and padding
            ' restriction is switched off before rendering.
            Me.pnlPreview.RestrictBordersAndPadding = False
            Me.pnlPreview.RenderContent()

        Catch ex As Exception
            ' Failures are only logged. Controls set before the failure keep their new values, and
            ' later ones keep their old ones.
            Log.Debug.Exception(ex)
        End Try
        Me.mInitializing = False
    End Sub

    ''' <summary>
    ''' Copies font family, size, style, weight, colors and wrapping from Me.Format into the text
    ''' tab. ResetUI calls it while mInitializing is already True.
    ''' </summary>
    Private Sub ResetUI_Text()
        Try
            ' Saving the caller's value means a call from ResetUI leaves the flag True on return.
            ' A direct call ends with whatever value the flag held before.
            Dim tInitializing As Boolean = Me.mInitializing
            Me.mInitializing = True
            Me.tabText.Visible = True

            Me.txtTextFamily.Text = Me.Format.FontFamily
            Me.lstTextFamily.SelectedItem = Me.txtTextFamily.Text
            Me.txtTextSize.Text = Me.Format.FontSize.ToString
            Me.lstTextSize.SelectedItem = Me.txtTextSize.Text
            ' Italic and bold toggles come from the separate style and weight values. An
            ' unexpected value logs a trace failure and leaves that toggle unchanged.
            If Me.Format.FontStyle = RDTextStyle.eFontStyle.Normal Then
                Me.btnTextItalic.Checked = False
            ElseIf Me.Format.FontStyle = RDTextStyle.eFontStyle.Italic Then
                Me.btnTextItalic.Checked = True
            Else
                Log.Trace.Fail("wrong style")
            End If
            If Me.Format.FontWeight = RDTextStyle.eFontWeight.Normal Then
                Me.btnTextBold.Checked = False
            ElseIf Me.Format.FontWeight = RDTextStyle.eFontWeight.Bold Then
                Me.btnTextBold.Checked = True
            Else
                Log.Trace.Fail("wrong weight")
            End If
            ' The underline button is hidden on every reset.
            Me.btnTextUnderline.Visible = False

            ' Style and weight combine into one index matching the Load order Regular, Bold,
            ' Italic, Bold Italic. For example, Italic with Bold selects 3.
            If (Me.Format.FontStyle = RDTextStyle.eFontStyle.Normal AndAlso Me.Format.FontWeight = RDTextStyle.eFontWeight.Normal) Then
                Me.lstTextStyle.SelectedIndex = 0
            ElseIf (Me.Format.FontStyle = RDTextStyle.eFontStyle.Normal AndAlso Me.Format.FontWeight = RDTextStyle.eFontWeight.Bold) Then
                Me.lstTextStyle.SelectedIndex = 1
            ElseIf (Me.Format.FontStyle = RDTextStyle.eFontStyle.Italic AndAlso Me.Format.FontWeight = RDTextStyle.eFontWeight.Normal) Then
                Me.lstTextStyle.SelectedIndex = 2
            ElseIf (Me.Format.FontStyle = RDTextStyle.eFontStyle.Italic AndAlso Me.Format.FontWeight = RDTextStyle.eFontWeight.Bold) Then
                Me.lstTextStyle.SelectedIndex = 3
            Else
                Log.Trace.Fail("not supported")
            End If
            ' Copies the caption of the chosen entry into the text box, so lstTextStyle must
            ' already hold the four entries added in Load.
            Me.txtTextStyle.Text = Me.lstTextStyle.SelectedItem.ToString

            Me.pnlFontForegroundColor.BackColor = Me.Format.TextStyle.TextColor
            ' Empty text colors show the localized default caption instead of an HTML color, as
            ' the cell background does in ResetUI.
            If Me.Format.TextStyle.TextColor.IsEmpty Then
                Me.lblFontForegroundColorName.Text = RDCommon.GetTextFromBW("310", "Default")
            Else
                Me.lblFontForegroundColorName.Text = com.sap.bi.et.common.BExTypeConversions.ColorConversion.ColorToHTMLColor(Me.Format.TextStyle.TextColor)
            End If
            Me.pnlFontBackgroundColor.BackColor = Me.Format.TextStyle.BackgroundColor
            If Me.Format.TextStyle.BackgroundColor.IsEmpty Then
                Me.lblFontBackgroundColorName.Text = RDCommon.GetTextFromBW("310", "Default")
            Else
                Me.lblFontBackgroundColorName.Text = com.sap.bi.et.common.BExTypeConversions.ColorConversion.ColorToHTMLColor(Me.Format.TextStyle.BackgroundColor)
            End If

            If Me.Format.TextWrapping Then
                Me.chkTextWrapping.Checked = True
            Else
                Me.chkTextWrapping.Checked = False
            End If
            ' The flag is restored at the end of the Try. When an exception is logged instead, it
            ' keeps the True set above.
            Me.mInitializing = tInitializing
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Derives the combined All and Select border controls from the four per-side controls that
    ''' ResetBorders filled. A value shared by all sides is copied; differing values fall back to a
    ''' fixed choice or to blank. The early return leaves all of these controls untouched.
    ''' </summary>
    Private Sub SetBorderAllProperties()
        If Me.mChangingPropertiesAll Then ' we do not want InitializeUI to take over all values
            Return
        End If
        ' Puts back the caller's mInitializing value at the end, so a caller that raised the
        ' flag still finds it raised once this returns.
        Dim tInitializing As Boolean = Me.mInitializing
        Me.mInitializing = True
        Try

            ' set Border Style Select, if NOT selected StyleTop equals Style....
            If (Me.cmbBorderStyleTop.SelectedIndex = Me.cmbBorderStyleBottom.SelectedIndex) AndAlso (Me.cmbBorderStyleTop.SelectedIndex = Me.cmbBorderStyleLeft.SelectedIndex) AndAlso (Me.cmbBorderStyleTop.SelectedIndex = Me.cmbBorderStyleRight.SelectedIndex) Then
                ' All four sides share one style index here. Index 0 (None) is still shown as
                ' index 1 in the All and Select combos. For example, all sides at 2 gives 2 and
                ' all sides at 0 gives 1, while top 1 with bottom 3 goes to the Else and also
                ' gives 1.
                If (Me.cmbBorderStyleTop.SelectedIndex = 0) Then
                    Me.cmbBorderStyleAll.SelectedIndex = 1
                    Me.cmbBorderStyleSelect.SelectedIndex = 1
                Else
                    Me.cmbBorderStyleAll.SelectedIndex = Me.cmbBorderStyleTop.SelectedIndex
                    Me.cmbBorderStyleSelect.SelectedIndex = Me.cmbBorderStyleTop.SelectedIndex
                End If
            Else
                Me.cmbBorderStyleAll.SelectedIndex = 1
                Me.cmbBorderStyleSelect.SelectedIndex = 1
            End If

            ' set Border Color Select. If NOT selected, StyleTop equals Style....
            If Me.pnlBorderColorTop.BackColor.ToString = Me.pnlBorderColorBottom.BackColor.ToString Then
                ' Colors are compared by their ToString text, which includes the name of a named
                ' color. So Color.Red and Color.FromArgb(255, 0, 0) count as different even though
                ' their ARGB values are equal.
                If Me.pnlBorderColorTop.BackColor.ToString = Me.pnlBorderColorLeft.BackColor.ToString Then
                    If Me.pnlBorderColorTop.BackColor.ToString = Me.pnlBorderColorRight.BackColor.ToString Then
                        ' Only when all four sides match do All and Select get the top color and
                        ' name. The GoTo then skips the black default.
                        Me.pnlBorderColorAll.BackColor = Me.pnlBorderColorTop.BackColor
                        Me.txtBorderColorAllName.Text = Me.txtBorderColorTopName.Text
                        Me.pnlBorderColorSelect.BackColor = Me.pnlBorderColorTop.BackColor
                        Me.mPnlBorderColorSelectBackColorEmpty = False
                        Me.txtBorderColorSelect.Text = Me.txtBorderColorTopName.Text
                        GoTo ExitMethod
                    End If
                End If
            End If
            ' With differing colors, Select shows black and its HTML name, while the All panel and
            ' its name keep whatever they held before.
            Me.pnlBorderColorSelect.BackColor = System.Drawing.Color.Black
            Me.mPnlBorderColorSelectBackColorEmpty = False
            Me.txtBorderColorSelect.Text = com.sap.bi.et.common.BExTypeConversions.ColorConversion.ColorToHTMLColor(System.Drawing.Color.Black)
ExitMethod:

            ' set Border Width
            If Me.cmbBorderWidthTop.Text = Me.cmbBorderWidthBottom.Text Then
                ' Widths are compared as combo text. When all four are equal, the text is copied
                ' to All and Select; for example, "2" on every side gives "2". Any difference
                ' blanks both.
                If Me.cmbBorderWidthTop.Text = Me.cmbBorderWidthLeft.Text Then
                    If Me.cmbBorderWidthTop.Text = Me.cmbBorderWidthRight.Text Then
                        Me.cmbBorderWidthAll.Text = Me.cmbBorderWidthTop.Text
                        Me.cmbBorderWidthSelect.Text = Me.cmbBorderWidthTop.Text
                        GoTo Width_OK
                    End If
                End If
            End If
            Me.cmbBorderWidthAll.Text = ""
            Me.cmbBorderWidthSelect.Text = ""
Width_OK:

            ' set Border Padding
            If Me.cmbBorderPaddingTop.Text = Me.cmbBorderPaddingBottom.Text Then
                ' Padding updates only cmbBorderPaddingAll. Exit Try jumps past the blanking line
                ' to the flag restore after End Try.
                If Me.cmbBorderPaddingTop.Text = Me.cmbBorderPaddingLeft.Text Then
                    If Me.cmbBorderPaddingTop.Text = Me.cmbBorderPaddingRight.Text Then
                        Me.cmbBorderPaddingAll.Text = Me.cmbBorderPaddingTop.Text
                        Exit Try
                    End If
                End If
            End If
            Me.cmbBorderPaddingAll.Text = ""

        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
        Me.mInitializing = tInitializing
    End Sub

    ''' <summary>
    ''' Shows one border side: style index and visibility, width, color with its HTML name, padding,
    ''' and the size of that side's visualization panel. The side's mSettingsAlreadyApplied flag is
    ''' set last, so an exception in an earlier step leaves it unset.
    ''' </summary>
    Private Sub ResetBorders(ByVal iOrientation As RDReportCommon.eBorderOrientation, ByVal icmbBorderStyle As System.Windows.Forms.ComboBox, ByVal icmbBorderWidth As System.Windows.Forms.ComboBox, ByVal pnlBorderVisualization As System.Windows.Forms.Panel, ByVal btnBorderVisibility As System.Windows.Forms.CheckBox, ByVal ipnlBorderColor As System.Windows.Forms.Panel, ByVal txtBorderColorName As System.Windows.Forms.TextBox, ByVal icmbBorderPadding As System.Windows.Forms.ComboBox, ByVal iBorderStyle As RDCellStyle.eBorderStyle, ByVal iBorderWidth As Integer, ByVal iBorderColor As Color, ByVal iPadding As Integer)
        Try
            ' Index order is None 0, Solid 1, Dashed 2, Dotted 3. Only None hides the
            ' visualization panel and unchecks the visibility box. An unknown style logs a trace
            ' failure and leaves these three controls as they were.
            Select Case iBorderStyle
                Case RDCellStyle.eBorderStyle.None
                    icmbBorderStyle.SelectedIndex = 0
                    pnlBorderVisualization.Visible = False
                    btnBorderVisibility.Checked = False
                Case RDCellStyle.eBorderStyle.Solid
                    icmbBorderStyle.SelectedIndex = 1
                    pnlBorderVisualization.Visible = True
                    btnBorderVisibility.Checked = True
                Case RDCellStyle.eBorderStyle.Dashed
                    icmbBorderStyle.SelectedIndex = 2
                    pnlBorderVisualization.Visible = True
                    btnBorderVisibility.Checked = True
                Case RDCellStyle.eBorderStyle.Dotted
                    icmbBorderStyle.SelectedIndex = 3
                    pnlBorderVisualization.Visible = True
                    btnBorderVisibility.Checked = True
                Case Else
                    Log.Trace.Fail("not supported")
            End Select

            ' A listed value is selected as an item; any other is typed in as text. Width 17,
            ' which falls between 16 and 18 in the list, therefore appears as the text "17".
            If icmbBorderWidth.Items.Contains(iBorderWidth.ToString) Then
                icmbBorderWidth.SelectedItem = iBorderWidth.ToString
            Else
                icmbBorderWidth.Text = iBorderWidth.ToString
            End If

            ipnlBorderColor.BackColor = iBorderColor
            ' ColorToHTMLColor is applied to every color here, including an empty one, unlike the
            ' cell and text labels, which use the default caption.
            txtBorderColorName.Text = com.sap.bi.et.common.BExTypeConversions.ColorConversion.ColorToHTMLColor(iBorderColor)

            ' Padding follows the same item-or-text rule as width.
            If icmbBorderPadding.Items.Contains(iPadding.ToString) Then
                icmbBorderPadding.SelectedItem = iPadding.ToString
            Else
                icmbBorderPadding.Text = iPadding.ToString
            End If

            ' adapt visualization panel settings
            pnlBorderVisualization.BackColor = iBorderColor

            ' Panel thickness is read from Me.Format.CellStyle rather than from iBorderWidth. For
            ' the calls in ResetUI, both carry the same value.
            Select Case iOrientation
                Case RDReportCommon.eBorderOrientation.Top
                    pnlBorderVisualization.Height = Me.Format.CellStyle.BorderWidthTop
                    mSettingsAlreadyAppliedTop = True
                Case RDReportCommon.eBorderOrientation.Bottom
                    pnlBorderVisualization.Height = Me.Format.CellStyle.BorderWidthBottom
                    ' The bottom panel is shifted up by its own thickness. Width 2 gives Top (95 -
                    ' 2) + 1 = 94, and width 4 gives 92.
                    pnlBorderVisualization.Top = (95 - Me.Format.CellStyle.BorderWidthBottom) + 1
                    mSettingsAlreadyAppliedBottom = True
                Case RDReportCommon.eBorderOrientation.Left
                    pnlBorderVisualization.Width = Me.Format.CellStyle.BorderWidthLead
                    mSettingsAlreadyAppliedLeft = True
                Case RDReportCommon.eBorderOrientation.Right
                    pnlBorderVisualization.Width = Me.Format.CellStyle.BorderWidthTrail
                    ' The right panel is shifted left by its thickness in the same way. Width 3
                    ' gives Left (150 - 3) + 1 = 148.
                    pnlBorderVisualization.Left = (150 - Me.Format.CellStyle.BorderWidthTrail) + 1
                    mSettingsAlreadyAppliedRight = True
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

#End Region ' private Methods

#Region "event Methods"

    ''' <summary>
    ''' Load handler: sets localized captions with English fallbacks, fills every list, then calls
    ''' ResetUI. Lists come first because ResetUI sets SelectedIndex by position, and an index
    ''' beyond an empty combo's items throws ArgumentOutOfRangeException, which would end in the
    ''' Catch.
    ''' </summary>
    Private Sub RDbFormatDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' load texts
            ' - tabs + titles + textonly
            Me.tabText.Text = RDCommon.GetTextFromBW("331", "Text") 'TABTeXT"Text"
            Me.grpAlignment.Text = RDCommon.GetTextFromBW("465", "Alignment") 'ALIGNMENT"Alignment"
            Me.grpCellColor.Text = RDCommon.GetTextFromBW("466", "Color") 'CELL_COLOR"Color"
            Me.grpCellAdditional.Text = RDCommon.GetTextFromBW("464", "Others") 'CELL_ADDITIONAL"Others"
            ' cell content
            Me.lblHorizontalAlignment.Text = RDCommon.GetTextFromBW("364", "Horizontal") 'CHORDER"Horizontal"
            Me.lblVerticalAlignment.Text = RDCommon.GetTextFromBW("365", "Vertical") 'CVORDER"Vertical"
            ' cell color
            Me.lblCellBackgroundColor.Text = RDCommon.GetTextFromBW("360", "Background") 'CBACKGROUND"Background"
            Me.chkCellWrapping.Text = RDCommon.GetTextFromBW("369", "Field Wrapping") 'CWRAPPING"Field Wrapping"
            ' tab cell
            Me.tabCell.Text = RDCommon.GetTextFromBW("018", "Cell") 'CLAYOUTTITLE"Cell"
            ' texts
            Me.grpTextFont.Text = RDCommon.GetTextFromBW("331", "Font") 'FONT"Font"
            Me.grpTextColor.Text = RDCommon.GetTextFromBW("466", "Color") 'TEXT_COLOR"Color"
            Me.grpTextAdditional.Text = RDCommon.GetTextFromBW("464", "Others") 'TEXT_ADDITIONAL"Others"
            Me.lblTextFamily.Text = RDCommon.GetTextFromBW("461", "Font") 'CTFONT"Font"
            Me.lblTextStyle.Text = RDCommon.GetTextFromBW("463", "Font Style") 'TEXT_STYLE"Font Style"
            Me.lblTextSize.Text = RDCommon.GetTextFromBW("462", "Size") 'CTSIZE"Size"
            Me.lblFontForegroundColor.Text = RDCommon.GetTextFromBW("362", "Text Color") 'CTFOREGROUND"Text Color"
            Me.lblFontBackgroundColor.Text = RDCommon.GetTextFromBW("378", "Background Color") 'CTBACKGROUND"Background Color"
            Me.chkTextWrapping.Text = RDCommon.GetTextFromBW("368", "Word Wrapping") 'CTWRAPPING"Word Wrapping"
            ' border
            Me.tabBorder.Text = RDCommon.GetTextFromBW("344", "Border") 'BORDERLAYOUTTITLE"Border"
            Me.grpBorderSelect.Text = RDCommon.GetTextFromBW("379", "Line") 'SELECT"Line"
            Me.grpPadding.Text = RDCommon.GetTextFromBW("460", "Cell Padding") 'PADDING"Cell Padding"
            Me.lblBorderStyleSelect.Text = RDCommon.GetTextFromBW("467", "Style") 'STYLE"Style"
            Me.lblBorderWidthSelect.Text = RDCommon.GetTextFromBW("405", "Width") 'WIDTH"Width"
            Me.lblBorderColorSelect.Text = RDCommon.GetTextFromBW("466", "Color") 'TEXT_COLOR"Color"
            Me.lblPaddingSelectTop.Text = RDCommon.GetTextFromBW("449", "Top") 'PADTOP"Top"
            Me.lblPaddingSelectBottom.Text = RDCommon.GetTextFromBW("450", "Bottom") 'PADBOTTOM"Bottom"
            Me.lblPaddingSelectLeft.Text = RDCommon.GetTextFromBW("447", "Left") 'PADLEFT"Left"
            Me.lblPaddingSelectRight.Text = RDCommon.GetTextFromBW("448", "Right") 'PADRIGHT"Right"
            ' preview
            Me.grpPreview.Text = RDCommon.GetTextFromBW("453", "Preview") '"SAMPLE":
            ' The preview is display only: no mouse-over highlight, no drag and drop, and a sample
            ' string that ResetUI clears again when the format has a cell style.
            Me.pnlPreview.HighlightOnMouseOver = False
            Me.pnlPreview.DragAndDropEnabled = False
            Me.pnlPreview.DisplayString = RDCommon.GetTextFromBW("454", "AaBbCcYyZz") 'PREVIEWSTRING"AaBbCcYyZz"
            Me.lblTextNotEditable.Text = RDCommon.GetMessageFromBW("455", "Text format cannot be set because there are no Textfields in this selection.") '"CANNOT_CHANGE_TEXTFORMAT": ECHARTS
            ' load listboxes
            Me.lstTextFamily.Items.Clear()
            ' The font list holds the installed font family names; ResetUI_Text selects
            ' Format.FontFamily among them by name.
            Dim tTypeFaces() As System.Drawing.FontFamily = System.Drawing.FontFamily.Families
            For Each tTypeFace As System.Drawing.FontFamily In tTypeFaces
                Me.lstTextFamily.Items.Add(tTypeFace.Name)
            Next tTypeFace
            Me.lstTextStyle.Items.Clear()
            ' ResetUI_Text's indexes 0 to 3 assume the order Regular, Bold, Italic, Bold Italic.
            ' The last entry joins two captions with a space.
            Me.lstTextStyle.Items.AddRange(New Object() {RDCommon.GetTextFromBW("310", "Regular"), RDCommon.GetTextFromBW("333", "Bold"), RDCommon.GetTextFromBW("334", "Italic"), RDCommon.GetTextFromBW("333", "Bold") & " " & RDCommon.GetTextFromBW("334", "Italic")})
            Me.lstTextSize.Items.Clear()
            ' Font sizes offered. ResetUI_Text selects a size by its text, so it must match one of
            ' these strings to be selected.
            Me.lstTextSize.Items.AddRange(New Object() {"6", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "28", "36", "48", "72"})

            ' alignment Combos
            Me.cmbHorizontalAlignment.Items.Clear()
            ' Item order here fixes the indexes ResetUI assigns for horizontal and vertical
            ' alignment.
            Me.cmbHorizontalAlignment.Items.AddRange(New Object() {RDCommon.GetTextFromBW("336", "Left"), RDCommon.GetTextFromBW("337", "Center"), RDCommon.GetTextFromBW("338", "Right"), RDCommon.GetTextFromBW("366", "Begin Of Line"), RDCommon.GetTextFromBW("367", "End Of Line")})
            Me.cmbVerticalAlignment.Items.Clear()
            Me.cmbVerticalAlignment.Items.AddRange(New Object() {RDCommon.GetTextFromBW("339", "Top"), RDCommon.GetTextFromBW("340", "Center"), RDCommon.GetTextFromBW("341", "Bottom")})

            ' borderstyles etc.
            Me.LoadBorderStyles()
            ' These fill the border style, width, padding and preview-size combos that ResetUI and
            ' ResetBorders read afterwards.
            Me.LoadBorderWidth()
            Me.LoadPaddings()
            Me.LoadPreviewArea()

            ' reset UI
            If Me.mFormat IsNot Nothing Then
                ' ResetUI runs here only when a format was assigned before Load.
                Me.ResetUI()
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The preview width and height combos share one list of 25 values: 0 to 16 in steps of one,
    ''' then 18, 20, 22, 24, 28, 36, 48 and 72. New String(24) has upper bound 24, so the bound and
    ''' the 25 literals must agree or the declaration does not compile.
    ''' </summary>
    Private Sub LoadPreviewArea()
        ' load list

        Dim tList() As String = New String(24) {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "18", "20", "22", "24", "28", "36", "48", "72"}

        Me.cmbPreviewWidth.Items.Clear()
        Me.cmbPreviewWidth.Items.AddRange(tList)
        Me.cmbPreviewHeight.Items.Clear()
        Me.cmbPreviewHeight.Items.AddRange(tList)
    End Sub

    ''' <summary>
    ''' The same 25-value list goes to the All and per-side border padding combos and to the four
    ''' padding select combos. ResetBorders checks the per-side combos for a listed value and
    ''' otherwise sets the text.
    ''' </summary>
    Private Sub LoadPaddings()
        ' load list
        Dim tList() As String = New String(24) {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "18", "20", "22", "24", "28", "36", "48", "72"}
        Me.cmbBorderPaddingAll.Items.Clear()
        Me.cmbBorderPaddingAll.Items.AddRange(tList)
        Me.cmbBorderPaddingTop.Items.Clear()
        Me.cmbBorderPaddingTop.Items.AddRange(tList)
        Me.cmbBorderPaddingBottom.Items.Clear()
        Me.cmbBorderPaddingBottom.Items.AddRange(tList)
        Me.cmbBorderPaddingLeft.Items.Clear()
        Me.cmbBorderPaddingLeft.Items.AddRange(tList)
        Me.cmbBorderPaddingRight.Items.Clear()
        Me.cmbBorderPaddingRight.Items.AddRange(tList)
        Me.cmbPaddingSelectTop.Items.Clear()
        Me.cmbPaddingSelectTop.Items.AddRange(tList)
        Me.cmbPaddingSelectBottom.Items.Clear()
        Me.cmbPaddingSelectBottom.Items.AddRange(tList)
        Me.cmbPaddingSelectLeft.Items.Clear()
        Me.cmbPaddingSelectLeft.Items.AddRange(tList)
        Me.cmbPaddingSelectRight.Items.Clear()
        Me.cmbPaddingSelectRight.Items.AddRange(tList)
    End Sub

    ''' <summary>
    ''' Width combos for All, the four sides and Select get the same list. ResetBorders checks the
    ''' side combos with Items.Contains, so a width outside the list, such as 30, shows as text.
    ''' </summary>
    Private Sub LoadBorderWidth()
        ' load list

        Dim tList() As String = New String(24) {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "18", "20", "22", "24", "28", "36", "48", "72"}
        Me.cmbBorderWidthAll.Items.Clear()
        Me.cmbBorderWidthAll.Items.AddRange(tList)
        Me.cmbBorderWidthTop.Items.Clear()
        Me.cmbBorderWidthTop.Items.AddRange(tList)
        Me.cmbBorderWidthBottom.Items.Clear()
        Me.cmbBorderWidthBottom.Items.AddRange(tList)
        Me.cmbBorderWidthLeft.Items.Clear()
        Me.cmbBorderWidthLeft.Items.AddRange(tList)
        Me.cmbBorderWidthRight.Items.Clear()
        Me.cmbBorderWidthRight.Items.AddRange(tList)
        Me.cmbBorderWidthSelect.Items.Clear()
        Me.cmbBorderWidthSelect.Items.AddRange(tList)
    End Sub

#End Region ' event Methods

#End Region ' Methods


End Class 'RDbFormatDialog 
