' Edits the text of one cell component in a property panel. The text is either a plain
' language-independent string or a language-dependent text from one of three sources shown as
' tabs: texts local to the report, entries of the central BEx text pool, or texts read from an
' ABAP program by key. Initialize must run first. It loads the controls from the component's
' stored text type under the InitializingJustNow guard, so the change handlers do not write back
' while loading. User edits go through the key, text, combo box and tab handlers into
' SaveComponentText, which stores them with SetLanguageText and asks RDReportCommon to redraw the
' cell. Two flags are shared by the handlers: one mutes the combo box handlers while code sets a
' text, and one swallows the Enter key press after KeyDown has already acted on it.
Option Strict On
Option Explicit On 

Imports System.Drawing

Imports com.sap.bi.et.communication
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTextsServices
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class RDPropertyCellCompText
    Inherits RDPropertyRDbElement

#Region "Constants"
    ''' <summary>
    ''' Indexes of the three pages in sTabLanguageTextType. Each maps to one language-dependent text
    ''' type in ToggleTextInput and the tab handlers: Report to ReportText, BEx to BExText, ABAP
    ''' program to ProgramText.
    ''' </summary>
    Private Const cTabReport As Byte = 0
    Private Const cTabBEx As Byte = 1
    Private Const cTabABAPProgram As Byte = 2
#End Region

#Region "Member Variables"
    Private pComp As RDCellComponent ' needed when ValueChanged of NumericUpDown when entering text quickly
    ''' <summary>
    ''' Tab count captured at the end of setup. The tab change handlers ignore events while the
    ''' control reports fewer tabs than this.
    ''' </summary>
    Private pNumTabs As Byte
    ''' <summary>
    ''' Set only inside SetComboBoxText. It keeps a combo box text assigned from code from running
    ''' the SelectedIndexChanged handlers, which would save again.
    ''' </summary>
    Private pSuppressComboboxEvents As Boolean = False
#End Region

#Region "New"
    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Initialization"
    ''' <summary>
    ''' will be called by class PropertyDialog when Properties obtained
    ''' cannot initialize in constructor because IRD_element is not yet known
    ''' </summary>
    ''' <param name="iRDbElement"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)

        ' Raised first so that setting the radio buttons, the tab index and the combo selections
        ' below does not run the change handlers, which would write half-loaded values back to the
        ' component. It is cleared as the very last step.
        InitializingJustNow = True

        MyBase.InitializeBase(iRDbElement)

        InitTexts()

        pComp = CType(iRDbElement, RDCellComponent)
        ' Below SP10 only language-independent text can be chosen. From SP10 on, a backend that
        ' fails the eHP check keeps just the BEx tab, so the stored type is expected to be
        ' CustomText or BExText.
        If Not Info.Backend.isMinimumSP10 Then
            'disable language dependent texts as no Custom Texts possible
            rbtBExText.Enabled = False
        Else
            'language dependent custom texts (in rbtBExText) needed
            If Not Info.Backend.isEHPMinSP("70118") Then
                'handle missing eHP6
                sTabLanguageTextType.TabPages(cTabReport).TabVisible = False
                sTabLanguageTextType.TabPages(cTabABAPProgram).TabVisible = False
                sTabLanguageTextType.SelectedIndex = cTabBEx
                Log.Debug.Assert(pComp.CustomTextType = RDCellComponent.eCustomTextType.CustomText OrElse _
                                    pComp.CustomTextType = RDCellComponent.eCustomTextType.BExText, _
                                    "Custom Text type not valid in current SP", "")
            End If
        End If

        pNumTabs = CByte(sTabLanguageTextType.TabCount)
        ' Restores the view for the stored type: the radio button, which input ToggleTextInput
        ' makes visible, and the key and text boxes of the matching tab.
        Select Case pComp.CustomTextType
            Case RDCellComponent.eCustomTextType.CustomText
                rbtIndependent.Checked = True
                ToggleTextInput(False)
                ShowCustomTextProperties()
            Case RDCellComponent.eCustomTextType.ReportText
                rbtBExText.Checked = True
                ToggleTextInput(True)
                ShowReportTextProperties()
            Case RDCellComponent.eCustomTextType.BExText
                rbtBExText.Checked = True
                ToggleTextInput(True)
                ShowBExTextProperties()
            Case RDCellComponent.eCustomTextType.ProgramText
                rbtBExText.Checked = True
                ToggleTextInput(True)
                ShowProgramTextProperties()
            Case Else
                Log.Trace.Fail("not supported", "")
        End Select
        ' The position selector can go up to the number of components in the parent cell, for
        ' example 3 for a cell holding three components.
        numPosition.Maximum = RDReportCommon.cRDCell(pComp.Parent).Components.Count
        InitializingJustNow = False
    End Sub

    Private Sub InitTexts()
        ' Each caption is looked up with RDCommon.GetTextFromBW by text number together with an
        ' English string. The BEx tab caption is a fixed literal, and the info labels join two or
        ' three looked-up sentences with spaces.
        grpText.Text = RDCommon.GetTextFromBW("916", "Text", "", "", "", "")
        rbtIndependent.Text = RDCommon.GetTextFromBW("914", "Language Independent", "", "", "", "")
        rbtBExText.Text = RDCommon.GetTextFromBW("913", "Language Dependent", "", "", "", "")
        sTabLanguageTextType.TabPages(cTabReport).Text = RDCommon.GetTextFromBW("510", "Local", "", "", "", "")
        sTabLanguageTextType.TabPages(cTabBEx).Text = "BEx"
        sTabLanguageTextType.TabPages(cTabABAPProgram).Text = RDCommon.GetTextFromBW("511", "Program", "", "", "", "")
        lblInfoLocal.Text = RDCommon.GetTextFromBW("512", "Text can only be used in this Enterprise Report.", "", "", "", "") & " " & RDCommon.GetTextFromBW("513", "Text can be translated and transported automatically.", "", "", "", "")
        lblInfoCentral.Text = RDCommon.GetTextFromBW("514", "Text can can be used in Web Templates and Enterprise Reports.", "", "", "", "") & " " & RDCommon.GetTextFromBW("515", "Translation and Transport needs to be done manually.", "", "", "", "")
        lblInfoBW3x.Text = RDCommon.GetTextFromBW("514", "Text can can be used in Web Templates and Enterprise Reports.", "", "", "", "") & " " & RDCommon.GetTextFromBW("515", "Translation and Transport needs to be done manually.", "", "", "", "") & " " & RDCommon.GetTextFromBW("516", "The editing of texts requires special authorisation (ABAP program).", "", "", "", "")

        lblKeyLocal.Text = RDCommon.GetTextFromBW("941", "Key", "", "", "", "")
        lblKeyCentral.Text = RDCommon.GetTextFromBW("941", "Key", "", "", "", "")
        lblKeyBW3x.Text = RDCommon.GetTextFromBW("941", "Key", "", "", "", "")
        btnEditCentralText.Text = RDCommon.GetTextFromBW("517", "Edit Texts...", "", "", "", "")
        btnGetBW3xText.Text = RDCommon.GetTextFromBW("518", "Get Text", "", "", "", "")
        lblABAPReport.Text = RDCommon.GetTextFromBW("519", "ABAP Program", "", "", "", "")
    End Sub
