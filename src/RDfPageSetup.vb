' Drives a Windows Forms page setup dialog that edits paper size, orientation, margins and display
' unit, and writes the result back to the report. InitDlg loads a page setup, whose sizes are held
' in pixels, and converts them into that setup's own unit for display. Every value-changed handler
' shares the pValueUpdate flag: code that sets control values programmatically raises it so the
' other handlers return at once instead of cascading. On Apply or OK, the shown values are
' converted back to pixels and compared with the last applied setup. Only when something differs
' and the margins fit the page is a new setup stored and the page and grid redrawn.
Option Explicit On 

Imports com.sap.bi.et.common.appl

#Region "RDfPageSetup Klasse"

Public Class RDfPageSetup

    ''' <summary>
    ''' Unlimited page size value, even if it is to big for a real printer :-)
    ''' </summary>
    ''' <remarks>
    ''' Value is a bit lower than maximum value of enigeneering unit point.
    ''' Since report is restricted to over 160 meters, I think it is save.
    ''' </remarks>
    Const cUnlimitedPagesize As Integer = 32100

    ''' <summary>
    ''' Flag ,um eine Rekursion zu verhindern
    ''' </summary>
    Private pValueUpdate As Boolean = False

    ''' <summary>
    ''' Has the page setup be changed?
    ''' </summary>
    Private pPageSetupChanged As Boolean = False

    ''' <summary>
    ''' Old values of page setup
    ''' </summary>
    Private pOldPageSetup As RDReportCommon.RDPageSetup

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()
    End Sub

