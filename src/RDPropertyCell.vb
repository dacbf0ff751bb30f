' Property panel for a cell element: Initialize binds the element through the base class, sets the
' captions, then hides the cell group box and disables the indent spinner.
Imports com.sap.bi.et.common.appl

Partial Public Class RDPropertyCell
    Inherits RDPropertyRDbElement

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        InitializingJustNow = True
        Me.InitializeBase(iRDbElement)

        Label1.Text = RDCommon.GetTextFromBW("403", "Indent", "", "", "", "")  'Indent
        GroupBox2.Text = RDCommon.GetTextFromBW("409", "Cell", "", "", "", "")  'Cell
        GroupBox2.Visible = False
        NumericUpDownExt2.Enabled = False
        InitializingJustNow = False
    End Sub

    Private Sub NumericUpDownExt2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownExt2.ValueChanged
        ' Ignores value changes raised while Initialize is setting up the controls.
        If InitializingJustNow Then
            Return
        End If

        Log.Debug.Fail("not implemented", "")
    End Sub
End Class