#End Region

#Region "Event Handling for Control changing"
    Private Sub rbtIndependent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles rbtIndependent.CheckedChanged
        ' Only rbtIndependent is wired here, so the Else branch handles it becoming unchecked
        ' because the language-dependent button was chosen. The new type is stored before
        ' ToggleTextInput, so the tab it selects matches that type.
        If InitializingJustNow Then Exit Sub

        If rbtIndependent.Checked Then
            ' switched from language dependent to independent custom text
            pComp.CustomTextType = RDCellComponent.eCustomTextType.CustomText
            ToggleTextInput(False)
            ShowCustomTextProperties()
        Else
            ' When the eHP check fails, only BEx texts are offered. Otherwise the switch starts on
            ' the local report text tab.
            If Not Info.Backend.isEHPMinSP("70118") Then
                ' switched from language independent to dependent custom text
                '    for backend without eHP6
                pComp.CustomTextType = RDCellComponent.eCustomTextType.BExText
                ToggleTextInput(True)
                'fill drop down for BEx texts
                FillBExTexts()
                ShowBExTextProperties()
            Else
                ' switched from language independent to dependent custom text
                pComp.CustomTextType = RDCellComponent.eCustomTextType.ReportText
                ToggleTextInput(True)
                ShowReportTextProperties()
            End If
        End If
    End Sub

    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtTextLocal.KeyDown, _
            txtTextInput.KeyDown

        ' Plain Enter commits the text, while Enter with Shift or Ctrl held is left to the text
        ' box. The flag makes the KeyPress that follows be swallowed, so no Enter character is
        ' inserted.
        If e.KeyCode = Keys.Enter And Not ((Control.ModifierKeys And Keys.Shift) = Keys.Shift _
        Or (Control.ModifierKeys And Keys.Control) = Keys.Control) Then
            SaveComponentText()
            mDoNotProcessPress = True
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Set when an Enter key has already been acted on in KeyDown and cleared by the next KeyPress.
    ''' While it is set, leaving a text box does not save a second time.
    ''' </summary>
    Private mDoNotProcessPress As Boolean = False

    Private Sub txtText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles txtTextLocal.KeyPress, _
            txtTextInput.KeyPress, _
            txtKeyLocal.KeyPress, _
            txtKeyCentral.KeyPress, _
            txtKeyBW3x.KeyPress, _
            txtABAPReport.KeyPress

        If mDoNotProcessPress Then
            mDoNotProcessPress = False
            e.Handled = True
        End If

    End Sub

    Private Sub txtText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtTextLocal.Leave, _
            txtTextInput.Leave

        ' Skips the save when Enter has just saved and its KeyPress has not yet arrived.
        If mDoNotProcessPress = False Then
            SaveComponentText()
        End If
    End Sub

    Private Sub txtKey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtKeyLocal.KeyDown, _
            txtKeyCentral.KeyDown, _
            txtKeyBW3x.KeyDown, _
            txtABAPReport.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Enter in a key box is treated like leaving it, so the key is applied at once.
            txtKey_Leave(sender, e)
            ' The flag is cleared by the KeyPress that follows in this key box, so the Enter
            ' character is swallowed.
            mDoNotProcessPress = True
            e.Handled = True
        End If
    End Sub

    Private Sub txtKey_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtKeyLocal.Leave, _
            txtKeyCentral.Leave, _
            txtKeyBW3x.Leave, _
            txtABAPReport.Leave

        Dim lIndex As Integer
        Dim lText As String = ""

        ' Reacts to a changed key according to the active tab. Each branch exits early when the
        ' key equals the stored one, so leaving an untouched box does nothing.
        Select Case pComp.CustomTextType
            Case RDCellComponent.eCustomTextType.ReportText
                If pComp.LangTextLocal.Key.Equals(txtKeyLocal.Text) Then Exit Sub
                ' Combo items follow the order of ReportTexts, so the key's index is also the
                ' combo index. Selecting it raises cmbTextListLocal_SelectedIndexChanged, which
                ' fills key and text and saves. An unknown key changes nothing here.
                lIndex = RDReportCommon.ReportTexts.IndexOfKey(txtKeyLocal.Text)
                If lIndex > -1 Then
                    cmbTextListLocal.SelectedIndex = lIndex
                End If
            Case RDCellComponent.eCustomTextType.BExText
                If pComp.LangTextCentral.Key.Equals(txtKeyCentral.Text) Then Exit Sub

                ' When the lookup reports no match and its returned text is not listed yet, the
                ' text is added so SetComboBoxText can show it. The key and text are then saved.
                If Not pComp.GetBExTextFromTable(txtKeyCentral.Text, lText) AndAlso _
                        (Not cmbTextListCentral.Items.Contains(lText)) Then
                    cmbTextListCentral.Items.Add(lText)
                End If
                SetComboBoxText(lText)
                SaveComponentText()
            Case RDCellComponent.eCustomTextType.ProgramText
                If pComp.LangTextABAPReport.Key.Equals(txtKeyBW3x.Text) AndAlso _
                   pComp.LangTextABAPReport.ReportName.Equals(txtABAPReport.Text) Then Exit Sub
                ' A text is fetched, and saved, only once both the key and the program name are
                ' filled in.
                If txtKeyBW3x.Text <> "" AndAlso txtABAPReport.Text <> "" Then
                    btnGetBW3xText_Click(Nothing, Nothing)
                End If
        End Select
    End Sub

    ' an SF non-leaf tab page is clicked
    Private Sub sTabLanguageTextType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles sTabLanguageTextType.SelectedIndexChanged
        ' The Changed event sees the new index: it sets the component's type and shows that tab's
        ' values. The empty first case ignores events during setup, with no selection, or while
        ' tabs are missing.
        Select Case True
            Case InitializingJustNow OrElse _
                    sTabLanguageTextType.SelectedIndex = -1 OrElse _
                    sTabLanguageTextType.TabCount < pNumTabs
            Case sTabLanguageTextType.SelectedIndex = cTabReport
                ' change from BEx text
                pComp.CustomTextType = RDCellComponent.eCustomTextType.ReportText
                ' The key may already be in use in the shared report text list, so a fresh one is
                ' taken before the tab is shown.
                CheckReportTextKey()
                ShowReportTextProperties()
            Case sTabLanguageTextType.SelectedIndex = cTabBEx
                pComp.CustomTextType = RDCellComponent.eCustomTextType.BExText
                ShowBExTextProperties()
            Case sTabLanguageTextType.SelectedIndex = cTabABAPProgram
                pComp.CustomTextType = RDCellComponent.eCustomTextType.ProgramText
                ShowProgramTextProperties()
        End Select
    End Sub

    Private Sub sTabLanguageTextType_SelectedIndexChanging(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Tools.SelectedIndexChangingEventArgs) _
    Handles sTabLanguageTextType.SelectedIndexChanging
        ' Runs before the switch, while SelectedIndex is still the tab being left. It commits that
        ' tab's boxes to the component if the component's type belongs to that tab.
        Select Case True
            Case InitializingJustNow OrElse _
                    args.NewSelectedIndex = -1 OrElse _
                    sTabLanguageTextType.TabCount < pNumTabs
            Case sTabLanguageTextType.SelectedIndex = cTabReport
                If pComp.CustomTextType = RDCellComponent.eCustomTextType.ReportText Then
                    pComp.SetLanguageText(txtKeyLocal.Text, txtTextLocal.Text, "")
                    If RDReportCommon.ReportTexts.Contains(pComp.LangTextLocal.Key) Then
                        ' remove Report Text from list if Text has been converted into a BEx Text
                        RDReportCommon.ReportTexts.Remove(pComp.LangTextLocal.Key)
                    End If
                End If
            Case sTabLanguageTextType.SelectedIndex = cTabBEx AndAlso _
                pComp.CustomTextType = RDCellComponent.eCustomTextType.BExText
                pComp.SetLanguageText(txtKeyCentral.Text, cmbTextListCentral.Text, "")
            Case sTabLanguageTextType.SelectedIndex = cTabABAPProgram AndAlso _
                pComp.CustomTextType = RDCellComponent.eCustomTextType.ProgramText
                pComp.SetLanguageText(txtKeyBW3x.Text, txtTextBW3x.Text, txtABAPReport.Text)
        End Select
    End Sub

    Private Sub cmbTextListLocal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cmbTextListLocal.SelectedIndexChanged
        If InitializingJustNow Then Exit Sub
        If pSuppressComboboxEvents Then Exit Sub

        ' comboBox for Report Texts points into shared list and not to key and index toits text array RDReportCommon.ReportTexts
        txtKeyLocal.Text = RDReportCommon.ReportTexts.GetKey(cmbTextListLocal.SelectedIndex).ToString
        txtTextLocal.Text = cmbTextListLocal.Items(cmbTextListLocal.SelectedIndex).ToString
        SaveComponentText()
    End Sub

    Private Sub cmbTextListCentral_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cmbTextListCentral.SelectedIndexChanged
        If InitializingJustNow Then Exit Sub
        If pSuppressComboboxEvents Then Exit Sub

        ' update Key for new language dependent custom text, text already set
        If pComp.GetBExKeyFromTable(cmbTextListCentral.Text, txtKeyCentral.Text) Then
            SaveComponentText()
        Else
            Log.Debug.Fail("Key not found", "")
        End If
    End Sub

    ' open self-translation screen, only works if Connected
    Private Sub btnEditCentralText_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnEditCentralText.Click
        ' Does nothing when offline. The maintenance dialog returns a key, and an empty result
        ' ends here. Otherwise the key, its text and the combo box are updated as in txtKey_Leave,
        ' and the result is saved.
        If Not CommunicationFactory.Connected Then Exit Sub
        Dim lTextToEdit As String
        Dim lBExText As String = ""
        lTextToEdit = BExdlgTextpoolMaintenance.MaintainBExTextpool(Nothing)
        If lTextToEdit = String.Empty Then Exit Sub
        ' update Key for new language dependent custom text, text already set
        txtKeyCentral.Text = lTextToEdit
        If Not pComp.GetBExTextFromTable(lTextToEdit, lBExText) AndAlso _
                (Not cmbTextListCentral.Items.Contains(lBExText)) Then
            cmbTextListCentral.Items.Add(lBExText)
        End If
        SetComboBoxText(lBExText)
        SaveComponentText()
    End Sub

    Private Sub btnGetBW3xText_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnGetBW3xText.Click
        'fill txtTextBW3x
        txtTextBW3x.Text = BExTextPool.BWTextReport(txtABAPReport.Text, txtKeyBW3x.Text, pComp.FormatUntranslatedText(txtKeyBW3x.Text))
        SaveComponentText()
    End Sub
