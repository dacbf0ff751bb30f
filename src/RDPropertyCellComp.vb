' Binds a property-panel control to one cell component and writes the user's edits back to it.
' Initialize fills the controls from the component and shows only the fields that apply to its
' type. The event handlers then save the text, image size, keep-ratio flag, image type or a picked
' MIME image, and ask RDReportCommon.OnElementChanged to redraw. The shared InitializingJustNow
' flag must be set while code fills the controls, so the ValueChanged and SelectedIndexChanged
' handlers skip writing back or rescaling.
Option Explicit On 
Option Strict On
Imports com.sap.bi.et.common.appl

Public Class RDPropertyCellComp
    Inherits RDPropertyRDbElement

    'nachfolgenden Eigenschaften mit Wert anbieten und erst ganz zum Schluss aufrufen
    Public Sub New()
        '   ' Initialisierung benötigt Designer
        ' <<<(d.h. es sollen keine gemeinsamen Events mehr auf Eigenschaftsebene gemacht werden,
        ' denn dies gelingt nicht bei gleichzeitiger Selektion verschiedenener Objekte>>>
        InitializeComponent()
    End Sub

#Region "Events"

    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        ' Set before filling any control so the change handlers ignore the values written below;
        ' reset after the Try block, because the Catch logs and swallows any exception, so the
        ' flag is cleared even when setup fails.
        InitializingJustNow = True
        Try
            InitializeBase(iRDbElement)
            ' On a backend older than SP12 the MIME picker stays hidden for every component type.
            If Not Info.Backend.isMinimumSP12 Then btnMimeSelect.Visible = False
            ' The image panel and the type selector start hidden and are shown again only in the
            ' Image case.
            pnlMainComponent.Visible = False
            lblType.Visible = False
            cmbType.Visible = False

            Dim cmpnt As RDCellComponent
            cmpnt = CType(iRDbElement, RDCellComponent)
            Select Case cmpnt.Type
                Case RDCellComponent.eComponentType.CustomText
                    Log.Trace.Fail("not longer supported")
                ' Components whose text comes from elsewhere only show their DisplayString; text
                ' and image fields are read-only for them.
                Case RDCellComponent.eComponentType.TextElement, RDCellComponent.eComponentType.FilterElement, RDCellComponent.eComponentType.VariableElement, RDCellComponent.eComponentType.ReportField
                    grpImg.Enabled = False
                    txtText.Enabled = False
                    txtText.Text = iRDbElement.DisplayString
                    btnMimeSelect.Visible = False

                Case RDCellComponent.eComponentType.Image
                    pnlMainComponent.Visible = True
                    txtText.Text = cmpnt.Link
                    lblText.Text = RDCommon.GetTextFromBW("431", "Mime")

                    nmcHeight.Value = cmpnt.ImageHeight
                    nmcWidth.Value = cmpnt.ImageWidth
                    chkKeepRatio.Checked = cmpnt.KeepRatio

                    lblType.Text = RDCommon.GetTextFromBW("???", "Type")
                    ' The order of these three items gives indexes 0 = gif, 1 = jpg, 2 =
                    ' undefined, which cmbType_SelectedIndexChanged maps back the same way.
                    cmbType.Items.Add("gif")
                    cmbType.Items.Add("jpg/jpeg")
                    cmbType.Items.Add(RDCommon.GetTextFromBW("M10", "undefined"))

                    Select Case cmpnt.ImageType
                        Case RDCellComponent.eImageType.gif : cmbType.SelectedIndex = 0
                        Case RDCellComponent.eImageType.jpg : cmbType.SelectedIndex = 1
                        Case RDCellComponent.eImageType.undefined : cmbType.SelectedIndex = 2
                        Case Else : Log.Trace.Fail("not possible")
                    End Select

                    ' From SP12 on, the type can no longer be chosen by hand; it is only shown.
                    If Info.Backend.isMinimumSP12 Then
                        cmbType.Enabled = False
                    Else
                        cmbType.Enabled = True
                    End If
                    lblType.Visible = True
                    cmbType.Visible = True

                Case RDCellComponent.eComponentType.ExpanderImage
                    pnlMainComponent.Visible = False
                Case Else
                    Log.Debug.Fail("Case Else")
            End Select
            lblWidth.Text = RDCommon.GetTextFromBW("405", "Width")
            lblHeight.Text = RDCommon.GetTextFromBW("406", "Height")
            chkKeepRatio.Text = RDCommon.GetTextFromBW("407", "Keep Ratio")
            grpImg.Text = RDCommon.GetTextFromBW("408", "Image")

            ' The position can range up to the number of components in the parent cell; with three
            ' components the maximum is 3.
            numPosition.Maximum = CType(RDReportCommon.cRDCell(cmpnt.Parent).Components.Count, Decimal)

        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
        InitializingJustNow = False

    End Sub
    ''' <summary>
    ''' Set by an Enter key that already saved the text, so the KeyPress that follows for the same
    ''' key is swallowed.
    ''' </summary>
    Private mDoNotProcessPress As Boolean = False
