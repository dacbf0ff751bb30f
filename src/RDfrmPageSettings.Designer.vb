Option Strict Off
Option Explicit On
Partial Class RDfrmPageSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents grpPageSetup As System.Windows.Forms.GroupBox
    Friend WithEvents lblPageHeight As System.Windows.Forms.Label
    Friend WithEvents ctlPageHeight As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents ctlPageWidth As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents lblPageWidth As System.Windows.Forms.Label
    Friend WithEvents ddb As System.Windows.Forms.ComboBox
    Friend WithEvents lblPageSize As System.Windows.Forms.Label
    Friend WithEvents grpPortalStyle As System.Windows.Forms.GroupBox
    Friend WithEvents cmbStyleCombo As System.Windows.Forms.ComboBox
    Friend WithEvents StyleLabel As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpPageSetup = New System.Windows.Forms.GroupBox
        Me.lblPageSize = New System.Windows.Forms.Label
        Me.ddb = New System.Windows.Forms.ComboBox
        Me.ctlPageWidth = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblPageWidth = New System.Windows.Forms.Label
        Me.ctlPageHeight = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblPageHeight = New System.Windows.Forms.Label
        Me.grpPortalStyle = New System.Windows.Forms.GroupBox
        Me.cmbStyleCombo = New System.Windows.Forms.ComboBox
        Me.StyleLabel = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.grpPageSetup.SuspendLayout()
        CType(Me.ctlPageWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlPageHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPortalStyle.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPageSetup
        '
        Me.grpPageSetup.Controls.Add(Me.lblPageSize)
        Me.grpPageSetup.Controls.Add(Me.ddb)
        Me.grpPageSetup.Controls.Add(Me.ctlPageWidth)
        Me.grpPageSetup.Controls.Add(Me.lblPageWidth)
        Me.grpPageSetup.Controls.Add(Me.ctlPageHeight)
        Me.grpPageSetup.Controls.Add(Me.lblPageHeight)
        Me.grpPageSetup.Location = New System.Drawing.Point(8, 16)
        Me.grpPageSetup.Name = "grpPageSetup"
        Me.grpPageSetup.Size = New System.Drawing.Size(288, 112)
        Me.grpPageSetup.TabIndex = 0
        Me.grpPageSetup.TabStop = False
        Me.grpPageSetup.Text = "Page Setup"
        '
        'lblPageSize
        '
        Me.lblPageSize.Location = New System.Drawing.Point(8, 80)
        Me.lblPageSize.Name = "lblPageSize"
        Me.lblPageSize.Size = New System.Drawing.Size(104, 23)
        Me.lblPageSize.TabIndex = 5
        Me.lblPageSize.Text = "Page Size:"
        '
        'ddb
        '
        Me.ddb.Enabled = False
        Me.ddb.Items.AddRange(New Object() {"Legal", "Letter", "Din A4", "Din A5"})
        Me.ddb.Location = New System.Drawing.Point(112, 80)
        Me.ddb.Name = "ddb"
        Me.ddb.Size = New System.Drawing.Size(168, 21)
        Me.ddb.TabIndex = 4
        Me.ddb.Text = "Din A4"
        '
        'ctlPageWidth
        '
        Me.ctlPageWidth.BorderColor = System.Drawing.Color.Black
        Me.ctlPageWidth.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.ctlPageWidth.Location = New System.Drawing.Point(112, 48)
        Me.ctlPageWidth.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.ctlPageWidth.Name = "ctlPageWidth"
        Me.ctlPageWidth.Size = New System.Drawing.Size(56, 20)
        Me.ctlPageWidth.TabIndex = 3
        Me.ctlPageWidth.ThemesEnabled = True
        '
        'lblPageWidth
        '
        Me.lblPageWidth.Location = New System.Drawing.Point(8, 48)
        Me.lblPageWidth.Name = "lblPageWidth"
        Me.lblPageWidth.Size = New System.Drawing.Size(104, 23)
        Me.lblPageWidth.TabIndex = 2
        Me.lblPageWidth.Text = "Page Width (px):"
        '
        'ctlPageHeight
        '
        Me.ctlPageHeight.BorderColor = System.Drawing.Color.Black
        Me.ctlPageHeight.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.ctlPageHeight.Location = New System.Drawing.Point(112, 24)
        Me.ctlPageHeight.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.ctlPageHeight.Name = "ctlPageHeight"
        Me.ctlPageHeight.Size = New System.Drawing.Size(56, 20)
        Me.ctlPageHeight.TabIndex = 1
        Me.ctlPageHeight.ThemesEnabled = True
        '
        'lblPageHeight
        '
        Me.lblPageHeight.Location = New System.Drawing.Point(8, 24)
        Me.lblPageHeight.Name = "lblPageHeight"
        Me.lblPageHeight.Size = New System.Drawing.Size(104, 23)
        Me.lblPageHeight.TabIndex = 0
        Me.lblPageHeight.Text = "Page Height (px):"
        '
        'grpPortalStyle
        '
        Me.grpPortalStyle.Controls.Add(Me.cmbStyleCombo)
        Me.grpPortalStyle.Controls.Add(Me.StyleLabel)
        Me.grpPortalStyle.Location = New System.Drawing.Point(8, 136)
        Me.grpPortalStyle.Name = "grpPortalStyle"
        Me.grpPortalStyle.Size = New System.Drawing.Size(288, 56)
        Me.grpPortalStyle.TabIndex = 1
        Me.grpPortalStyle.TabStop = False
        Me.grpPortalStyle.Text = "Portal Styles"
        '
        'cmbStyleCombo
        '
        Me.cmbStyleCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStyleCombo.Location = New System.Drawing.Point(112, 24)
        Me.cmbStyleCombo.Name = "cmbStyleCombo"
        Me.cmbStyleCombo.Size = New System.Drawing.Size(168, 21)
        Me.cmbStyleCombo.TabIndex = 4
        '
        'StyleLabel
        '
        Me.StyleLabel.Location = New System.Drawing.Point(8, 24)
        Me.StyleLabel.Name = "StyleLabel"
        Me.StyleLabel.Size = New System.Drawing.Size(104, 16)
        Me.StyleLabel.TabIndex = 3
        Me.StyleLabel.Text = "Style"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(216, 200)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(128, 200)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "OK"
        '
        'RDfrmPageSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 230)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpPortalStyle)
        Me.Controls.Add(Me.grpPageSetup)
        Me.Name = "RDfrmPageSettings"
        Me.Text = "RDfrmPageSettings"
        Me.grpPageSetup.ResumeLayout(False)
        CType(Me.ctlPageWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlPageHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPortalStyle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
