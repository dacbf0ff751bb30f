''' <summary>
''' Edits a row element's height. Initialize labels the controls, caps the position spinner at the
''' parent pattern's row count and loads the height. A user change then writes the height back and
''' requests a row-height redraw of the corresponding block.
''' </summary>
Public Class RDPropertyRow

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        InitializingJustNow = True
        InitializeBase(iRDbElement)
        grpRow.Text = RDCommon.GetTextFromBW("015", "Row", "", "", "", "")
        lblHeight.Text = RDCommon.GetTextFromBW("406", "Height", "", "", "", "")
        numPosition.Maximum = RDReportCommon.cRDRowPattern(iRDbElement.Parent).GetRows.Count
        numHeight.Value = RDReportCommon.cRDRow(pRDbElement).Height
        numHeight.Increment = 1
        numHeight.Minimum = 1
        InitializingJustNow = False
    End Sub

    Private Sub numHeight_ValueChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles numHeight.ValueChanged
        ' Skips the value changes raised while Initialize sets the controls.
        If InitializingJustNow Then Exit Sub
        RDReportCommon.cRDRow(pRDbElement).Height = CType(numHeight.Value, Integer)
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.cRowHeight, Me.pRDbElement.GetCorrespondingBlock, Nothing)
    End Sub

End Class
