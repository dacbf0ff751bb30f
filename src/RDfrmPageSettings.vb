' Page settings dialog: OK stores the theme named in the style combo box as a shared report
' setting and closes, while Cancel closes without changing it.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.MessageBox
Imports com.sap.bi.et.common
Imports com.sap.bi.et.exceptionhandler

Public Class RDfrmPageSettings
    Inherits System.Windows.Forms.Form

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Sub initDialog()

    End Sub

    Private Sub ButtonOk_click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click

        ' The combo box's displayed text is what gets passed to BExThemes.Theme.
        RDReportCommon.userSelectedTheme = com.sap.bi.et.common.BExThemes.Theme(cmbStyleCombo.Text)
        ' Setting DialogResult before Close lets a caller using ShowDialog tell OK from Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub ButtonCancel_click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

End Class
