Partial Class RDGridStatic
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'DO NOT MODIFY IT WITH THE CODE EDITOR OR YOU MAY LOSE WHAT YOU HAVE DONE THERE!
    Friend WithEvents RDGrid1 As RDGrid
    Friend WithEvents PnlSpacerLeft As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RDGrid1 = New RDGrid
        Me.PnlSpacerLeft = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'RDGrid1
        '
        Me.RDGrid1.AllowDrop = True
        Me.RDGrid1.CurrentSelection = Nothing
        Me.RDGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RDGrid1.Location = New System.Drawing.Point(90, 0)
        Me.RDGrid1.Name = "RDGrid1"
        Me.RDGrid1.Size = New System.Drawing.Size(574, 150)
        Me.RDGrid1.TabIndex = 3
        '
        'PnlSpacerLeft
        '
        Me.PnlSpacerLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlSpacerLeft.Location = New System.Drawing.Point(0, 0)
        Me.PnlSpacerLeft.Name = "PnlSpacerLeft"
        Me.PnlSpacerLeft.Size = New System.Drawing.Size(90, 150)
        Me.PnlSpacerLeft.TabIndex = 4
        '
        'RDGridStatic
        '
        Me.Controls.Add(Me.RDGrid1)
        Me.Controls.Add(Me.PnlSpacerLeft)
        Me.Name = "RDGridStatic"
        Me.Size = New System.Drawing.Size(664, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
