' Property panel that shows and edits a row pattern's page-break-before and page-break-after
' flags. Initialize loads the element, caps the position spinner at the parent section's
' row-pattern count, labels and checks both boxes, and clears and disables them for header/footer
' blocks. The InitializingJustNow flag holds during that load so the CheckedChanged handlers don't
' write back. Otherwise each handler copies its box to the row pattern and requests a grid and
' property-grid redraw.
Imports com.sap.bi.et.common.appl

Public Class RDPropertyRowPattern

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

	Public Overrides Sub Initialize(byval iRDbElement as IRD_Element)
		' Set before any checkbox changes, so the programmatic updates below don't reach the
		' element.
		InitializingJustNow = True

		InitializeBase(iRDbElement)
		If Not iRDbElement.Parent Is Nothing Then
			' For example, a section with 3 row patterns allows positions up to 3.
			NumPosition.Maximum = cRDSection(iRDbElement.Parent).RowPatterns.Count
		Else
			Log.Debug.Fail("when?", "")
		End If

		chkPageBreakBefore.Text = RDCommon.GetTextFromBW("411", "Perform Pagebreak before", "", "", "", "")
		chkpagebreakafter.Text = RDCommon.GetTextFromBW("412", "Perform Pagebreak after", "", "", "", "")

        chkpagebreakafter.Checked = ( cRDRowPattern(pRDbElement).PageBreakAfter )
        chkPageBreakBefore.Checked = ( cRDRowPattern(pRDbElement).PageBreakBefore )


        ' Both boxes are cleared and disabled here, but since the guard is still set, the
        ' element's stored flags keep their values.
        If iRDbElement.GetCorrespondingBlock.BlockType = "HeaderFooter" Then
            chkPageBreakBefore.Checked = False
            chkPageBreakBefore.Enabled = False

            chkpagebreakafter.Checked = False
            chkpagebreakafter.Enabled = False
        End If

        InitializingJustNow = False
	End Sub

    Private Sub chkpagebreakafter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkpagebreakafter.CheckedChanged
        ' Ignores changes made while Initialize fills the boxes.
        If InitializingJustNow Then Exit Sub
        cRDRowPattern(pRDbElement).PageBreakAfter = chkpagebreakafter.Checked
        OnElementChanged(RDCommon.RedrawMode.GridLayout Or RDCommon.RedrawMode.PropertyGridLevel, pRDbElement, Nothing)
    End Sub

    Private Sub chkPageBreakBefore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPageBreakBefore.CheckedChanged
        If InitializingJustNow Then Exit Sub
        cRDRowPattern(pRDbElement).PageBreakBefore = chkPageBreakBefore.Checked
        OnElementChanged(RDCommon.RedrawMode.GridLayout Or RDCommon.RedrawMode.PropertyGridLevel, pRDbElement, Nothing)
    End Sub
End Class
