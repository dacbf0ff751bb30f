Imports com.sap.bi.et.common

Partial Class RDPropertyChartComp
	Inherits RDPropertyRDbElement

	'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents grpSpecificChart As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChangeDataProvider As System.Windows.Forms.Button
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents cmbDataProvider As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataProviderChart As System.Windows.Forms.Label
    Friend WithEvents lblCustomizing As System.Windows.Forms.Label
    Friend WithEvents lblAddDataprovider As System.Windows.Forms.Label
    Friend WithEvents chkContextSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents chkResultVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwapAxes As System.Windows.Forms.CheckBox
    Friend WithEvents chkHierNodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkExceptions As System.Windows.Forms.CheckBox
    Friend WithEvents lblSpacer2 As System.Windows.Forms.Label
    Friend WithEvents lblSpacer3 As System.Windows.Forms.Label

    ' Note: the following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
        Me.chkSwapAxes = New System.Windows.Forms.CheckBox
        Me.chkHierNodes = New System.Windows.Forms.CheckBox
        Me.chkExceptions = New System.Windows.Forms.CheckBox
        Me.lblSpacer2 = New System.Windows.Forms.Label
        Me.chkResultVisible = New System.Windows.Forms.CheckBox
        Me.lblSpacer3 = New System.Windows.Forms.Label
        Me.chkContextSensitive = New System.Windows.Forms.CheckBox
        Me.pnlMainSpecificTopLine = New System.Windows.Forms.Panel
        Me.pnlMainComponent = New System.Windows.Forms.Panel
        Me.pnlMainComponentTopLine = New System.Windows.Forms.Panel
        Me.grpImg.SuspendLayout()
        CType(Me.nmcHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmcWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainSpecific.SuspendLayout()
        Me.grpSpecificChart.SuspendLayout()
        Me.pnlMainComponent.SuspendLayout()
        Me.SuspendLayout()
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
        Me.pnlMainSpecific.Controls.Add(Me.grpSpecificChart)
        Me.pnlMainSpecific.Controls.Add(Me.pnlMainSpecificTopLine)
        Me.pnlMainSpecific.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainSpecific.Name = "pnlMainSpecific"
        Me.pnlMainSpecific.Size = New System.Drawing.Size(190, 265)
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
        Me.grpSpecificChart.Controls.Add(Me.chkSwapAxes)
        Me.grpSpecificChart.Controls.Add(Me.chkHierNodes)
        Me.grpSpecificChart.Controls.Add(Me.chkExceptions)
        Me.grpSpecificChart.Controls.Add(Me.lblSpacer2)
        Me.grpSpecificChart.Controls.Add(Me.chkResultVisible)
        Me.grpSpecificChart.Controls.Add(Me.lblSpacer3)
        Me.grpSpecificChart.Controls.Add(Me.chkContextSensitive)
        Me.grpSpecificChart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSpecificChart.Location = New System.Drawing.Point(5, 10)
        Me.grpSpecificChart.Name = "grpSpecificChart"
        Me.grpSpecificChart.Size = New System.Drawing.Size(180, 250)
        Me.grpSpecificChart.TabIndex = 5
        Me.grpSpecificChart.TabStop = False
        Me.grpSpecificChart.Text = "Specific Chart"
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
        Me.lblDataProviderChart.FlatStyle = System.Windows.Forms.FlatStyle.System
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
        Me.lblCustomizing.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCustomizing.Location = New System.Drawing.Point(5, 80)
        Me.lblCustomizing.Name = "lblCustomizing"
        Me.lblCustomizing.Size = New System.Drawing.Size(145, 20)
        Me.lblCustomizing.TabIndex = 14
        Me.lblCustomizing.Text = "Edit Chart"
        Me.lblCustomizing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAddDataprovider
        '
        Me.lblAddDataprovider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAddDataprovider.Location = New System.Drawing.Point(5, 50)
        Me.lblAddDataprovider.Name = "lblAddDataprovider"
        Me.lblAddDataprovider.Size = New System.Drawing.Size(145, 20)
        Me.lblAddDataprovider.TabIndex = 14
        Me.lblAddDataprovider.Text = "Add Dataprovider"
        Me.lblAddDataprovider.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSwapAxes
        '
        Me.chkSwapAxes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSwapAxes.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSwapAxes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSwapAxes.Location = New System.Drawing.Point(5, 135)
        Me.chkSwapAxes.Name = "chkSwapAxes"
        Me.chkSwapAxes.Size = New System.Drawing.Size(170, 20)
        Me.chkSwapAxes.TabIndex = 14
        Me.chkSwapAxes.Text = "Swap Axes"
        '
        'chkHierNodes
        '
        Me.chkHierNodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHierNodes.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHierNodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHierNodes.Location = New System.Drawing.Point(5, 160)
        Me.chkHierNodes.Name = "chkHierNodes"
        Me.chkHierNodes.Size = New System.Drawing.Size(170, 20)
        Me.chkHierNodes.TabIndex = 15
        Me.chkHierNodes.Text = "Show Expanded Hierarchy Nodes"
        '
        'chkExceptions
        '
        Me.chkExceptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExceptions.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExceptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkExceptions.Location = New System.Drawing.Point(5, 185)
        Me.chkExceptions.Name = "chkExceptions"
        Me.chkExceptions.Size = New System.Drawing.Size(170, 20)
        Me.chkExceptions.TabIndex = 16
        Me.chkExceptions.Text = "Display Exceptions"
        '
        'lblSpacer2
        '
        Me.lblSpacer2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpacer2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblSpacer2.Location = New System.Drawing.Point(5, 105)
        Me.lblSpacer2.Name = "lblSpacer2"
        Me.lblSpacer2.Size = New System.Drawing.Size(170, 1)
        Me.lblSpacer2.TabIndex = 15
        '
        'chkResultVisible
        '
        Me.chkResultVisible.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkResultVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkResultVisible.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkResultVisible.Location = New System.Drawing.Point(5, 110)
        Me.chkResultVisible.Name = "chkResultVisible"
        Me.chkResultVisible.Size = New System.Drawing.Size(170, 20)
        Me.chkResultVisible.TabIndex = 13
        Me.chkResultVisible.Text = "Result Visible"
        '
        'lblSpacer3
        '
        Me.lblSpacer3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpacer3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblSpacer3.Location = New System.Drawing.Point(5, 220)
        Me.lblSpacer3.Name = "lblSpacer3"
        Me.lblSpacer3.Size = New System.Drawing.Size(170, 1)
        Me.lblSpacer3.TabIndex = 15
        '
        'chkContextSensitive
        '
        Me.chkContextSensitive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkContextSensitive.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkContextSensitive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkContextSensitive.Location = New System.Drawing.Point(5, 225)
        Me.chkContextSensitive.Name = "chkContextSensitive"
        Me.chkContextSensitive.Size = New System.Drawing.Size(170, 20)
        Me.chkContextSensitive.TabIndex = 17
        Me.chkContextSensitive.Text = "Context Sensitive"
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
        Me.pnlMainComponent.Location = New System.Drawing.Point(5, 430)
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
        'RDPropertyChartComp
        '
        Me.Controls.Add(Me.pnlMainComponent)
        Me.Controls.Add(Me.pnlMainSpecific)
        Me.Name = "RDPropertyChartComp"
        Me.Size = New System.Drawing.Size(200, 550)
        Me.Controls.SetChildIndex(Me.pnlMainSpecific, 0)
        Me.Controls.SetChildIndex(Me.pnlMainComponent, 0)
        Me.grpImg.ResumeLayout(False)
        CType(Me.nmcHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmcWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainSpecific.ResumeLayout(False)
        Me.grpSpecificChart.ResumeLayout(False)
        Me.pnlMainComponent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
