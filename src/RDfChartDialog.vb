' Hosts a chart control in a modal dialog that edits a chart customizing XML string. The caller
' sets CustomizingXML, calls Run, and reads CustomizingXML back after an Ok result. Run sets the
' button captions, configures the control, loads the XML, creates series and data points, and then
' shows the dialog. Finish, a Yes answer on close, and unit-test mode all go through
' SaveBlobToXML, which reads the control's customizing back into the same field Run loaded from.
' Next, Back and the toggle button drive a six-page wizard inside the control.
#Region "Imports"

Imports com.sap.bi.et.common
Imports System.Text

Imports System.Security.Principal


Imports com.sap.bi.et.common.BExXMLServices

#End Region

Partial Public Class RDfChartDialog
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the page number last returned by the control's PageWizard. It starts at 0 and is
    ''' compared with 1 and cWizardPages to enable Back and Next.
    ''' </summary>
    Private mWizardPage As Integer
    Private Const cWizardPages As Integer = 6
    ''' <summary>
    ''' Shared, so the wizard or refine mode chosen with the toggle button carries over to every
    ''' later instance of the dialog in the process.
    ''' </summary>
    Private Shared mWizardActive As Boolean = True
    Private lCustomizingXml As String = Nothing
    ''' <summary>
    ''' True once closing is intended; the Closing handler asks about saving only while this is
    ''' False.
    ''' </summary>
    Private mDeliberateClosing As Boolean = False

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Finish and Cancel close the dialog only after their Click handlers set mDeliberateClosing.
        cmdFinish.DialogResult = DialogResult.None
        cmdCancel.DialogResult = DialogResult.None

    End Sub

    Public Function Run() As MsgBoxResult
        cmdBack.Text = RDCommon.GetTextFromBW("921", "Back", "", "", "", "")
        cmdNext.Text = RDCommon.GetTextFromBW("922", "Next", "", "", "", "")
        cmdFinish.Text = RDCommon.GetTextFromBW("923", "Finish", "", "", "", "")
        cmdCancel.Text = RDCommon.GetTextFromBW("924", "Cancel", "", "", "", "")
        Text = RDCommon.GetTextFromBW("917", "Edit Chart", "", "", "", "")
        ' These control options are applied before any customizing is loaded below.
        ocxChartControl.SetProperty("Control", "UseNewCustomizing", "true")
        ocxChartControl.SetProperty("GlobalSettings", "ColorPalette", "Tradeshow")
        setChartLanguage()
        ocxChartControl.SetProperty("Control", "HideProperties", "Extension|VariableCategories|Label|CuID|CenteredPointCu")
        ocxChartControl.SetProperty("Control", "HidePoints", "true")
        Dim lResult As MsgBoxResult
        Try
            ' Without a customizing string the control keeps its defaults and no data is created.
            If Not lCustomizingXml Is Nothing Then
                Dim lDoc As New BExXMLDoc
                Dim lIsXml As Boolean = True
                lDoc.XmlResolver = Nothing
                Try
                    lDoc.LoadXml(lCustomizingXml)
                Catch ex As Exception
                    ' Unparsable customizing is only logged, and the dialog still opens with the
                    ' control's defaults.
                    appl.Log.Trace.Exception(ex, "Chart Customizing is NOT XML. Chart data is lost.")
                    lIsXml = False
                End Try
                If lIsXml Then
                    Dim lXml, lCustomizing As String
                    Dim lNumDP As Integer
                    Dim lNumSeries As Integer = lDoc.SelectNodes("//Series[@id]").Count
                    lNumDP = lDoc.SelectNodes("//Point[@id]").Count
                    ' Example: with no Point ids in the XML and 5 categories in the control, 5
                    ' points are created; with 3 Point ids, 3 are created.
                    If lNumDP <> 0 Then
                        If ocxChartControl.DataCategoryCount = lNumDP Then
                            lNumDP = ocxChartControl.DataCategoryCount
                        End If
                    Else
                        lNumDP = ocxChartControl.DataCategoryCount
                    End If
                    lCustomizing = BExCAServices.UCChars2UCNumberEntities(lCustomizingXml)
                    ' SaveBlobToXML stores only the document element, so the UTF-8 declaration is
                    ' added back here before the string goes to the control.
                    lXml = "<?xml version=""1.0"" encoding=""utf-8""?>" & lCustomizing
                    ocxChartControl.SetCustomizing(lXml)
                    appl.Log.Push(appl.Log.Level.Info, "ChartFormN:Create Data  NumDP=" & CStr(lNumDP) & " Series=" & CStr(lNumSeries), Nothing)
                    ocxChartControl.CreateData(CShort(lNumSeries), CShort(lNumDP))
                End If
            End If
        Catch ex As Exception
            ' A failure in any control call is logged, and the dialog is still shown.
            appl.Log.Trace.Exception(ex, Nothing)
        End Try
        ActivateWizard(mWizardActive)
        UpdateWizardButtons()
        lResult = MsgBoxResult.Cancel
        If appl.Log.Trace.UnitTestsMode Then
            SaveBlobToXML()
            lResult = MsgBoxResult.Ok
        Else
            ' DialogResult.OK and Cancel have the same values (1 and 2) as MsgBoxResult.Ok and
            ' Cancel, so the cast keeps their meaning. A close with no DialogResult set comes back
            ' as Cancel.
            lResult = CType(ShowDialog(RDReportCommon.Controller.RDControl), MsgBoxResult)
        End If
        Close()
        Return lResult
    End Function

    Public Property CustomizingXML() As String
        Get
            Return lCustomizingXml
        End Get
        Set(ByVal Value As String)
            lCustomizingXml = Value
        End Set
    End Property

    Private Sub PubChartFormN_Closing(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Finish and Cancel set mDeliberateClosing first, so only closing the window some other
        ' way asks about saving. Yes saves as Finish does, No discards, and Cancel keeps the dialog open.
        If Not mDeliberateClosing Then
            Dim lQuestion As String = com.sap.bi.et.Communication.BExTextPool.R3Text("ID_DLG_PUB_FQUESTSAVEITEM_LABEL2", "Do you want to save changes?")
            Dim lAnswer As MsgBoxResult = Message.QuestionWithCancel(Text, lQuestion)
            If lAnswer = MsgBoxResult.Yes Then
                ExitDialog()
            ElseIf lAnswer = MsgBoxResult.Cancel Then
                eventArgs.Cancel = True
                Return
            End If
            ' The flag is set before Close so that the nested Closing event passes without asking
            ' again.
            mDeliberateClosing = True
            appl.Log.Push("ChartFormN:Form_QueryUnload Hide")
            Close()
        End If
    End Sub

    Private Sub SaveBlobToXML()
        Dim lEncoding As UTF8Encoding
        Dim lBytes() As Byte
        Dim lXml As String
        Dim lDoc As New System.Xml.XmlDocument
        lDoc.XmlResolver = Nothing
        ' The customizing is requested as UTF-8 bytes, so it is decoded with UTF8Encoding before
        ' parsing.
        lBytes = CType(ocxChartControl.GetCustomizing(False, "utf-8", True), Byte())
        lEncoding = New UTF8Encoding
        lXml = lEncoding.GetString(lBytes)
        lDoc.LoadXml(lXml)
        ' Keeping only the root element's OuterXml drops the XML declaration; Run adds it back
        ' when reloading.
        lCustomizingXml = lDoc.DocumentElement.OuterXml
    End Sub

    Private Sub cmdFinish_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click
        mDeliberateClosing = True
        ExitDialog()
    End Sub

    Private Sub cmdToggle_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdToggle.Click
        appl.Log.Push("Chart:cmdToggle_Click() change to " & CStr(Not mWizardActive))
        ActivateWizard(Not mWizardActive)
        UpdateWizardButtons()
    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        appl.Log.Push("Chart:cmdNext_Click() change to " & CStr(mWizardPage + 1))
        ' The page shown is whatever PageWizard returns, which may differ from the page requested.
        mWizardPage = ocxChartControl.PageWizard(CShort(mWizardPage + 1))
        UpdateWizardButtons()
        If mWizardPage = cWizardPages Then
            cmdFinish.Focus()
        End If
    End Sub

    Private Sub cmdBack_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
        appl.Log.Push("Chart:cmdBack_Click() change to " & CStr(mWizardPage - 1))
        mWizardPage = ocxChartControl.PageWizard(CShort(mWizardPage - 1))
        UpdateWizardButtons()
        If mWizardPage = 1 Then
            cmdNext.Focus()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mDeliberateClosing = True
        Close()
    End Sub

    Private Sub ExitDialog()
        SaveBlobToXML()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub ActivateWizard(ByVal iActivate As Boolean)
        If iActivate Then
            ocxChartControl.RaiseWizard()
            ' This reopens the wizard at the last page reached, which is 0 on a new dialog.
            ocxChartControl.PageWizard(CShort(mWizardPage))
            cmdToggle.Text = RDCommon.GetTextFromBW("926", "Refine", "", "", "", "")
        Else
            ocxChartControl.FinishWizard()
            cmdToggle.Text = RDCommon.GetTextFromBW("925", "Wizard", "", "", "", "")
        End If
        mWizardActive = iActivate
    End Sub

    Private Sub UpdateWizardButtons()
        If mWizardActive Then
            ' With the six pages, Back is enabled on pages 2 to 6 and Next on pages below 6. In
            ' refine mode both buttons are disabled.
            cmdBack.Enabled = mWizardPage > 1
            cmdNext.Enabled = mWizardPage < cWizardPages
        Else
            cmdNext.Enabled = False
            cmdBack.Enabled = False
        End If
    End Sub

    Private Sub setChartLanguage()
        If com.sap.bi.et.Communication.CommunicationFactory.SAPConnection Is Nothing Then
            Return
        End If
        Dim lLanguage As String = com.sap.bi.et.Communication.CommunicationFactory.SAPConnection.BWLanguage
        ' A connection that reports no language falls back to "EN". With no connection at all, the
        ' control's language is left unchanged.
        If lLanguage = String.Empty Then
            lLanguage = "EN"
        End If
        ocxChartControl.Language = lLanguage
    End Sub

    Private Sub PubChartFormN_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resetting the flag on each load means a reused instance asks about saving again.
        mDeliberateClosing = False
    End Sub
End Class
