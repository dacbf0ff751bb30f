Partial Class RDChartDialoag
#Region "Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDChartDialoag))
        Me.AxChartControl2 = New AxSAPCHARTCONTROLLib.AxChartControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdFinish = New System.Windows.Forms.Button
        Me.cmdDesigner = New System.Windows.Forms.Button
        CType(Me.AxChartControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AxChartControl2
        '
        Me.AxChartControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxChartControl2.Enabled = True
        Me.AxChartControl2.Location = New System.Drawing.Point(0, 0)
        Me.AxChartControl2.Name = "AxChartControl2"
        Me.AxChartControl2.OcxState = CType(resources.GetObject("AxChartControl2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxChartControl2.Size = New System.Drawing.Size(690, 399)
        Me.AxChartControl2.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdDesigner)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdBack)
        Me.GroupBox1.Controls.Add(Me.cmdNext)
        Me.GroupBox1.Controls.Add(Me.cmdFinish)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 359)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(690, 40)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdCancel.Location = New System.Drawing.Point(375, 16)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 21)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdBack
        '
        Me.cmdBack.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdBack.Location = New System.Drawing.Point(455, 16)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(80, 21)
        Me.cmdBack.TabIndex = 6
        Me.cmdBack.Text = "Back"
        '
        'cmdNext
        '
        Me.cmdNext.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdNext.Location = New System.Drawing.Point(535, 16)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(80, 21)
        Me.cmdNext.TabIndex = 5
        Me.cmdNext.Text = "Next"
        '
        'cmdFinish
        '
        Me.cmdFinish.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdFinish.Location = New System.Drawing.Point(615, 16)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(72, 21)
        Me.cmdFinish.TabIndex = 7
        Me.cmdFinish.Text = "Finish"
        '
        'cmdDesigner
        '
        Me.cmdDesigner.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdDesigner.Location = New System.Drawing.Point(295, 16)
        Me.cmdDesigner.Name = "cmdDesigner"
        Me.cmdDesigner.Size = New System.Drawing.Size(80, 21)
        Me.cmdDesigner.TabIndex = 9
        Me.cmdDesigner.Text = "Designer"
        '
        'RDChartDialoag
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(690, 399)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.AxChartControl2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "RDChartDialoag"
        Me.Text = "RDChartDialoag"
        CType(Me.AxChartControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents AxChartControl2 As AxSAPCHARTCONTROLLib.AxChartControl
    Friend WithEvents cmdDesigner As System.Windows.Forms.Button
#End Region
End Class