#Region "Textbox Evenst"
    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtText.KeyDown
        ' Escape saves the current text but leaves its KeyPress to run.
        If e.KeyCode = Keys.Escape Then
            SaveComponentText()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Enter And Not ((ModifierKeys And Keys.Shift) = Keys.Shift Or (ModifierKeys And Keys.Control) = Keys.Control) Then
            SaveComponentText()
            mDoNotProcessPress = True
            e.Handled = True
        End If
    End Sub
    Private Sub txtText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtText.KeyPress
        If mDoNotProcessPress Then
            mDoNotProcessPress = False
            ' Marking the Enter KeyPress as handled keeps the text box from adding a line break
            ' after the text was saved.
            e.Handled = True
            Exit Sub
        End If
    End Sub
#End Region
#Region "Image"
    Private Sub nmcWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmcWidth.ValueChanged
        Try
            If InitializingJustNow Then Exit Sub
            Dim cmpnt As RDCellComponent = CType(pRDbElement, RDCellComponent)
            ' The ratio is the new width divided by the stored old width, for example 150 / 100 =
            ' 1.5. A stored width of 0 makes the Decimal division throw, and the Catch below only
            ' logs it.
            Dim ratio As Double = CType(nmcWidth.Value / cmpnt.ImageWidth, Double)
            cmpnt.ImageWidth = CInt(nmcWidth.Value)
            If chkKeepRatio.Checked Then
                ' Setting the flag keeps nmcHeight_ValueChanged from running for this change and
                ' rescaling the width in turn. Finally clears it even if the control rejects the
                ' new value.
                InitializingJustNow = True
                Try
                    ' With the ratio of 1.5, a height of 80 becomes 120, so the shape is kept.
                    nmcHeight.Value = nmcHeight.Value * CType(ratio, Decimal)
                Finally
                    InitializingJustNow = False
                End Try
                cmpnt.ImageHeight = CInt(nmcHeight.Value)
            End If
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawElement, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub
    Private Sub nmcHeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmcHeight.ValueChanged
        Try
            If InitializingJustNow Then Exit Sub
            Dim cmpnt As RDCellComponent = CType(pRDbElement, RDCellComponent)
            ' Mirrors nmcWidth_ValueChanged with the roles swapped: the new height divided by the
            ' stored height scales the width.
            Dim ratio As Double = CType(nmcHeight.Value / cmpnt.ImageHeight, Double)
            cmpnt.ImageHeight = CInt(nmcHeight.Value)
            If chkKeepRatio.Checked Then
                InitializingJustNow = True
                Try
                    nmcWidth.Value = nmcWidth.Value * CType(ratio, Decimal)
                Finally
                    InitializingJustNow = False
                End Try
                cmpnt.ImageWidth = CInt(nmcWidth.Value)
            End If
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawElement, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub
    Private Sub chkKeepRatio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepRatio.CheckedChanged
        Try
            ' This handler does not check InitializingJustNow, so setting Checked in Initialize
            ' writes the same value back to KeepRatio.
            Dim cmpnt As RDCellComponent = CType(pRDbElement, RDCellComponent)
            cmpnt.KeepRatio = chkKeepRatio.Checked
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub
#Region "Pnl's autosize"
    Private Sub pnlMainComponent_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlMainComponent.VisibleChanged

        Try
            If pnlMainComponent.Visible Then
                ' The height is the sum of the visible panels plus a 20-pixel margin. Without the
                ' image panel, the margin drops to 15.
                Me.Height = pnlMainPropertiesGeneral.Height + pnlMainSpecific.Height + pnlMainComponent.Height + 20
            Else
                Me.Height = pnlMainPropertiesGeneral.Height + pnlMainSpecific.Height + 15  'Topline.Und Abstand zur Topline
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

