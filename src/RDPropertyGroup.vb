''' <summary>
''' Property panel for a group with two check boxes, repeat header and keep group together.
''' Initialize fills them from the group, and each change writes back to the group and requests a
''' row-height and element-changed redraw.
''' </summary>
Public Class RDPropertyGroup
    Inherits RDPropertyRDbElement
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        ' Setting the Checked values below fires CheckedChanged, and this flag makes both handlers
        ' return without writing to the group.
        InitializingJustNow = True
        InitializeBase(iRDbElement)
        chkRepeatHeader.Text = RDCommon.GetTextFromBW("432", "Repeat Header", "", "", "", "")
        chkKeepGroupTogether.Text = RDCommon.GetTextFromBW("433", "Keep Group together", "", "", "", "")

        chkRepeatHeader.Checked = RDReportCommon.cRDGroup(Me.pRDbElement).RepeatHeader
        ' Detail groups still show their repeat-header value but cannot change it.
        chkRepeatHeader.Enabled = Not RDReportCommon.cRDGroup(Me.pRDbElement).isDetail
        chkKeepGroupTogether.Checked = RDReportCommon.cRDGroup(Me.pRDbElement).KeepGroupTogether

        InitializingJustNow = False
    End Sub

    Private Sub chkRepeatHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeatHeader.CheckedChanged
        If InitializingJustNow Then Return
        RDReportCommon.cRDGroup(Me.pRDbElement).RepeatHeader = chkRepeatHeader.Checked
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.rdrmRowHeight Or RDCommon.RedrawMode.rdrmElementChanged, Me.pRDbElement, Nothing)
    End Sub

    Private Sub chkKeepGroupTogether_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepGroupTogether.CheckedChanged
        If InitializingJustNow Then Return
        RDReportCommon.cRDGroup(Me.pRDbElement).KeepGroupTogether = chkKeepGroupTogether.Checked
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.rdrmRowHeight Or RDCommon.RedrawMode.rdrmElementChanged, Me.pRDbElement, Nothing)
    End Sub
End Class
