' A dialog that fills a combo box with the theme names and preselects the user's current theme. OK
' and Cancel set DialogResult and close it.
Option Strict Off
Option Explicit On 

Imports com.sap.bi.et.common

Public Class RDStyleDialog

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub initDialog()
        Dim themename As String
        For Each themename In BExThemes.Themes
            Me.cmbStyleCombo.Items.Add(themename)
        Next
        ' When no theme is chosen yet, the default theme is written into the shared setting, not
        ' just shown in the combo box.
        If RDReportCommon.userSelectedTheme Is Nothing Then
            RDReportCommon.userSelectedTheme = BExThemes.Theme(BExThemes.DefaultTheme)
        End If

        Me.cmbStyleCombo.SelectedItem = RDReportCommon.userSelectedTheme.Name

        Me.BringToFront()
    End Sub

    Private Sub ButtonOk_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
