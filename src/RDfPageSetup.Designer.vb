Partial Class RDfPageSetup
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur wird vom Windows Form-Designer benötigt
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDfPageSetup))
        Me.grpPaperSize = New System.Windows.Forms.GroupBox
        Me.lblUnitWidth = New System.Windows.Forms.Label
        Me.cmbPaperSize = New System.Windows.Forms.ComboBox
        Me.numHeight = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblHeight = New System.Windows.Forms.Label
        Me.numWidth = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblWidth = New System.Windows.Forms.Label
        Me.lblUnitHeight = New System.Windows.Forms.Label
        Me.grpMargins = New System.Windows.Forms.GroupBox
        Me.numLeft = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.numRight = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblLeft = New System.Windows.Forms.Label
        Me.lblRight = New System.Windows.Forms.Label
        Me.numBottom = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblBottom = New System.Windows.Forms.Label
        Me.numTop = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblTop = New System.Windows.Forms.Label
        Me.lblUnitLeft = New System.Windows.Forms.Label
        Me.lblUnitRight = New System.Windows.Forms.Label
        Me.lblUnitTop = New System.Windows.Forms.Label
        Me.lblUnitBottom = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpOrientation = New System.Windows.Forms.GroupBox
        Me.pnlPortrait = New System.Windows.Forms.Panel
        Me.pnlPortraitBck = New System.Windows.Forms.Panel
        Me.cbPortrait = New System.Windows.Forms.CheckBox
        Me.lblPortrait = New System.Windows.Forms.Label
        Me.pnlLandscape = New System.Windows.Forms.Panel
        Me.pnlLandscapeBck = New System.Windows.Forms.Panel
        Me.cbLandscape = New System.Windows.Forms.CheckBox
        Me.lblLandscape = New System.Windows.Forms.Label
        Me.cmbUnit = New System.Windows.Forms.ComboBox
        Me.lblUnit = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnApply = New System.Windows.Forms.Button
        Me.grpUnit = New System.Windows.Forms.GroupBox
        Me.grpPreview = New System.Windows.Forms.GroupBox
        Me.pnlPrevPage = New System.Windows.Forms.Panel
        Me.pnlPrevMargin = New System.Windows.Forms.Panel
        Me.pnlPrevBack = New System.Windows.Forms.Panel
        Me.grpPaperSize.SuspendLayout()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMargins.SuspendLayout()
        CType(Me.numLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOrientation.SuspendLayout()
        Me.pnlPortrait.SuspendLayout()
        Me.pnlPortraitBck.SuspendLayout()
        Me.pnlLandscape.SuspendLayout()
        Me.pnlLandscapeBck.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.grpUnit.SuspendLayout()
        Me.grpPreview.SuspendLayout()
        Me.pnlPrevPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPaperSize
        '
        Me.grpPaperSize.Controls.Add(Me.lblUnitWidth)
        Me.grpPaperSize.Controls.Add(Me.cmbPaperSize)
        Me.grpPaperSize.Controls.Add(Me.numHeight)
        Me.grpPaperSize.Controls.Add(Me.lblHeight)
        Me.grpPaperSize.Controls.Add(Me.numWidth)
        Me.grpPaperSize.Controls.Add(Me.lblWidth)
        Me.grpPaperSize.Controls.Add(Me.lblUnitHeight)
        Me.grpPaperSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpPaperSize.Location = New System.Drawing.Point(10, 10)
        Me.grpPaperSize.Name = "grpPaperSize"
        Me.grpPaperSize.Size = New System.Drawing.Size(220, 125)
        Me.grpPaperSize.TabIndex = 1
        Me.grpPaperSize.TabStop = False
        Me.grpPaperSize.Text = "Paper Size"
        '
        'lblUnitWidth
        '
        Me.lblUnitWidth.Location = New System.Drawing.Point(170, 60)
        Me.lblUnitWidth.Name = "lblUnitWidth"
        Me.lblUnitWidth.Size = New System.Drawing.Size(40, 20)
        Me.lblUnitWidth.TabIndex = 6
        Me.lblUnitWidth.Text = "-unit-"
        Me.lblUnitWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPaperSize
        '
        Me.cmbPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperSize.Location = New System.Drawing.Point(10, 25)
        Me.cmbPaperSize.Name = "cmbPaperSize"
        Me.cmbPaperSize.Size = New System.Drawing.Size(200, 21)
        Me.cmbPaperSize.TabIndex = 10010
        '
        'numHeight
        '
        Me.numHeight.BorderColor = System.Drawing.Color.Black
        Me.numHeight.DecimalPlaces = 2
        Me.numHeight.Location = New System.Drawing.Point(100, 95)
        Me.numHeight.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(65, 20)
        Me.numHeight.TabIndex = 10030
        Me.numHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numHeight.ThemesEnabled = True
        Me.numHeight.ThousandsSeparator = True
        Me.numHeight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblHeight
        '
        Me.lblHeight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHeight.Location = New System.Drawing.Point(10, 95)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(90, 20)
        Me.lblHeight.TabIndex = 3
        Me.lblHeight.Text = "Height:"
        Me.lblHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numWidth
        '
        Me.numWidth.BorderColor = System.Drawing.Color.Black
        Me.numWidth.DecimalPlaces = 2
        Me.numWidth.Location = New System.Drawing.Point(100, 60)
        Me.numWidth.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(65, 20)
        Me.numWidth.TabIndex = 10020
        Me.numWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numWidth.ThemesEnabled = True
        Me.numWidth.ThousandsSeparator = True
        Me.numWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblWidth
        '
        Me.lblWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWidth.Location = New System.Drawing.Point(10, 60)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(90, 20)
        Me.lblWidth.TabIndex = 1
        Me.lblWidth.Text = "Width:"
        Me.lblWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitHeight
        '
        Me.lblUnitHeight.Location = New System.Drawing.Point(170, 95)
        Me.lblUnitHeight.Name = "lblUnitHeight"
        Me.lblUnitHeight.Size = New System.Drawing.Size(40, 20)
        Me.lblUnitHeight.TabIndex = 6
        Me.lblUnitHeight.Text = "-unit-"
        Me.lblUnitHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpMargins
        '
        Me.grpMargins.Controls.Add(Me.numLeft)
        Me.grpMargins.Controls.Add(Me.numRight)
        Me.grpMargins.Controls.Add(Me.lblLeft)
        Me.grpMargins.Controls.Add(Me.lblRight)
        Me.grpMargins.Controls.Add(Me.numBottom)
        Me.grpMargins.Controls.Add(Me.lblBottom)
        Me.grpMargins.Controls.Add(Me.numTop)
        Me.grpMargins.Controls.Add(Me.lblTop)
        Me.grpMargins.Controls.Add(Me.lblUnitLeft)
        Me.grpMargins.Controls.Add(Me.lblUnitRight)
        Me.grpMargins.Controls.Add(Me.lblUnitTop)
        Me.grpMargins.Controls.Add(Me.lblUnitBottom)
        Me.grpMargins.Enabled = False
        Me.grpMargins.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMargins.Location = New System.Drawing.Point(10, 140)
        Me.grpMargins.Name = "grpMargins"
        Me.grpMargins.Size = New System.Drawing.Size(220, 145)
        Me.grpMargins.TabIndex = 2
        Me.grpMargins.TabStop = False
        Me.grpMargins.Text = "Margins"
        '
        'numLeft
        '
        Me.numLeft.BorderColor = System.Drawing.Color.Black
        Me.numLeft.DecimalPlaces = 2
        Me.numLeft.Location = New System.Drawing.Point(100, 25)
        Me.numLeft.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numLeft.Name = "numLeft"
        Me.numLeft.Size = New System.Drawing.Size(65, 20)
        Me.numLeft.TabIndex = 10040
        Me.numLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numLeft.ThemesEnabled = True
        '
        'numRight
        '
        Me.numRight.BorderColor = System.Drawing.Color.Black
        Me.numRight.DecimalPlaces = 2
        Me.numRight.Location = New System.Drawing.Point(100, 55)
        Me.numRight.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numRight.Name = "numRight"
        Me.numRight.Size = New System.Drawing.Size(65, 20)
        Me.numRight.TabIndex = 10050
        Me.numRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numRight.ThemesEnabled = True
        '
        'lblLeft
        '
        Me.lblLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLeft.Location = New System.Drawing.Point(10, 25)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(90, 20)
        Me.lblLeft.TabIndex = 8
        Me.lblLeft.Text = "Left:"
        Me.lblLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRight
        '
        Me.lblRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRight.Location = New System.Drawing.Point(10, 55)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(90, 20)
        Me.lblRight.TabIndex = 6
        Me.lblRight.Text = "Right:"
        Me.lblRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numBottom
        '
        Me.numBottom.BorderColor = System.Drawing.Color.Black
        Me.numBottom.DecimalPlaces = 2
        Me.numBottom.Location = New System.Drawing.Point(100, 115)
        Me.numBottom.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numBottom.Name = "numBottom"
        Me.numBottom.Size = New System.Drawing.Size(65, 20)
        Me.numBottom.TabIndex = 10070
        Me.numBottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numBottom.ThemesEnabled = True
        '
        'lblBottom
        '
        Me.lblBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBottom.Location = New System.Drawing.Point(10, 115)
        Me.lblBottom.Name = "lblBottom"
        Me.lblBottom.Size = New System.Drawing.Size(90, 20)
        Me.lblBottom.TabIndex = 3
        Me.lblBottom.Text = "Bottom:"
        Me.lblBottom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numTop
        '
        Me.numTop.BorderColor = System.Drawing.Color.Black
        Me.numTop.DecimalPlaces = 2
        Me.numTop.Location = New System.Drawing.Point(100, 85)
        Me.numTop.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numTop.Name = "numTop"
        Me.numTop.Size = New System.Drawing.Size(65, 20)
        Me.numTop.TabIndex = 10060
        Me.numTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numTop.ThemesEnabled = True
        '
        'lblTop
        '
        Me.lblTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTop.Location = New System.Drawing.Point(10, 85)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(90, 20)
        Me.lblTop.TabIndex = 1
        Me.lblTop.Text = "Top:"
        Me.lblTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitLeft
        '
        Me.lblUnitLeft.Location = New System.Drawing.Point(170, 25)
        Me.lblUnitLeft.Name = "lblUnitLeft"
        Me.lblUnitLeft.Size = New System.Drawing.Size(40, 20)
        Me.lblUnitLeft.TabIndex = 6
        Me.lblUnitLeft.Text = "-unit-"
        Me.lblUnitLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitRight
        '
        Me.lblUnitRight.Location = New System.Drawing.Point(170, 55)
        Me.lblUnitRight.Name = "lblUnitRight"
        Me.lblUnitRight.Size = New System.Drawing.Size(40, 20)
        Me.lblUnitRight.TabIndex = 6
        Me.lblUnitRight.Text = "-unit-"
        Me.lblUnitRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitTop
        '
        Me.lblUnitTop.Location = New System.Drawing.Point(170, 85)
        Me.lblUnitTop.Name = "lblUnitTop"
        Me.lblUnitTop.Size = New System.Drawing.Size(40, 20)
        Me.lblUnitTop.TabIndex = 6
        Me.lblUnitTop.Text = "-unit-"
        Me.lblUnitTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitBottom
        '
        Me.lblUnitBottom.Location = New System.Drawing.Point(170, 115)
        Me.lblUnitBottom.Name = "lblUnitBottom"
        Me.lblUnitBottom.Size = New System.Drawing.Size(40, 20)
        Me.lblUnitBottom.TabIndex = 6
        Me.lblUnitBottom.Text = "-unit-"
        Me.lblUnitBottom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(270, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 23)
        Me.btnOK.TabIndex = 10120
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(370, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 10130
        Me.btnCancel.Text = "Cancel"
        '
        'grpOrientation
        '
        Me.grpOrientation.Controls.Add(Me.pnlPortrait)
        Me.grpOrientation.Controls.Add(Me.pnlLandscape)
        Me.grpOrientation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOrientation.Location = New System.Drawing.Point(240, 10)
        Me.grpOrientation.Name = "grpOrientation"
        Me.grpOrientation.Size = New System.Drawing.Size(220, 125)
        Me.grpOrientation.TabIndex = 4
        Me.grpOrientation.TabStop = False
        Me.grpOrientation.Text = "Orientation"
        '
        'pnlPortrait
        '
        Me.pnlPortrait.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPortrait.Controls.Add(Me.pnlPortraitBck)
        Me.pnlPortrait.Controls.Add(Me.lblPortrait)
        Me.pnlPortrait.Location = New System.Drawing.Point(15, 20)
        Me.pnlPortrait.Name = "pnlPortrait"
        Me.pnlPortrait.Size = New System.Drawing.Size(80, 100)
        Me.pnlPortrait.TabIndex = 1
        '
        'pnlPortraitBck
        '
        Me.pnlPortraitBck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPortraitBck.Controls.Add(Me.cbPortrait)
        Me.pnlPortraitBck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPortraitBck.Location = New System.Drawing.Point(0, 0)
        Me.pnlPortraitBck.Name = "pnlPortraitBck"
        Me.pnlPortraitBck.Size = New System.Drawing.Size(80, 80)
        Me.pnlPortraitBck.TabIndex = 3
        '
        'cbPortrait
        '
        Me.cbPortrait.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbPortrait.BackColor = System.Drawing.Color.White
        Me.cbPortrait.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbPortrait.Image = CType(resources.GetObject("cbPortrait.Image"), System.Drawing.Image)
        Me.cbPortrait.Location = New System.Drawing.Point(13, 5)
        Me.cbPortrait.Name = "cbPortrait"
        Me.cbPortrait.Size = New System.Drawing.Size(52, 68)
        Me.cbPortrait.TabIndex = 10101
        '
        'lblPortrait
        '
        Me.lblPortrait.BackColor = System.Drawing.SystemColors.Control
        Me.lblPortrait.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblPortrait.Location = New System.Drawing.Point(0, 80)
        Me.lblPortrait.Name = "lblPortrait"
        Me.lblPortrait.Size = New System.Drawing.Size(80, 20)
        Me.lblPortrait.TabIndex = 2
        Me.lblPortrait.Text = "Portrait"
        Me.lblPortrait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlLandscape
        '
        Me.pnlLandscape.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLandscape.Controls.Add(Me.pnlLandscapeBck)
        Me.pnlLandscape.Controls.Add(Me.lblLandscape)
        Me.pnlLandscape.Location = New System.Drawing.Point(125, 20)
        Me.pnlLandscape.Name = "pnlLandscape"
        Me.pnlLandscape.Size = New System.Drawing.Size(80, 100)
        Me.pnlLandscape.TabIndex = 1
        '
        'pnlLandscapeBck
        '
        Me.pnlLandscapeBck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLandscapeBck.Controls.Add(Me.cbLandscape)
        Me.pnlLandscapeBck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLandscapeBck.Location = New System.Drawing.Point(0, 0)
        Me.pnlLandscapeBck.Name = "pnlLandscapeBck"
        Me.pnlLandscapeBck.Size = New System.Drawing.Size(80, 80)
        Me.pnlLandscapeBck.TabIndex = 3
        '
        'cbLandscape
        '
        Me.cbLandscape.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbLandscape.BackColor = System.Drawing.Color.White
        Me.cbLandscape.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbLandscape.Image = CType(resources.GetObject("cbLandscape.Image"), System.Drawing.Image)
        Me.cbLandscape.Location = New System.Drawing.Point(5, 12)
        Me.cbLandscape.Name = "cbLandscape"
        Me.cbLandscape.Size = New System.Drawing.Size(68, 52)
        Me.cbLandscape.TabIndex = 10102
        '
        'lblLandscape
        '
        Me.lblLandscape.BackColor = System.Drawing.SystemColors.Control
        Me.lblLandscape.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblLandscape.Location = New System.Drawing.Point(0, 80)
        Me.lblLandscape.Name = "lblLandscape"
        Me.lblLandscape.Size = New System.Drawing.Size(80, 20)
        Me.lblLandscape.TabIndex = 2
        Me.lblLandscape.Text = "Landscape"
        Me.lblLandscape.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbUnit
        '
        Me.cmbUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnit.Items.AddRange(New Object() {"cm", "inch", "pixel", "points"})
        Me.cmbUnit.Location = New System.Drawing.Point(100, 25)
        Me.cmbUnit.Name = "cmbUnit"
        Me.cmbUnit.Size = New System.Drawing.Size(110, 21)
        Me.cmbUnit.TabIndex = 10080
        '
        'lblUnit
        '
        Me.lblUnit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblUnit.Location = New System.Drawing.Point(10, 25)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(90, 20)
        Me.lblUnit.TabIndex = 9
        Me.lblUnit.Text = "Unit:"
        Me.lblUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBottom
        '
        Me.pnlBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.btnApply)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Location = New System.Drawing.Point(-1, 355)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(476, 55)
        Me.pnlBottom.TabIndex = 6
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Location = New System.Drawing.Point(170, 8)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(90, 22)
        Me.btnApply.TabIndex = 10110
        Me.btnApply.Text = "Apply"
        '
        'grpUnit
        '
        Me.grpUnit.Controls.Add(Me.cmbUnit)
        Me.grpUnit.Controls.Add(Me.lblUnit)
        Me.grpUnit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpUnit.Location = New System.Drawing.Point(10, 290)
        Me.grpUnit.Name = "grpUnit"
        Me.grpUnit.Size = New System.Drawing.Size(220, 55)
        Me.grpUnit.TabIndex = 3
        Me.grpUnit.TabStop = False
        Me.grpUnit.Text = "Unit"
        '
        'grpPreview
        '
        Me.grpPreview.Controls.Add(Me.pnlPrevPage)
        Me.grpPreview.Controls.Add(Me.pnlPrevBack)
        Me.grpPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpPreview.Location = New System.Drawing.Point(240, 140)
        Me.grpPreview.Name = "grpPreview"
        Me.grpPreview.Size = New System.Drawing.Size(220, 205)
        Me.grpPreview.TabIndex = 5
        Me.grpPreview.TabStop = False
        Me.grpPreview.Text = "Preview"
        '
        'pnlPrevPage
        '
        Me.pnlPrevPage.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlPrevPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPrevPage.Controls.Add(Me.pnlPrevMargin)
        Me.pnlPrevPage.Location = New System.Drawing.Point(40, 25)
        Me.pnlPrevPage.Name = "pnlPrevPage"
        Me.pnlPrevPage.Size = New System.Drawing.Size(140, 165)
        Me.pnlPrevPage.TabIndex = 1
        '
        'pnlPrevMargin
        '
        Me.pnlPrevMargin.BackColor = System.Drawing.Color.White
        Me.pnlPrevMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPrevMargin.ForeColor = System.Drawing.Color.White
        Me.pnlPrevMargin.Location = New System.Drawing.Point(15, 15)
        Me.pnlPrevMargin.Name = "pnlPrevMargin"
        Me.pnlPrevMargin.Size = New System.Drawing.Size(110, 135)
        Me.pnlPrevMargin.TabIndex = 0
        '
        'pnlPrevBack
        '
        Me.pnlPrevBack.BackColor = System.Drawing.Color.DarkGray
        Me.pnlPrevBack.ForeColor = System.Drawing.Color.White
        Me.pnlPrevBack.Location = New System.Drawing.Point(50, 30)
        Me.pnlPrevBack.Name = "pnlPrevBack"
        Me.pnlPrevBack.Size = New System.Drawing.Size(135, 165)
        Me.pnlPrevBack.TabIndex = 0
        '
        'RDfPageSetup
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(467, 391)
        Me.Controls.Add(Me.grpPreview)
        Me.Controls.Add(Me.grpOrientation)
        Me.Controls.Add(Me.grpMargins)
        Me.Controls.Add(Me.grpPaperSize)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.grpUnit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "RDfPageSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Page Setup"
        Me.grpPaperSize.ResumeLayout(False)
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMargins.ResumeLayout(False)
        CType(Me.numLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOrientation.ResumeLayout(False)
        Me.pnlPortrait.ResumeLayout(False)
        Me.pnlPortraitBck.ResumeLayout(False)
        Me.pnlLandscape.ResumeLayout(False)
        Me.pnlLandscapeBck.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.grpUnit.ResumeLayout(False)
        Me.grpPreview.ResumeLayout(False)
        Me.pnlPrevPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpPaperSize As System.Windows.Forms.GroupBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents grpMargins As System.Windows.Forms.GroupBox
    Friend WithEvents lblRight As System.Windows.Forms.Label
    Friend WithEvents numBottom As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents lblBottom As System.Windows.Forms.Label
    Friend WithEvents numTop As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents numRight As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents numLeft As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents numHeight As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents numWidth As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents cmbPaperSize As System.Windows.Forms.ComboBox
    Friend WithEvents grpOrientation As System.Windows.Forms.GroupBox
    Friend WithEvents cmbUnit As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents grpUnit As System.Windows.Forms.GroupBox
    Friend WithEvents lblPortrait As System.Windows.Forms.Label
    Friend WithEvents lblLandscape As System.Windows.Forms.Label
    Friend WithEvents pnlPortrait As System.Windows.Forms.Panel
    Friend WithEvents pnlLandscape As System.Windows.Forms.Panel
    Friend WithEvents pnlPortraitBck As System.Windows.Forms.Panel
    Friend WithEvents pnlLandscapeBck As System.Windows.Forms.Panel
    Friend WithEvents lblUnitWidth As System.Windows.Forms.Label
    Friend WithEvents lblUnitHeight As System.Windows.Forms.Label
    Friend WithEvents lblUnitLeft As System.Windows.Forms.Label
    Friend WithEvents lblUnitRight As System.Windows.Forms.Label
    Friend WithEvents lblUnitTop As System.Windows.Forms.Label
    Friend WithEvents lblUnitBottom As System.Windows.Forms.Label
    Friend WithEvents pnlPrevPage As System.Windows.Forms.Panel
    Friend WithEvents pnlPrevMargin As System.Windows.Forms.Panel
    Friend WithEvents pnlPrevBack As System.Windows.Forms.Panel
    Friend WithEvents grpPreview As System.Windows.Forms.GroupBox
    Friend WithEvents cbLandscape As System.Windows.Forms.CheckBox
    Friend WithEvents cbPortrait As System.Windows.Forms.CheckBox

#End Region

End Class
