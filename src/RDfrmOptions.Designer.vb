Partial Class RDfrmOptions
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BExBCDlgButtonBar1 As BExBCDlgButtonBar
    Friend WithEvents TabControlAdv1 As Syncfusion.Windows.Forms.Tools.TabControlAdv
    Friend WithEvents TabPageAdv1 As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkTrace As System.Windows.Forms.CheckBox
    Friend WithEvents lblTraceLevel As System.Windows.Forms.Label
    Friend WithEvents cmbTraceLevel As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDfrmOptions))
        Me.BExBCDlgButtonBar1 = New com.sap.bi.et.ReportDesigner.BExBCDlgButtonBar
        Me.TabControlAdv1 = New Syncfusion.Windows.Forms.Tools.TabControlAdv
        Me.TabPageAdv1 = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbTraceLevel = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.lblTraceLevel = New System.Windows.Forms.Label
        Me.chkTrace = New System.Windows.Forms.CheckBox
        CType(Me.TabControlAdv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlAdv1.SuspendLayout()
        Me.TabPageAdv1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cmbTraceLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BExBCDlgButtonBar1
        '
        Me.BExBCDlgButtonBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BExBCDlgButtonBar1.Location = New System.Drawing.Point(0, 358)
        Me.BExBCDlgButtonBar1.Name = "BExBCDlgButtonBar1"
        Me.BExBCDlgButtonBar1.Size = New System.Drawing.Size(400, 32)
        Me.BExBCDlgButtonBar1.TabIndex = 0
        '
        'TabControlAdv1
        '
        Me.TabControlAdv1.Controls.Add(Me.TabPageAdv1)
        Me.TabControlAdv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlAdv1.FocusOnTabClick = False
        Me.TabControlAdv1.Location = New System.Drawing.Point(0, 0)
        Me.TabControlAdv1.Name = "TabControlAdv1"
        Me.TabControlAdv1.Size = New System.Drawing.Size(400, 358)
        Me.TabControlAdv1.TabIndex = 1
        Me.TabControlAdv1.ThemesEnabled = True
        '
        'TabPageAdv1
        '
        Me.TabPageAdv1.Controls.Add(Me.GroupBox1)
        Me.TabPageAdv1.Location = New System.Drawing.Point(3, 28)
        Me.TabPageAdv1.Name = "TabPageAdv1"
        Me.TabPageAdv1.Size = New System.Drawing.Size(393, 326)
        Me.TabPageAdv1.TabIndex = 0
        Me.TabPageAdv1.Text = "General"
        Me.TabPageAdv1.ThemesEnabled = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox1.Controls.Add(Me.cmbTraceLevel)
        Me.GroupBox1.Controls.Add(Me.lblTraceLevel)
        Me.GroupBox1.Controls.Add(Me.chkTrace)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 88)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Trace"
        '
        'cmbTraceLevel
        '
        Me.cmbTraceLevel.FlatStyle = Syncfusion.Windows.Forms.Tools.ComboFlatStyle.Standard
        Me.cmbTraceLevel.IgnoreThemeBackground = True
        Me.cmbTraceLevel.Items.AddRange(New Object() {"1", "2", "3"})
        Me.cmbTraceLevel.Location = New System.Drawing.Point(104, 56)
        Me.cmbTraceLevel.Name = "cmbTraceLevel"
        Me.cmbTraceLevel.Size = New System.Drawing.Size(40, 21)
        Me.cmbTraceLevel.TabIndex = 2
        '
        'lblTraceLevel
        '
        Me.lblTraceLevel.Location = New System.Drawing.Point(16, 56)
        Me.lblTraceLevel.Name = "lblTraceLevel"
        Me.lblTraceLevel.Size = New System.Drawing.Size(80, 16)
        Me.lblTraceLevel.TabIndex = 1
        Me.lblTraceLevel.Text = "TraceLevel"
        '
        'chkTrace
        '
        Me.chkTrace.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTrace.Location = New System.Drawing.Point(16, 24)
        Me.chkTrace.Name = "chkTrace"
        Me.chkTrace.TabIndex = 0
        Me.chkTrace.Text = "Activate Trace"
        '
        'RDfrmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 390)
        Me.Controls.Add(Me.TabControlAdv1)
        Me.Controls.Add(Me.BExBCDlgButtonBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RDfrmOptions"
        Me.Text = "Report Designer Options"
        CType(Me.TabControlAdv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlAdv1.ResumeLayout(False)
        Me.TabPageAdv1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.cmbTraceLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