#End Region

    ''' <summary>
    ''' Shows either the single text box or the tab control. For the language-dependent view it also
    ''' selects the tab of the current type, which raises the tab handlers outside setup.
    ''' </summary>
    Private Sub ToggleTextInput(ByVal iLanguageDependent As Boolean)
        txtTextInput.Visible = Not iLanguageDependent
        sTabLanguageTextType.Visible = iLanguageDependent
        If iLanguageDependent Then
            Select Case pComp.CustomTextType
                Case RDCellComponent.eCustomTextType.ReportText
                    sTabLanguageTextType.SelectedIndex = cTabReport
                Case RDCellComponent.eCustomTextType.BExText
                    sTabLanguageTextType.SelectedIndex = cTabBEx
                Case RDCellComponent.eCustomTextType.ProgramText
                    sTabLanguageTextType.SelectedIndex = cTabABAPProgram
                Case Else
                    Log.Debug.StopHere("not supported")
            End Select
        End If
    End Sub

    Private Sub ShowCustomTextProperties()
        txtTextInput.Text = pComp.DisplayString
    End Sub

    Private Sub ShowReportTextProperties()
        ' A component without a local key gets the next free number and takes over whatever is in
        ' the independent text box, so switching away from independent text keeps the typed text.
        If pComp.LangTextLocal.Key Is Nothing OrElse pComp.LangTextLocal.Key = "" Then
            ' generate new Report Text Key
            SetLangTextKeyPlus1(txtTextInput.Text)
        End If
        FillReportTexts()
        txtKeyLocal.Text = pComp.LangTextLocal.Key
        txtTextLocal.Text = pComp.LangTextLocal.Text
        SetComboBoxText(pComp.LangTextLocal.Text)
    End Sub

    Private Sub ShowBExTextProperties()
        If pComp.LangTextCentral.Key Is Nothing OrElse pComp.LangTextCentral.Key = "" Then
            ' generate new BEx Text Key
            pComp.SetLanguageText("...", txtTextInput.Text, "")
            ' important like that for SetBExKeyInMessageClass and SetBExTextInMessageClass !!!
        End If
        FillBExTexts()
        txtKeyCentral.Text = pComp.LangTextCentral.Key
        SetComboBoxText(pComp.LangTextCentral.Text)
    End Sub

    Private Sub FillReportTexts()
        ' Refreshes the shared list first, then lists its texts in the same order as its keys.
        ' cmbTextListLocal_SelectedIndexChanged relies on that order.
        RDReportCommon.UpdateReportTexts()
        cmbTextListLocal.Items.Clear()
        Dim lRDCellComponent As RDCellComponent
        For Each lRDCellComponent In RDReportCommon.ReportTexts.Values
            cmbTextListLocal.Items.Add(lRDCellComponent.LangTextLocal.Text)
        Next
    End Sub

    Private Sub FillBExTexts()
        Dim lIndex As Integer
        Dim lDefault As Integer = -1
        Dim lText As dtsBExTextPoolTexts.DTABEXTEXTPOOLRow

        ' Without a connection the combo box is left as it is. Only rows in the logon language are
        ' listed, and lDefault ends on the last such row whose key matches the stored key.
        ' Example: three rows in that language with the match second gives index 1; with no match,
        ' the formatted stored key is appended and selected. Setting SelectedIndex can raise the
        ' combo handler when not initializing.
        If CommunicationFactory.Connected Then
            cmbTextListCentral.BeginUpdate()
            cmbTextListCentral.Items.Clear()
            For Each lText In BExdlgTextpoolMaintenance.DTABEXTexts
                'handle table dtaTexts as globalPool but only show current language
                If lText.LANGU = CommunicationFactory.SAPConnection.BWLanguage Then
                    lIndex = cmbTextListCentral.Items.Add(lText.TEXT)
                    'look for an entry with the same key as has been stored AND with short texts
                    If lText.KEY = pComp.LangTextCentral.Key Then lDefault = lIndex
                End If
            Next
            If lDefault < 0 Then
                lDefault = cmbTextListCentral.Items.Add(pComp.FormatUntranslatedText(pComp.LangTextCentral.Key))
            End If
            cmbTextListCentral.SelectedIndex = lDefault
            cmbTextListCentral.EndUpdate()
        End If
    End Sub

    Private Sub ShowProgramTextProperties()
        ' Both key and program name get the placeholder when no key is stored, so the boxes below
        ' are not empty.
        If pComp.LangTextABAPReport.Key Is Nothing _
        OrElse pComp.LangTextABAPReport.Key = "" Then
            ' generate new BWText Key
            pComp.SetLanguageText("...", txtTextInput.Text, "...")
        End If
        txtABAPReport.Text = pComp.LangTextABAPReport.ReportName
        txtKeyBW3x.Text = pComp.LangTextABAPReport.Key
        txtTextBW3x.Text = pComp.LangTextABAPReport.Text
    End Sub

    Private Sub SaveComponentText()

        ' Compares the active tab's boxes with what the component holds and exits when they match,
        ' so no redraw is requested. For program texts only the program name and key are compared,
        ' not the fetched text.
        Select Case pComp.CustomTextType
            Case RDCellComponent.eCustomTextType.CustomText
                If pComp.DisplayString.Equals(txtTextInput.Text) Then Exit Sub
                pComp.SetLanguageText("", txtTextInput.Text, "")
            Case RDCellComponent.eCustomTextType.ReportText
                With pComp.LangTextLocal		'the old Local Text Setting
                    If .Key.Equals(txtKeyLocal.Text) AndAlso _
                       pComp.LangTextLocal.Text.Equals(txtTextLocal.Text) _
                       Then Exit Sub
                End With
                pComp.SetLanguageText(txtKeyLocal.Text, txtTextLocal.Text, "")
                ' The saved local text is put back into the refreshed combo list.
                AddReportText(txtTextLocal.Text)
            Case RDCellComponent.eCustomTextType.BExText
                With pComp.LangTextCentral		'the old Central Text Setting
                    If .Key.Equals(txtKeyCentral.Text) AndAlso _
                       pComp.LangTextCentral.Text.Equals(cmbTextListCentral.Text) _
                       Then Exit Sub
                End With
                pComp.SetLanguageText(txtKeyCentral.Text, cmbTextListCentral.Text, "")
            Case RDCellComponent.eCustomTextType.ProgramText
                With pComp.LangTextABAPReport    'the old Admin Text Setting
                    If .ReportName.Equals(txtABAPReport.Text) AndAlso _
                       pComp.LangTextABAPReport.Key.Equals(txtKeyBW3x.Text) _
                       Then Exit Sub
                End With
                pComp.SetLanguageText(txtKeyBW3x.Text, txtTextBW3x.Text, txtABAPReport.Text)
            Case Else
                Log.Debug.Fail("not supported", "")
        End Select
        ' update RDCell Display
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CellProperties Or RDCommon.RedrawMode.ComponentText, pComp, Nothing)
    End Sub

    Private Sub SetComboBoxText(ByVal iText As String)
        ' The flag is cleared right after the assignment, so the combo handlers ignore only the
        ' change made here. Program texts have no combo box.
        pSuppressComboboxEvents = True
        Select Case pComp.CustomTextType
            Case RDCellComponent.eCustomTextType.ReportText
                cmbTextListLocal.Text = iText
            Case RDCellComponent.eCustomTextType.BExText
                cmbTextListCentral.Text = iText
            Case RDCellComponent.eCustomTextType.ProgramText
                ' no combobox
            Case Else
                Log.Debug.StopHere("No information provided")
        End Select
        pSuppressComboboxEvents = False
    End Sub

    ' add text with key to the global ReportTexts and to the combobox
    Private Sub AddReportText(ByVal iText As String)
        FillReportTexts()       ' just in case, should be done by other events
        SetComboBoxText(iText)  ' if ComboBoxEvents are suppressed within FillReportTexts()
    End Sub

    ' make sure there's no report text key existing twice
    Private Sub CheckReportTextKey()
        ' An empty or missing key is left for ShowReportTextProperties to fill. A key already
        ' present in the shared list is logged and replaced by a new one.
        If Not pComp.LangTextLocal.Key Is Nothing Then
            If pComp.LangTextLocal.Key = "" Then
                Exit Sub
            End If
            If RDReportCommon.ReportTexts.Contains(pComp.LangTextLocal.Key) Then
                Log.Push("duplicate Report Text key: ", pComp.LangTextLocal.Key)
                SetLangTextKeyPlus1(pComp.LangTextLocal.Text)
            End If
        End If
    End Sub

    Private Sub SetLangTextKeyPlus1(ByVal iText As String)
        ' The next key is the highest existing report text key plus one, padded to at least three
        ' digits: highest 7 gives 008, highest 123 gives 124, and highest 999 gives 1000.
        Dim lKey As String = (RDReportCommon.MaxReportTextKey + 1).ToString("000")
        pComp.SetLanguageText(lKey, iText, "")
    End Sub

End Class