#End Region
#End Region
    Private Sub txtText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.Leave
        ' Leaving the box is one of the three save triggers, with Escape and a plain Enter in
        ' txtText_KeyDown.
        SaveComponentText()
    End Sub
    Private Sub SaveComponentText()
        Dim cmpnt As RDCellComponent = CType(pRDbElement, RDCellComponent)
        ' Set only by the Image case from ReloadImageFromMime's result. It chooses between
        ' redrawing the corresponding components of the block and redrawing the block without
        ' recalculation.
        Dim GetCorresponding As Boolean = False
        Select Case cmpnt.Type
            Case RDCellComponent.eComponentType.CustomText
                ' An unchanged text returns early, so no redraw is requested.
                If pRDbElement.DisplayString = txtText.Text Then Exit Sub
                pRDbElement.DisplayString = txtText.Text
            Case RDCellComponent.eComponentType.BWField
                Log.Debug.Fail("not supported")
                txtText.Enabled = False
            Case RDCellComponent.eComponentType.Image
                ' The stored link is compared with the untrimmed text but saved trimmed. Text that
                ' differs only by surrounding spaces therefore still saves and reloads the image.
                If cmpnt.Link = txtText.Text Then Exit Sub
                cmpnt.Link = txtText.Text.Trim()
                GetCorresponding = cmpnt.ReloadImageFromMime(True, True)
            Case RDCellComponent.eComponentType.ExpanderImage
                Log.Debug.Fail("not supported")
            Case RDCellComponent.eComponentType.BWChart
                Log.Debug.Fail("not possible")
            ' Text, filter, variable and report-field components land here. They log a failure but
            ' still fall through to the block redraw below.
            Case Else
                Log.Debug.Fail("Case Else")
        End Select
        If GetCorresponding Then
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawCorrespondingComponentsInFormTable, cmpnt.GetCorrespondingBlock, Nothing)
        Else
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawBlockWithOutCalc, cmpnt, Nothing)
        End If
    End Sub
#Region "Filter"

    Private Sub btnMimeSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMimeSelect.Click
        Dim cmpnt As RDCellComponent = CType(pRDbElement, RDCellComponent)
        ' Starts False and is passed to SelectImageFromMime. Its value after the call picks the
        ' redraw mode.
        Dim GetCorresponding As Boolean = False
        Dim sucess As Boolean = cmpnt.SelectImageFromMime(GetCorresponding)
        If sucess Then
            ' The picked image's link, size and name are copied into the controls with the flag
            ' set. This keeps the size handlers from writing back or rescaling while the fields
            ' refresh.
            InitializingJustNow = True
            txtText.Text = cmpnt.Link
            nmcWidth.Value = cmpnt.ImageWidth
            nmcHeight.Value = cmpnt.ImageHeight
            txtName.Text = cmpnt.Name 'druch mime auswahl evntuell weggefallen
            InitializingJustNow = False
            If GetCorresponding Then
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawCorrespondingComponentsInFormTable, pRDbElement.GetCorrespondingBlock, Nothing)
            Else
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawBlockWithOutCalc, pRDbElement, Nothing)
            End If
        End If
    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        Try
            If InitializingJustNow Then Exit Sub
            Dim cmpnt As RDCellComponent = CType(pRDbElement, RDCellComponent)
            ' The index mapping matches the item order added in Initialize.
            Select Case cmbType.SelectedIndex
                Case 0 : cmpnt.ImageType = RDCellComponent.eImageType.gif
                Case 1 : cmpnt.ImageType = RDCellComponent.eImageType.jpg
                Case 2 : cmpnt.ImageType = RDCellComponent.eImageType.undefined
                Case Else : Log.Trace.Fail("NI")
            End Select
            cmpnt.Link = cmpnt.Link
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawBlockWithOutCalc, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub
#End Region
#End Region
End Class
