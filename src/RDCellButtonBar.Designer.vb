Partial Public Class RDCellButtonBar
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components Is Nothing = False Then
                components.Dispose()
            End If
        End If
        If Me.pTextbox.Visible Then
            Dim temp As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            SaveTextEdit()
            RDCommon.SuppressEvents = temp
        End If

        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pTextbox As System.Windows.Forms.TextBox

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pTextbox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'pTextbox
        '
        Me.pTextbox.AcceptsReturn = True
        Me.pTextbox.Location = New System.Drawing.Point(56, 0)
        Me.pTextbox.Multiline = True
        Me.pTextbox.Name = "pTextbox"
        Me.pTextbox.TabIndex = 1
        Me.pTextbox.Text = "TextBox1"
        Me.pTextbox.Visible = False
        '
        'RDCellButtonBar
        '
        Me.Controls.Add(Me.pTextbox)
        Me.Name = "RDCellButtonBar"
        Me.Size = New System.Drawing.Size(272, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