#Region "Properties and fields"

    ''' <summary>
    ''' Page orientation setting
    ''' </summary>
    ''' <remarks>True: Portrait, False: landscape</remarks>
    Private mPageIsPortrait As Boolean = True

    ''' <summary>
    ''' Current selected unit on form for presentation
    ''' </summary>
    Private mCurrentUnit As RDReportCommon.eUnit

    ''' <summary>
    ''' Units per inch for each display unit, so one unit converts to another by dividing by the
    ''' source ratio and multiplying by the target ratio (see GetRatio).
    ''' </summary>
    Private Shared mRatio_Inch As Double = 1
    Private Shared mRatio_Cm As Double = 2.54
    Private Shared mRatio_Points As Double = 72
    Private Shared mRatio_Pixel As Double = 96

#End Region

#Region "Methods"

    ''' <summary>
    ''' Initialize dialog box
    ''' </summary>
    ''' <param name="iPageSetup">current page setup</param>
    Public Sub InitDlg(ByVal iPageSetup As RDReportCommon.RDPageSetup)
        ' Raised for the whole load so control events fired while filling the form do not clamp,
        ' convert or reselect anything.
        pValueUpdate = True

        ' Kept as the baseline that PageSetupChanged compares against; ApplyChanges replaces it
        ' after each successful apply.
        pOldPageSetup = iPageSetup

        Me.Text = RDCommon.GetTextFromBW("440", "Page Setup", "", "", "", "")
        Me.grpOrientation.Text = RDCommon.GetTextFromBW("441", "Orientation", "", "", "", "")
        Me.lblPortrait.Text = RDCommon.GetTextFromBW("442", "Portrait", "", "", "", "")
        lblPortrait.AccessibleName = RDCommon.GetTextFromBW("442", "Portrait", "", "", "", "")
        lblPortrait.AccessibleDescription = RDCommon.GetTextFromBW("442", "Portrait", "", "", "", "")
        Me.lblLandscape.Text = RDCommon.GetTextFromBW("443", "Landscape", "", "", "", "")
        cbLandscape.AccessibleName = RDCommon.GetTextFromBW("443", "Landscape", "", "", "", "")
        cbLandscape.AccessibleDescription = RDCommon.GetTextFromBW("443", "Landscape", "", "", "", "")
        Me.grpUnit.Text = RDCommon.GetTextFromBW("468", "Unit", "", "", "", "")
        Me.lblUnit.Text = RDCommon.GetTextFromBW("444", "Unit", "", "", "", "")
        Me.grpPaperSize.Text = RDCommon.GetTextFromBW("445", "Paper Size", "", "", "", "")
        Me.lblWidth.Text = RDCommon.GetTextFromBW("405", "Width", "", "", "", "")
        Me.lblHeight.Text = RDCommon.GetTextFromBW("406", "Height", "", "", "", "")
        Me.grpMargins.Text = RDCommon.GetTextFromBW("446", "Margins", "", "", "", "")
        Me.lblLeft.Text = RDCommon.GetTextFromBW("447", "Left", "", "", "", "")
        Me.lblRight.Text = RDCommon.GetTextFromBW("448", "Right", "", "", "", "")
        Me.lblTop.Text = RDCommon.GetTextFromBW("449", "Oben", "", "", "", "")
        Me.lblBottom.Text = RDCommon.GetTextFromBW("450", "Bottom", "", "", "", "")
        Me.grpPreview.Text = RDCommon.GetTextFromBW("453", "Preview", "", "", "", "")

        Me.btnOK.Text = RDCommon.GetTextFromBW("469", "OK", "", "", "", "")
        Me.btnCancel.Text = RDCommon.GetTextFromBW("470", "Cancel", "", "", "", "")
        Me.btnApply.Text = RDCommon.GetTextFromBW("471", "Apply", "", "", "", "")

        ' The combo holds RDPageSetup objects, not strings, which lets CheckForDefinedPage and
        ' PageSetupChanged cast SelectedItem and read Width, Height and Name.
        Me.cmbPaperSize.Items.Clear()
        Me.cmbPaperSize.Items.AddRange(New Object() {RDReportCommon.PageDinA4,
                                                RDReportCommon.PageLetter,
                                                RDReportCommon.PageCustom})

        ' The margin group is locked on older backends, but its values are still loaded, compared
        ' and saved like the others.
        If Info.Backend.isMinimumSP10 Then
            grpMargins.Enabled = True
        Else
            grpMargins.Enabled = False
        End If

        ' While pValueUpdate is raised here, the CheckForDefinedPage and ChangeOrientation calls
        ' inside UpdateValues return at once.
        UpdateValues(iPageSetup)

        pValueUpdate = False

        ' Run after the flag is cleared, so the paper size combo is matched against the loaded
        ' dimensions, or set to Custom when no preset matches.
        CheckForDefinedPage()

    End Sub

    ''' <summary>
    ''' Update all values in dialog box according the given page setup
    ''' </summary>
    ''' <param name="iSetup">page setup to use</param>
    Private Sub UpdateValues(ByVal iSetup As RDReportCommon.RDPageSetup)

        ' With this flag set, the unit combo handler only adjusts labels, decimals and limits and
        ' skips conversion, so the raw pixel values below are loaded unchanged.
        mSettingUnitInitial = True
        'set unit to pixel and initialize the selected page
        CurrentUnit = RDReportCommon.eUnit.pixel
        mSettingUnitInitial = False

        '2. set paper size stuff
        With iSetup
            ' Preselects the paper entry by name; CheckForDefinedPage later corrects it from the
            ' actual dimensions.
            Me.cmbPaperSize.SelectedItem = .Name

            ' A zero or negative stored dimension is replaced by 1, which keeps the preview and
            ' the Minimum limits away from a zero size.
            Dim mPageDimension_for_W As Decimal = 1D
            Dim mPageDimension_for_H As Decimal = 1D
            If .Width > 0D Then mPageDimension_for_W = .Width
            If .Height > 0D Then mPageDimension_for_H = .Height

            'own page setup must be transposed first --> see methode SetPageSize 
            If mPageIsPortrait = False Then
                ' When the dialog currently shows landscape, the stored width and height go into
                ' the opposite fields before loading.
                Dim mTemp As Decimal = mPageDimension_for_H
                mPageDimension_for_H = mPageDimension_for_W
                mPageDimension_for_W = mTemp
            End If

            Me.numWidth.Value = mPageDimension_for_W
            Me.numHeight.Value = mPageDimension_for_H

            Me.numLeft.Value = .MarginLeft
            Me.numRight.Value = .MarginRight
            Me.numTop.Value = .MarginTop
            Me.numBottom.Value = .MarginBottom
        End With

        ' Recomputes the orientation from which side is larger; the setup's unit is then applied,
        ' and the unit combo handler converts the pixel values just loaded, e.g. 96 pixels to 2.54
        ' cm.
        ChangeOrientation()

        'set the FROM setup unit at least
        CurrentUnit = iSetup.Unit

        UpdatePreview()

    End Sub

    ''' <summary>
    ''' has page setup be changed
    ''' </summary>
    ''' <returns>true - changed, false - not changed</returns>
    Private Function PageSetupChanged() As Boolean
        ' Each field is checked in turn and the first difference returns True. Sizes are compared
        ' in pixels because that is how ApplyChanges stores them, so a value that rounds to the
        ' same pixel count counts as unchanged.
        With pOldPageSetup
            If .Name <> CType(Me.cmbPaperSize.SelectedItem, RDReportCommon.RDPageSetup).Name Then
                Return True
            End If

            If .Unit <> mCurrentUnit Then
                Return True
            End If

            ' The shown value is converted from the current unit to a whole pixel count first,
            ' e.g. 10 cm becomes about 378 pixels.
            If .Height <> RecalculateValueInPixel(Me.numHeight.Value) Then
                Return True
            End If
            If .Width <> RecalculateValueInPixel(Me.numWidth.Value) Then
                Return True
            End If
            If mPageIsPortrait = True Then
                If .PageOrientation <> RDReportCommon.eOrientation.Portrait Then
                    Return True
                End If
            Else
                If .PageOrientation <> RDReportCommon.eOrientation.Landscape Then
                    Return True
                End If
            End If

            If Not .MarginLeft.Equals(RecalculateValueInPixel(Me.numLeft.Value)) Then
                Return True
            End If
            If Not .MarginRight.Equals(RecalculateValueInPixel(Me.numRight.Value)) Then
                Return True
            End If
            If Not .MarginTop.Equals(RecalculateValueInPixel(Me.numTop.Value)) Then
                Return True
            End If
            If Not .MarginBottom.Equals(RecalculateValueInPixel(Me.numBottom.Value)) Then
                Return True
            End If
        End With

        ' Reached only when name, unit, both dimensions, orientation and all four margins match
        ' the baseline.
        Return False
    End Function

#End Region

#Region " Event handling "

    ''' <summary>
    ''' Any exception from applying is logged and swallowed, so the dialog stays open.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            ApplyChanges()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog closes only if ApplyChanges does not throw.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ApplyChanges()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub ApplyChanges()
        ' With no difference from the baseline, the report is not touched and not marked modified.
        If PageSetupChanged() = True Then

            ' On too-large margins the user has already been warned, and nothing is written.
            If CheckMarginsAndPageSize() = False Then
                Exit Sub
            End If

            RDReportCommon.Report.IsModified = True
            ' A fresh setup is built rather than editing the baseline, so the object shared with
            ' the report is replaced as a whole.
            Dim newSetup As New RDReportCommon.RDPageSetup
            With newSetup
                .Name = CType(Me.cmbPaperSize.SelectedItem, RDReportCommon.RDPageSetup).Name
                .Unit = mCurrentUnit

                ' All sizes are stored in pixels, with Unit recording the unit the user works in;
                ' UpdateValues relies on this when it reloads a setup.
                .Height = RecalculateValueInPixel(Me.numHeight.Value)
                .Width = RecalculateValueInPixel(Me.numWidth.Value)
                If Me.mPageIsPortrait = True Then
                    .PageOrientation = RDReportCommon.eOrientation.Portrait
                Else
                    .PageOrientation = RDReportCommon.eOrientation.Landscape
                End If

                .MarginLeft = RecalculateValueInPixel(Me.numLeft.Value)
                .MarginRight = RecalculateValueInPixel(Me.numRight.Value)
                .MarginTop = RecalculateValueInPixel(Me.numTop.Value)
                .MarginBottom = RecalculateValueInPixel(Me.numBottom.Value)
            End With
            RDReportCommon.Report.PageSetup = newSetup
            ' Becoming the new baseline means an immediate second Apply with no edits finds no
            ' change.
            pOldPageSetup = newSetup

            Dim iv As RDRulerControl.enumScaleMode

            ' The chosen unit also becomes the report's design unit and sets the matching ruler
            ' scale mode for the main document.
            Select Case mCurrentUnit
                Case RDReportCommon.eUnit.inch
                    iv = RDRulerControl.enumScaleMode.em_scale_mode_inch
                    RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.inch
                Case RDReportCommon.eUnit.cm
                    iv = RDRulerControl.enumScaleMode.em_scale_mode_cm
                    RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.cm
                Case RDReportCommon.eUnit.pixel
                    iv = RDRulerControl.enumScaleMode.em_scale_mode_pixel
                    RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.pixel
                Case RDReportCommon.eUnit.points
                    iv = RDRulerControl.enumScaleMode.em_scale_mode_points
                    RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.points
                Case Else
                    Log.Trace.Fail("not supported", "")
            End Select

            ' Assigned after the Select, so any unit not listed above leaves iv at its default
            ' value.
            RDReportCommon.Controller.RDControl.MainDocument.RulerUnit = iv

            ' The page is redrawn first, then the grid, so both reflect the new size and unit.
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Page, Nothing, Nothing)
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Check that margisn are not to big for a page
    ''' </summary>
    ''' <returns>Checking result</returns>
    Private Function CheckMarginsAndPageSize() As Boolean
        ' Works in the shown unit directly; only the differences matter, so no pixel conversion is
        ' needed.
        Dim mPageHeight As Decimal = Me.numHeight.Value
        Dim mPageMarginTop As Decimal = Me.numTop.Value
        Dim mPageMarginBottom As Decimal = Me.numBottom.Value

        Dim mPageWidth As Decimal = Me.numWidth.Value
        Dim mPageMarginLeft As Decimal = Me.numLeft.Value
        Dim mPageMarginRight As Decimal = Me.numRight.Value

        Dim isOK As Boolean = True

        ' Both directions are checked before returning, so the user can see up to two warnings at
        ' once.
        If mPageWidth - mPageMarginLeft - mPageMarginRight < 0 Then
            Message.Warning(RDCommon.GetTextFromBW("927", "Horizontal margins are too big", "", "", "", ""), _
                            RDCommon.GetTextFromBW("930", "Sum of the horizontal margins is bigger than the page width.", "", "", "", ""))
            isOK = False
        End If

        If mPageHeight - mPageMarginTop - mPageMarginBottom < 0 Then

            Message.Warning(RDCommon.GetTextFromBW("928", "Vertical margins are too big", "", "", "", ""), _
                            RDCommon.GetTextFromBW("929", "Sum of the vertical margins is bigger than the page height.", "", "", "", ""))
            isOK = False
        End If

        Return isOK
    End Function

    Private Sub cmbPaperSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPaperSize.SelectedIndexChanged
        ' Set while another method changes the selection programmatically, e.g.
        ' CheckForDefinedPage after a size edit, so presets are loaded only on a real user choice.
        If pValueUpdate = True Then
            Exit Sub
        End If
        pValueUpdate = True

        ' Presets are matched by Name; the Custom entry keeps whatever sizes and margins are
        ' currently shown.
        Dim newSetup As RDReportCommon.RDPageSetup = CType(Me.cmbPaperSize.SelectedItem, RDReportCommon.RDPageSetup)

        Select Case newSetup.Name

            Case "A4"
                UpdateValues(RDReportCommon.PageDinA4)
            Case "Letter"
                UpdateValues(RDReportCommon.PageLetter)
            ' Custom intentionally has no body, so it does not reach the Case Else failure.
            Case "Custom"
            Case Else
                Log.Debug.Fail("Case Else", "")
        End Select

        ' The preview is refreshed after the flag is cleared, since UpdatePreview ignores the
        ' flag.
        pValueUpdate = False

        UpdatePreview()
    End Sub

    Private Sub numHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numHeight.ValueChanged
        Try
            If pValueUpdate = True Then
                Exit Sub
            End If
            'Try to be intelligent 
            Dim lcntLoop As Integer = 0
            ' Shrinks the top margin first, then the bottom, until the margins fit inside the new
            ' height. Example: height 10, top 8, bottom 5 sets top to 5. Height 3, top 2, bottom 5
            ' sets top to 0, then bottom to 3. The loop stops after 10 passes.
            While (Me.numHeight.Value - Me.numTop.Value - Me.numBottom.Value) < 0D
                lcntLoop += 1
                If (lcntLoop > 10) Then
                    Exit While
                End If
                'Set the flag to avoid recursion
                pValueUpdate = True
                ' The flag is raised only around the writes, so the margin handlers do not clamp
                ' again while this loop adjusts them.
                If (Me.numTop.Value > 0) Then
                    If (Me.numHeight.Value - Me.numBottom.Value) < 0 Then
                        Me.numTop.Value = 0
                    Else
                        Me.numTop.Value = (Me.numHeight.Value - Me.numBottom.Value)
                    End If
                ElseIf (Me.numBottom.Value > 0) Then
                    If (Me.numHeight.Value - Me.numTop.Value) < 0 Then
                        Me.numBottom.Value = 0
                    Else
                        Me.numBottom.Value = (Me.numHeight.Value - Me.numTop.Value)
                    End If
                End If
                pValueUpdate = False
            End While
            ' A new height may now match a preset in either orientation, or flip which side is
            ' longer.
            CheckForDefinedPage()
            ChangeOrientation()
            UpdatePreview()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub numWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numWidth.ValueChanged
        Try
            If pValueUpdate = True Then
                Exit Sub
            End If
            'Try to be intelligent 
            Dim lcntLoop As Integer = 0
            ' Same strategy as for the height: the left margin is reduced first, then the right,
            ' with at most 10 passes.
            While (Me.numWidth.Value - Me.numLeft.Value - Me.numRight.Value) < 0D
                lcntLoop += 1
                If (lcntLoop > 10) Then
                    Exit While
                End If
                'Set the flag to avoid Recusion
                pValueUpdate = True
                If (Me.numLeft.Value > 0D) Then
                    If (Me.numWidth.Value - Me.numRight.Value) < 0D Then
                        Me.numLeft.Value = 0D
                    Else
                        Me.numLeft.Value = (Me.numWidth.Value - Me.numRight.Value)
                    End If
                ElseIf (Me.numRight.Value > 0D) Then
                    If (Me.numWidth.Value - Me.numLeft.Value) < 0D Then
                        Me.numRight.Value = 0D
                    Else
                        Me.numRight.Value = (Me.numWidth.Value - Me.numLeft.Value)
                    End If
                End If
                pValueUpdate = False
            End While

            CheckForDefinedPage()
            ChangeOrientation()
            UpdatePreview()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Skipped while a programmatic update is in progress; InitDlg therefore calls it again once
    ''' loading ends.
    ''' </summary>
    Private Sub CheckForDefinedPage()
        If pValueUpdate = True Then
            Exit Sub
        End If

        Dim ps As RDReportCommon.RDPageSetup
        For Each ps In Me.cmbPaperSize.Items
            If ps.Name <> "Custom" Then
                Dim lcntWidth As Integer
                ' Presets are compared in pixels both ways round, so a rotated A4 or Letter still
                ' selects that preset. The two 0 or 1 flags are combined with Or below.
                If ((ps.Width = RecalculateValueInPixel(numWidth.Value)) AndAlso (ps.Height = RecalculateValueInPixel(numHeight.Value))) Then
                    lcntWidth = 1
                Else
                    lcntWidth = 0
                End If
                Dim lcntHeight As Integer
                If ((ps.Width = RecalculateValueInPixel(numHeight.Value)) AndAlso (ps.Height = RecalculateValueInPixel(numWidth.Value))) Then
                    lcntHeight = 1
                Else
                    lcntHeight = 0
                End If
                ' The selection is changed under the flag, so cmbPaperSize_SelectedIndexChanged
                ' does not reload the preset over the user's values.
                If ((lcntWidth Or lcntHeight) <> 0) Then
                    pValueUpdate = True
                    Me.cmbPaperSize.SelectedItem = ps
                    pValueUpdate = False
                    Exit Sub
                End If
            End If
        Next
        ' Reached only when no non-Custom entry matches, so any other size is shown as Custom.
        pValueUpdate = True
        Me.cmbPaperSize.SelectedItem = RDReportCommon.PageCustom
        pValueUpdate = False
    End Sub

    ''' <summary>
    ''' Orientation follows the numbers, not the check boxes: width greater than height means
    ''' landscape, and equal sides count as portrait.
    ''' </summary>
    Private Sub ChangeOrientation()
        If pValueUpdate = True Then
            Exit Sub
        End If
        pValueUpdate = True

        If (Me.numWidth.Value > Me.numHeight.Value) Then
            mPageIsPortrait = False
            SetOrientationVisualization(Me.pnlPortraitBck, False)
            SetOrientationVisualization(Me.pnlLandscapeBck, True)
        Else
            mPageIsPortrait = True
            SetOrientationVisualization(Me.pnlPortraitBck, True)
            SetOrientationVisualization(Me.pnlLandscapeBck, False)
        End If

        pValueUpdate = False
    End Sub

    Private Sub numLeft_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numLeft.ValueChanged
        If pValueUpdate = True Then
            Exit Sub
        End If
        ' Clamps the left margin so left plus right never exceeds the width. Example: width 20,
        ' right 5, typed left 18 becomes 15.
        If (Me.numWidth.Value - Me.numLeft.Value - Me.numRight.Value) < 0 Then
            pValueUpdate = True
            Me.numLeft.Value = (Me.numWidth.Value - Me.numRight.Value)
            pValueUpdate = False
        End If
        UpdatePreview()
    End Sub

    Private Sub numRight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numRight.ValueChanged
        If pValueUpdate = True Then
            Exit Sub
        End If
        ' Clamps the right margin to the width minus the left margin, mirroring numLeft.
        If (Me.numWidth.Value - Me.numLeft.Value - Me.numRight.Value) < 0 Then
            pValueUpdate = True
            Me.numRight.Value = (Me.numWidth.Value - Me.numLeft.Value)
            pValueUpdate = False
        End If
        UpdatePreview()
    End Sub

    Private Sub numTop_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTop.ValueChanged
        If pValueUpdate = True Then
            Exit Sub
        End If
        ' Clamps the top margin to the height minus the bottom margin.
        If (Me.numHeight.Value - Me.numTop.Value - Me.numBottom.Value) < 0 Then
            pValueUpdate = True
            Me.numTop.Value = (Me.numHeight.Value - Me.numBottom.Value)
            pValueUpdate = False
        End If
        UpdatePreview()
    End Sub

    Private Sub numBottom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBottom.ValueChanged
        If pValueUpdate = True Then
            Exit Sub
        End If
        ' Clamps the bottom margin to the height minus the top margin.
        If (Me.numHeight.Value - Me.numTop.Value - Me.numBottom.Value) < 0 Then
            pValueUpdate = True
            Me.numBottom.Value = (Me.numHeight.Value - Me.numTop.Value)
            pValueUpdate = False
        End If
        UpdatePreview()
    End Sub

    Private Sub cbPortrait_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPortrait.CheckedChanged
        ' Returns early when portrait is already active, so checking the box again does not swap
        ' the sizes a second time.
        If Me.cbPortrait.Checked = True Then
            If pValueUpdate = True Then
                Exit Sub
            End If
            If Me.mPageIsPortrait = True Then
                Exit Sub
            End If
            mPageIsPortrait = True
            SetOrientationVisualization(Me.pnlLandscapeBck, False)
            SetOrientationVisualization(Me.pnlPortraitBck, True)
            pValueUpdate = True
            ' Unchecked under the flag so the landscape handler does not react. Its Else branch
            ' also leaves the box alone, because mPageIsPortrait is already True.
            Me.cbLandscape.Checked = False
            pValueUpdate = False

            'The page is not called landscape but the user want's to have the landscape in portrait mode
            SetPageSize()
            UpdatePreview()

        Else
            ' Re-checks the box when the user clears the active orientation, so the two boxes
            ' behave like one option group with one choice always set.
            If Me.mPageIsPortrait = True Then
                Me.cbPortrait.Checked = True
            End If
        End If
    End Sub

    Private Sub cbLandscape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLandscape.CheckedChanged
        If Me.cbLandscape.Checked = True Then
            If pValueUpdate = True Then
                Exit Sub
            End If
            If Me.mPageIsPortrait = False Then
                Exit Sub
            End If
            mPageIsPortrait = False
            SetOrientationVisualization(Me.pnlLandscapeBck, True)
            SetOrientationVisualization(Me.pnlPortraitBck, False)
            pValueUpdate = True
            Me.cbPortrait.Checked = False
            pValueUpdate = False

            'The page is not called portrait but the user want's to have the portrait in landscape mode
            SetPageSize()
            UpdatePreview()
        Else
            If Me.mPageIsPortrait = False Then
                Me.cbLandscape.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only colours the panel background: Highlight marks the selected orientation and Window the
    ''' other.
    ''' </summary>
    Private Sub SetOrientationVisualization(ByVal iPnl As Panel, ByVal iSelected As Boolean)
        pValueUpdate = True

        If iSelected = True Then
            iPnl.BackColor = System.Drawing.SystemColors.Highlight
        Else
            iPnl.BackColor = System.Drawing.SystemColors.Window
        End If

        pValueUpdate = False
    End Sub

    ''' <summary>
    ''' Change the size of the page
    ''' </summary>
    ''' <remarks>
    ''' The used controls can't handle the transposing of the values
    ''' </remarks>
    Private Sub SetPageSize()
        Try
            If pValueUpdate = True Then
                Exit Sub
            End If
            ' Blocks the size and margin handlers while fields are swapped, so intermediate states
            ' are not clamped.
            pValueUpdate = True

            ' Width and height swap; the margins then rotate by a quarter turn.
            Dim mTemp As Double = Me.numWidth.Value
            Me.numWidth.Value = Me.numHeight.Value
            Me.numHeight.Value = mTemp

            ' Turning to portrait moves left←top, top←right, right←bottom, bottom←left. Example:
            ' L1 T2 R3 B4 becomes L2 T3 R4 B1. The landscape branch is the inverse rotation, so
            ' switching there and back restores the original margins.
            If Me.mPageIsPortrait = True Then
                mTemp = Me.numLeft.Value
                Me.numLeft.Value = Me.numTop.Value
                Me.numTop.Value = Me.numRight.Value
                Me.numRight.Value = Me.numBottom.Value
                Me.numBottom.Value = mTemp
            Else
                mTemp = Me.numRight.Value
                Me.numRight.Value = Me.numTop.Value
                Me.numTop.Value = Me.numLeft.Value
                Me.numLeft.Value = Me.numBottom.Value
                Me.numBottom.Value = mTemp
            End If

            pValueUpdate = False

        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

    End Sub

#Region "Unit management"

    ''' <summary>
    ''' Set only by UpdateValues around its first unit change, so the unit combo handler loads
    ''' pixels without converting them.
    ''' </summary>
    Private mSettingUnitInitial As Boolean = False

    ''' <summary>
    ''' Current unit
    ''' </summary>
    Public Property CurrentUnit() As RDReportCommon.eUnit
        Get
            Return mCurrentUnit
        End Get
        Set(ByVal value As RDReportCommon.eUnit)
            ' The index order cm, inch, pixel, points must match the combo items;
            ' RecalculateValues asserts this in debug tracing.
            Select Case value
                Case RDReportCommon.eUnit.cm
                    Me.cmbUnit.SelectedIndex = 0
                Case RDReportCommon.eUnit.inch
                    Me.cmbUnit.SelectedIndex = 1
                Case RDReportCommon.eUnit.pixel
                    Me.cmbUnit.SelectedIndex = 2
                Case RDReportCommon.eUnit.points
                    Me.cmbUnit.SelectedIndex = 3
                Case Else
                    Log.Trace.Fail("not allowed", "")
            End Select
            mCurrentUnit = value

            ' If the index did not change, no combo event fires and the values are not converted;
            ' only the stored unit changes.
            CheckForDefinedPage()

        End Set
    End Property

    ''' <summary>
    ''' Forwards to the index handler. When both events fire for one change, the second run finds
    ''' mCurrentUnit already equal to the new unit, so GetRatio returns 1 and values stay put.
    ''' </summary>
    Private Sub cmbUnit_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.SelectedValueChanged
        Me.cmbUnit_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub cmbUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUnit.SelectedIndexChanged

        Me.lblUnitWidth.Text = Me.cmbUnit.Text
        Me.lblUnitHeight.Text = Me.cmbUnit.Text
        Me.lblUnitTop.Text = Me.cmbUnit.Text
        Me.lblUnitBottom.Text = Me.cmbUnit.Text
        Me.lblUnitLeft.Text = Me.cmbUnit.Text
        Me.lblUnitRight.Text = Me.cmbUnit.Text

        Dim iDecimalPlaces As Integer = 0

        Dim iMaximum As Double = 0
        Dim iMinimum As Double = 0

        Dim lCurrentUnit As RDReportCommon.eUnit

        ' Maps the combo index to a unit, its decimal places and its range.
        Select Case Me.cmbUnit.SelectedIndex
            Case 0
                lCurrentUnit = RDReportCommon.eUnit.cm
                iDecimalPlaces = 2
                ' Each maximum is the 32100-pixel limit expressed in the unit: about 849.3 cm,
                ' 334.375 inches, or 24075 points.
                iMaximum = (cUnlimitedPagesize / mRatio_Pixel) * mRatio_Cm
                iMinimum = 0.0264583333333334
            Case 1
                lCurrentUnit = RDReportCommon.eUnit.inch
                iDecimalPlaces = 2
                iMaximum = cUnlimitedPagesize / mRatio_Pixel
                iMinimum = 0.010416666666666666
            Case 2
                lCurrentUnit = RDReportCommon.eUnit.pixel
                iDecimalPlaces = 0
                iMaximum = cUnlimitedPagesize
                iMinimum = 1
            Case 3
                lCurrentUnit = RDReportCommon.eUnit.points
                iDecimalPlaces = 1
                iMaximum = cUnlimitedPagesize / mRatio_Pixel * mRatio_Points
                iMinimum = 0.7528125000000001
            Case Else
                Log.Trace.Fail("not allowed", "")
        End Select

        Me.numWidth.DecimalPlaces = iDecimalPlaces
        Me.numHeight.DecimalPlaces = iDecimalPlaces
        Me.numTop.DecimalPlaces = iDecimalPlaces
        Me.numBottom.DecimalPlaces = iDecimalPlaces
        Me.numLeft.DecimalPlaces = iDecimalPlaces
        Me.numRight.DecimalPlaces = iDecimalPlaces

        ' The range is widened to 0..32100 before converting, because a NumericUpDown throws when
        ' Value is set outside its Minimum and Maximum.
        Me.numWidth.Minimum = 0
        Me.numHeight.Minimum = 0
        Me.numTop.Minimum = 0
        Me.numBottom.Minimum = 0
        Me.numLeft.Minimum = 0
        Me.numRight.Minimum = 0

        Me.numWidth.Maximum = cUnlimitedPagesize
        Me.numHeight.Maximum = cUnlimitedPagesize
        Me.numTop.Maximum = cUnlimitedPagesize
        Me.numBottom.Maximum = cUnlimitedPagesize
        Me.numLeft.Maximum = cUnlimitedPagesize
        Me.numRight.Maximum = cUnlimitedPagesize

        ' During the initial load the wide range stays in place and no conversion happens.
        If mSettingUnitInitial = True Then
            Exit Sub
        End If

        ' Converts all six shown values from the old unit to the new one, before mCurrentUnit is
        ' updated to the new unit.
        RecalculateValues(mCurrentUnit, lCurrentUnit)
        mCurrentUnit = lCurrentUnit

        CheckForDefinedPage()
        ChangeOrientation()

        ' Tight limits are applied only after conversion, so they never reject an intermediate
        ' value. Width and height get a positive minimum, while margins may be zero.
        Me.numWidth.Minimum = iMinimum
        Me.numHeight.Minimum = iMinimum
        Me.numTop.Minimum = 0
        Me.numBottom.Minimum = 0
        Me.numLeft.Minimum = 0
        Me.numRight.Minimum = 0

        ' Margins share the page maximum, so any single margin can be as large as the page.
        Me.numWidth.Maximum = iMaximum
        Me.numHeight.Maximum = iMaximum
        Me.numTop.Maximum = iMaximum
        Me.numBottom.Maximum = iMaximum
        Me.numLeft.Maximum = iMaximum
        Me.numRight.Maximum = iMaximum

    End Sub


    Private Sub RecalculateValues(ByVal mCurrentUnit As RDReportCommon.eUnit, ByVal mNextUnit As RDReportCommon.eUnit)
        ' The parameter shadows the field of the same name, so the caller's old unit is used here,
        ' not the field.
        Dim mFactor As Double = GetRatio(mCurrentUnit, mNextUnit)
        pValueUpdate = True

        Me.numWidth.Value = System.Convert.ToDouble(Me.numWidth.Value) * mFactor
        Me.numHeight.Value = System.Convert.ToDouble(Me.numHeight.Value) * mFactor
        Me.numTop.Value = System.Convert.ToDouble(Me.numTop.Value) * mFactor
        Me.numBottom.Value = System.Convert.ToDouble(Me.numBottom.Value) * mFactor
        Me.numLeft.Value = System.Convert.ToDouble(Me.numLeft.Value) * mFactor
        Me.numRight.Value = System.Convert.ToDouble(Me.numRight.Value) * mFactor

        pValueUpdate = False

        ' Checks, only at debug trace level, that the combo items are in the order the index
        ' mapping assumes.
        If Log.TraceLevel >= LogLevel.Debug Then
            Log.Debug.Assert(CType(Me.cmbUnit.Items(0), String) = "cm", "No information provided", "")
            Log.Debug.Assert(CType(Me.cmbUnit.Items(1), String) = "inch", "No information provided", "")
            Log.Debug.Assert(CType(Me.cmbUnit.Items(2), String) = "pixel", "No information provided", "")
            Log.Debug.Assert(CType(Me.cmbUnit.Items(3), String) = "points", "No information provided", "")
        End If
    End Sub

    ''' <summary>
    ''' Get ratio for transforming one unit in another
    ''' </summary>
    ''' <param name="mCurrentUnit">current unit</param>
    ''' <param name="mNextUnit">next unit</param>
    ''' <returns>raatio</returns>
    Public Shared Function GetRatio(ByVal mCurrentUnit As RDReportCommon.eUnit, ByVal mNextUnit As RDReportCommon.eUnit) As Double
        ' Same unit returns exactly 1, which keeps a repeated event from changing the values.
        If mCurrentUnit = mNextUnit Then
            Return 1
        End If
        Dim mFactor As Double = -1

        ' First converts one unit of the source to inches. Example cm to pixel: 1/2.54 × 96 ≈
        ' 37.795, so 21 cm ≈ 793.7 pixels.
        Select Case mCurrentUnit
            Case RDReportCommon.eUnit.cm
                mFactor = 1 / mRatio_Cm
            Case RDReportCommon.eUnit.inch
                mFactor = 1 / mRatio_Inch
            Case RDReportCommon.eUnit.pixel
                mFactor = 1 / mRatio_Pixel
            Case RDReportCommon.eUnit.points
                mFactor = 1 / mRatio_Points
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select

        ' Then scales inches to the target unit by its per-inch ratio.
        Select Case mNextUnit
            Case RDReportCommon.eUnit.cm
                mFactor = mFactor * mRatio_Cm
            Case RDReportCommon.eUnit.inch
                mFactor = mFactor * mRatio_Inch
            Case RDReportCommon.eUnit.pixel
                mFactor = mFactor * mRatio_Pixel
            Case RDReportCommon.eUnit.points
                mFactor = mFactor * mRatio_Points
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select
        Return mFactor
    End Function

    Private Function RecalculateValueInPixel(ByVal iValue As Decimal) As Integer

        ' Always converts to pixels from the unit currently shown, using the same two-step factor
        ' as GetRatio.
        Dim mNextUnit As RDReportCommon.eUnit = RDReportCommon.eUnit.pixel

        Dim mFactor As Double = 1D

        Select Case mCurrentUnit
            Case RDReportCommon.eUnit.cm
                mFactor = 1 / mRatio_Cm
            Case RDReportCommon.eUnit.inch
                mFactor = 1 / mRatio_Inch
            Case RDReportCommon.eUnit.pixel
                mFactor = 1 / mRatio_Pixel
            Case RDReportCommon.eUnit.points
                mFactor = 1 / mRatio_Points
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select

        Select Case mNextUnit
            Case RDReportCommon.eUnit.cm
                mFactor = mFactor * mRatio_Cm
            Case RDReportCommon.eUnit.inch
                mFactor = mFactor * mRatio_Inch
            Case RDReportCommon.eUnit.pixel
                mFactor = mFactor * mRatio_Pixel
            Case RDReportCommon.eUnit.points
                mFactor = mFactor * mRatio_Points
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select

        ' The Double result is narrowed to Integer on return, so the value is rounded to a whole
        ' pixel. Example: 1 point becomes 1.333… and is returned as 1.
        Return System.Convert.ToDouble(iValue) * mFactor
    End Function


    Private Sub UpdatePreview()
        grpPreview.SuspendLayout()

        ' The longer side in pixels sets the scale, so the page always fits the preview area.
        Dim mCustomPageSizeInPixel As Integer = -1

        'Pixelgenau

        If Me.numHeight.Value > Me.numWidth.Value Then
            ' The transform factor is 165 divided by this pixel size, so the longer side is drawn
            ' 165 preview pixels long. Example: 800×1200 pixels gives 0.1375, a 110×165 page, and
            ' an 80-pixel margin becomes 11.
            mCustomPageSizeInPixel = Me.RecalculateValueInPixel(Me.numHeight.Value)
        Else
            mCustomPageSizeInPixel = Me.RecalculateValueInPixel(Me.numWidth.Value)
        End If

        'Transform real to preview resolution
        Dim mTransformFactor_realToPreviewResolution As Double = 165 / (mCustomPageSizeInPixel)

        'First: Get the values from the dialog box and translate them into pixel values
        Dim mWidth_PageSetup As Integer = Me.RecalculateValueInPixel(Me.numWidth.Value) * mTransformFactor_realToPreviewResolution
        Dim mHeight_PageSetup As Integer = Me.RecalculateValueInPixel(Me.numHeight.Value) * mTransformFactor_realToPreviewResolution

        Dim mMarginTop_pageSetupUnit As Integer = Me.RecalculateValueInPixel(Me.numTop.Value) * mTransformFactor_realToPreviewResolution
        Dim mMarginBottom_pageSetupUnit As Integer = Me.RecalculateValueInPixel(Me.numBottom.Value) * mTransformFactor_realToPreviewResolution
        Dim mMarginLeft_pageSetupUnit As Integer = Me.RecalculateValueInPixel(Me.numLeft.Value) * mTransformFactor_realToPreviewResolution
        Dim mMarginRight_pageSetupUnit As Integer = Me.RecalculateValueInPixel(Me.numRight.Value) * mTransformFactor_realToPreviewResolution

        'Now: set the page size
        Me.pnlPrevPage.Width = mWidth_PageSetup
        Me.pnlPrevPage.Height = mHeight_PageSetup

        ' Centres the page in the preview group, shifted 5 pixels down; the division result is
        ' rounded to an Integer.
        Me.pnlPrevPage.Top = CType(((Me.grpPreview.Height - Me.pnlPrevPage.Height) / 2), Integer) + 5
        Me.pnlPrevPage.Left = CType(((Me.grpPreview.Width - Me.pnlPrevPage.Width) / 2), Integer)

        'Now set the margin button
        Me.pnlPrevMargin.Width = mWidth_PageSetup - mMarginLeft_pageSetupUnit - mMarginRight_pageSetupUnit
        ' The inner panel is the printable area: page size minus the scaled margins, offset by the
        ' top and left margins.
        Me.pnlPrevMargin.Height = mHeight_PageSetup - mMarginTop_pageSetupUnit - mMarginBottom_pageSetupUnit

        Me.pnlPrevMargin.Top = mMarginTop_pageSetupUnit
        Me.pnlPrevMargin.Left = mMarginLeft_pageSetupUnit

        'set up the background
        Me.pnlPrevBack.Width = mWidth_PageSetup
        Me.pnlPrevBack.Height = mHeight_PageSetup
        ' The back panel has the page's size and sits 3 pixels right of and below the page.
        Me.pnlPrevBack.Top = Me.pnlPrevPage.Top + 3
        Me.pnlPrevBack.Left = Me.pnlPrevPage.Left + 3

        grpPreview.ResumeLayout()
        ' Layout is suspended while the panels are resized and then resumed, so the preview is
        ' repainted once with the final sizes.
        grpPreview.Refresh()

    End Sub

#End Region

#End Region

End Class

#End Region
