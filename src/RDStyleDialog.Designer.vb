Partial Class RDStyleDialog
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    'Hinweis:  Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.

    Friend WithEvents StyleLabel As System.Windows.Forms.Label
    Friend WithEvents cmbStyleCombo As System.Windows.Forms.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.StyleLabel = New System.Windows.Forms.Label
        Me.cmbStyleCombo = New System.Windows.Forms.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'StyleLabel
        '
        Me.StyleLabel.Location = New System.Drawing.Point(24, 24)
        Me.StyleLabel.Name = "StyleLabel"
        Me.StyleLabel.Size = New System.Drawing.Size(96, 16)
        Me.StyleLabel.TabIndex = 1
        Me.StyleLabel.Text = "Style"
        '
        'cmbStyleCombo
        '
        Me.cmbStyleCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStyleCombo.Location = New System.Drawing.Point(144, 24)
        Me.cmbStyleCombo.Name = "cmbStyleCombo"
        Me.cmbStyleCombo.Size = New System.Drawing.Size(168, 21)
        Me.cmbStyleCombo.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(144, 64)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(232, 64)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'RDStyleDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(320, 102)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.cmbStyleCombo)
        Me.Controls.Add(Me.StyleLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RDStyleDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "StyleDialog"
        Me.ResumeLayout(False)

    End Sub

End Class
