Partial Class RDHierCellLabel
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The cell outlives its label when the page is built again, so the label stops listening to it.
        If disposing Then Cell = Nothing
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pctContent As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDHierCellLabel))
        Me.pctContent = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'pctContent
        '
        Me.pctContent.Location = New System.Drawing.Point(0, 0)
        Me.pctContent.Name = "pctContent"
        Me.pctContent.Size = New System.Drawing.Size(160, 16)
        Me.pctContent.TabIndex = 0
        Me.pctContent.TabStop = False
        '
        'RDHierCellLabel
        '
        Me.Controls.Add(Me.pctContent)
        Me.Name = "RDHierCellLabel"
        Me.Size = New System.Drawing.Size(160, 16)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
