Partial Class RDPropertyCellComp
    Inherits RDPropertyRDbElement

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents grpImg As System.Windows.Forms.GroupBox
    Friend WithEvents btnChart As System.Windows.Forms.Button
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents nmcHeight As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents nmcWidth As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents chkKeepRatio As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMainSpecific As System.Windows.Forms.Panel
    Friend WithEvents pnlMainSpecificTopLine As System.Windows.Forms.Panel
    Friend WithEvents pnlMainComponent As System.Windows.Forms.Panel
    Friend WithEvents pnlMainComponentTopLine As System.Windows.Forms.Panel
    Friend WithEvents grpSpecificText As System.Windows.Forms.GroupBox
    Friend WithEvents grpSpecificChart As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChangeDataProvider As System.Windows.Forms.Button
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents cmbDataProvider As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataProviderChart As System.Windows.Forms.Label
    Friend WithEvents lblCustomizing As System.Windows.Forms.Label
    Friend WithEvents lblAddDataprovider As System.Windows.Forms.Label
    Friend WithEvents btnMimeSelect As System.Windows.Forms.Button
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.txtText = New System.Windows.Forms.TextBox
        Me.grpSpecificText = New System.Windows.Forms.GroupBox
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.btnMimeSelect = New System.Windows.Forms.Button
        Me.lblType = New System.Windows.Forms.Label
        Me.grpImg = New System.Windows.Forms.GroupBox
        Me.chkKeepRatio = New System.Windows.Forms.CheckBox
        Me.lblWidth = New System.Windows.Forms.Label
        Me.lblHeight = New System.Windows.Forms.Label
        Me.nmcHeight = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.nmcWidth = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.btnChart = New System.Windows.Forms.Button
        Me.pnlMainSpecific = New System.Windows.Forms.Panel
        Me.grpSpecificChart = New System.Windows.Forms.GroupBox
        Me.lblSpacer = New System.Windows.Forms.Label
        Me.lblDataProviderChart = New System.Windows.Forms.Label
        Me.cmbDataProvider = New System.Windows.Forms.ComboBox
        Me.cmdChangeDataProvider = New System.Windows.Forms.Button
        Me.lblCustomizing = New System.Windows.Forms.Label
        Me.lblAddDataprovider = New System.Windows.Forms.Label
        Me.pnlMainSpecificTopLine = New System.Windows.Forms.Panel
        Me.pnlMainComponent = New System.Windows.Forms.Panel
        Me.pnlMainComponentTopLine = New System.Windows.Forms.Panel
        Me.grpSpecificText.SuspendLayout()
        Me.grpImg.SuspendLayout()
        CType(Me.nmcHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmcWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainSpecific.SuspendLayout()
        Me.grpSpecificChart.SuspendLayout()
        Me.pnlMainComponent.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(5, 18)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(70, 20)
        Me.lblText.TabIndex = 3
        Me.lblText.Text = "Text/URL:"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtText
        '
        Me.txtText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtText.Location = New System.Drawing.Point(5, 40)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(170, 35)
        Me.txtText.TabIndex = 4
        Me.txtText.Text = "213 124 12 4 124 12 4 124 12 44 114 14 4 14 "
        '
        'grpSpecificText
        '
        Me.grpSpecificText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSpecificText.Controls.Add(Me.cmbType)
        Me.grpSpecificText.Controls.Add(Me.btnMimeSelect)
        Me.grpSpecificText.Controls.Add(Me.lblText)
        Me.grpSpecificText.Controls.Add(Me.txtText)
        Me.grpSpecificText.Controls.Add(Me.lblType)
        Me.grpSpecificText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSpecificText.Location = New System.Drawing.Point(5, 10)
        Me.grpSpecificText.Name = "grpSpecificText"
        Me.grpSpecificText.Size = New System.Drawing.Size(180, 105)
        Me.grpSpecificText.TabIndex = 5
        Me.grpSpecificText.TabStop = False
        Me.grpSpecificText.Text = "Specific"
        '
        'cmbType
        '
        Me.cmbType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.Location = New System.Drawing.Point(85, 80)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(90, 21)
        Me.cmbType.TabIndex = 6
        '
        'btnMimeSelect
        '
        Me.btnMimeSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMimeSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMimeSelect.Location = New System.Drawing.Point(85, 16)
        Me.btnMimeSelect.Name = "btnMimeSelect"
        Me.btnMimeSelect.Size = New System.Drawing.Size(90, 22)
        Me.btnMimeSelect.TabIndex = 5
        Me.btnMimeSelect.Text = "Select ..."
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(5, 80)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(70, 20)
        Me.lblType.TabIndex = 3
        Me.lblType.Text = "Type"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpImg
        '
        Me.grpImg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImg.Controls.Add(Me.chkKeepRatio)
        Me.grpImg.Controls.Add(Me.lblWidth)
        Me.grpImg.Controls.Add(Me.lblHeight)
        Me.grpImg.Controls.Add(Me.nmcHeight)
        Me.grpImg.Controls.Add(Me.nmcWidth)
        Me.grpImg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpImg.Location = New System.Drawing.Point(5, 10)
        Me.grpImg.Name = "grpImg"
        Me.grpImg.Size = New System.Drawing.Size(180, 100)
        Me.grpImg.TabIndex = 6
        Me.grpImg.TabStop = False
        Me.grpImg.Text = "Component"
        '
        'chkKeepRatio
        '
        Me.chkKeepRatio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkKeepRatio.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkKeepRatio.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkKeepRatio.Location = New System.Drawing.Point(5, 75)
        Me.chkKeepRatio.Name = "chkKeepRatio"
        Me.chkKeepRatio.Size = New System.Drawing.Size(170, 20)
        Me.chkKeepRatio.TabIndex = 8
        Me.chkKeepRatio.Text = "Keep Ratio"
        '
        'lblWidth
        '
        Me.lblWidth.Location = New System.Drawing.Point(5, 24)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(80, 20)
        Me.lblWidth.TabIndex = 5
        Me.lblWidth.Text = "Width"
        Me.lblWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeight
        '
        Me.lblHeight.Location = New System.Drawing.Point(5, 48)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(80, 20)
        Me.lblHeight.TabIndex = 4
        Me.lblHeight.Text = "Height"
        Me.lblHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nmcHeight
        '
        Me.nmcHeight.BorderColor = System.Drawing.Color.Black
        Me.nmcHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmcHeight.Location = New System.Drawing.Point(90, 50)
        Me.nmcHeight.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmcHeight.Name = "nmcHeight"
        Me.nmcHeight.Size = New System.Drawing.Size(60, 20)
        Me.nmcHeight.TabIndex = 10
        Me.nmcHeight.ThemesEnabled = True
        '
        'nmcWidth
        '
        Me.nmcWidth.BorderColor = System.Drawing.Color.Black
        Me.nmcWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmcWidth.Location = New System.Drawing.Point(90, 25)
        Me.nmcWidth.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmcWidth.Name = "nmcWidth"
        Me.nmcWidth.Size = New System.Drawing.Size(60, 20)
        Me.nmcWidth.TabIndex = 11
        Me.nmcWidth.ThemesEnabled = True
        '
        'btnChart
        '
        Me.btnChart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChart.Location = New System.Drawing.Point(150, 80)
        Me.btnChart.Name = "btnChart"
        Me.btnChart.Size = New System.Drawing.Size(22, 22)
        Me.btnChart.TabIndex = 12
        Me.btnChart.Text = "..."
        '
        'pnlMainSpecific
        '
        Me.pnlMainSpecific.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainSpecific.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainSpecific.Controls.Add(Me.grpSpecificText)
        Me.pnlMainSpecific.Controls.Add(Me.grpSpecificChart)
        Me.pnlMainSpecific.Controls.Add(Me.pnlMainSpecificTopLine)
        Me.pnlMainSpecific.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainSpecific.Name = "pnlMainSpecific"
        Me.pnlMainSpecific.Size = New System.Drawing.Size(190, 120)
        Me.pnlMainSpecific.TabIndex = 5
        '
        'grpSpecificChart
        '
        Me.grpSpecificChart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSpecificChart.Controls.Add(Me.lblSpacer)
        Me.grpSpecificChart.Controls.Add(Me.lblDataProviderChart)
        Me.grpSpecificChart.Controls.Add(Me.cmbDataProvider)
        Me.grpSpecificChart.Controls.Add(Me.btnChart)
        Me.grpSpecificChart.Controls.Add(Me.cmdChangeDataProvider)
        Me.grpSpecificChart.Controls.Add(Me.lblCustomizing)
        Me.grpSpecificChart.Controls.Add(Me.lblAddDataprovider)
        Me.grpSpecificChart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSpecificChart.Location = New System.Drawing.Point(5, 10)
        Me.grpSpecificChart.Name = "grpSpecificChart"
        Me.grpSpecificChart.Size = New System.Drawing.Size(180, 105)
        Me.grpSpecificChart.TabIndex = 5
        Me.grpSpecificChart.TabStop = False
        Me.grpSpecificChart.Text = "Specific Chart"
        Me.grpSpecificChart.Visible = False
        '
        'lblSpacer
        '
        Me.lblSpacer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpacer.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblSpacer.Location = New System.Drawing.Point(5, 75)
        Me.lblSpacer.Name = "lblSpacer"
        Me.lblSpacer.Size = New System.Drawing.Size(170, 1)
        Me.lblSpacer.TabIndex = 15
        '
        'lblDataProviderChart
        '
        Me.lblDataProviderChart.Location = New System.Drawing.Point(5, 20)
        Me.lblDataProviderChart.Name = "lblDataProviderChart"
        Me.lblDataProviderChart.Size = New System.Drawing.Size(80, 21)
        Me.lblDataProviderChart.TabIndex = 14
        Me.lblDataProviderChart.Text = "Data Provider"
        Me.lblDataProviderChart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDataProvider
        '
        Me.cmbDataProvider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDataProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataProvider.Location = New System.Drawing.Point(85, 20)
        Me.cmbDataProvider.Name = "cmbDataProvider"
        Me.cmbDataProvider.Size = New System.Drawing.Size(90, 21)
        Me.cmbDataProvider.TabIndex = 13
        '
        'cmdChangeDataProvider
        '
        Me.cmdChangeDataProvider.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChangeDataProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdChangeDataProvider.Location = New System.Drawing.Point(150, 50)
        Me.cmdChangeDataProvider.Name = "cmdChangeDataProvider"
        Me.cmdChangeDataProvider.Size = New System.Drawing.Size(22, 22)
        Me.cmdChangeDataProvider.TabIndex = 12
        Me.cmdChangeDataProvider.Text = "..."
        '
        'lblCustomizing
        '
        Me.lblCustomizing.Location = New System.Drawing.Point(5, 80)
        Me.lblCustomizing.Name = "lblCustomizing"
        Me.lblCustomizing.Size = New System.Drawing.Size(145, 20)
        Me.lblCustomizing.TabIndex = 14
        Me.lblCustomizing.Text = "Edit Chart"
        Me.lblCustomizing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAddDataprovider
        '
        Me.lblAddDataprovider.Location = New System.Drawing.Point(5, 50)
        Me.lblAddDataprovider.Name = "lblAddDataprovider"
        Me.lblAddDataprovider.Size = New System.Drawing.Size(145, 20)
        Me.lblAddDataprovider.TabIndex = 14
        Me.lblAddDataprovider.Text = "Add Dataprovider"
        Me.lblAddDataprovider.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMainSpecificTopLine
        '
        Me.pnlMainSpecificTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainSpecificTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainSpecificTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainSpecificTopLine.Name = "pnlMainSpecificTopLine"
        Me.pnlMainSpecificTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainSpecificTopLine.TabIndex = 0
        '
        'pnlMainComponent
        '
        Me.pnlMainComponent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainComponent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainComponent.Controls.Add(Me.pnlMainComponentTopLine)
        Me.pnlMainComponent.Controls.Add(Me.grpImg)
        Me.pnlMainComponent.Location = New System.Drawing.Point(5, 285)
        Me.pnlMainComponent.Name = "pnlMainComponent"
        Me.pnlMainComponent.Size = New System.Drawing.Size(190, 115)
        Me.pnlMainComponent.TabIndex = 5
        '
        'pnlMainComponentTopLine
        '
        Me.pnlMainComponentTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainComponentTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainComponentTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainComponentTopLine.Name = "pnlMainComponentTopLine"
        Me.pnlMainComponentTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainComponentTopLine.TabIndex = 0
        '
        'RDPropertyCellComp
        '
        Me.Controls.Add(Me.pnlMainComponent)
        Me.Controls.Add(Me.pnlMainSpecific)
        Me.Name = "RDPropertyCellComp"
        Me.Size = New System.Drawing.Size(200, 410)
        Me.Controls.SetChildIndex(Me.pnlMainSpecific, 0)
        Me.Controls.SetChildIndex(Me.pnlMainComponent, 0)
        Me.grpSpecificText.ResumeLayout(False)
        Me.grpImg.ResumeLayout(False)
        CType(Me.nmcHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmcWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainSpecific.ResumeLayout(False)
        Me.grpSpecificChart.ResumeLayout(False)
        Me.pnlMainComponent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
