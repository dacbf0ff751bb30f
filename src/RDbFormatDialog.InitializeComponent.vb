Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Imports com.sap.bi.et.ReportDesigner.FormatCatalog
Imports com.sap.bi.et.shared


Partial Public Class RDbFormatDialog
    Inherits System.Windows.Forms.UserControl

    #Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDbFormatDialog))
        Me.tabPage = New System.Windows.Forms.TabControl
        Me.tabCell = New System.Windows.Forms.TabPage
        Me.grpCellAdditional = New System.Windows.Forms.GroupBox
        Me.chkCellWrapping = New System.Windows.Forms.CheckBox
        Me.grpCellColor = New System.Windows.Forms.GroupBox
        Me.pnlCellBackgroundColor = New System.Windows.Forms.Panel
        Me.btnCellBackgroundColorSelect = New System.Windows.Forms.Button
        Me.lblCellBackgroundColor = New System.Windows.Forms.Label
        Me.lblCellBackgroundColorName = New System.Windows.Forms.TextBox
        Me.grpAlignment = New System.Windows.Forms.GroupBox
        Me.cmbHorizontalAlignment = New System.Windows.Forms.ComboBox
        Me.lblHorizontalAlignment = New System.Windows.Forms.Label
        Me.lblVerticalAlignment = New System.Windows.Forms.Label
        Me.cmbVerticalAlignment = New System.Windows.Forms.ComboBox
        Me.tabText = New System.Windows.Forms.TabPage
        Me.grpTextColor = New System.Windows.Forms.GroupBox
        Me.pnlFontBackgroundColor = New System.Windows.Forms.Panel
        Me.lblFontBackgroundColorSelect = New System.Windows.Forms.Button
        Me.lblFontBackgroundColor = New System.Windows.Forms.Label
        Me.pnlFontForegroundColor = New System.Windows.Forms.Panel
        Me.btnFontForegroundColorSelect = New System.Windows.Forms.Button
        Me.lblFontForegroundColor = New System.Windows.Forms.Label
        Me.lblFontForegroundColorName = New System.Windows.Forms.TextBox
        Me.lblFontBackgroundColorName = New System.Windows.Forms.TextBox
        Me.grpTextAdditional = New System.Windows.Forms.GroupBox
        Me.chkTextWrapping = New System.Windows.Forms.CheckBox
        Me.btnTextUnderline = New System.Windows.Forms.CheckBox
        Me.btnTextItalic = New System.Windows.Forms.CheckBox
        Me.btnTextBold = New System.Windows.Forms.CheckBox
        Me.grpTextFont = New System.Windows.Forms.GroupBox
        Me.txtTextFamily = New System.Windows.Forms.TextBox
        Me.lblTextFamily = New System.Windows.Forms.Label
        Me.lstTextFamily = New System.Windows.Forms.ListBox
        Me.lblTextSize = New System.Windows.Forms.Label
        Me.lstTextSize = New System.Windows.Forms.ListBox
        Me.lblTextStyle = New System.Windows.Forms.Label
        Me.txtTextSize = New System.Windows.Forms.TextBox
        Me.txtTextStyle = New System.Windows.Forms.TextBox
        Me.lstTextStyle = New System.Windows.Forms.ListBox
        Me.pnlTextNotEditable = New System.Windows.Forms.Panel
        Me.lblTextNotEditable = New System.Windows.Forms.Label
        Me.tabBorderSelect = New System.Windows.Forms.TabPage
        Me.btnBorderVisibilityTop = New System.Windows.Forms.CheckBox
        Me.grpPadding = New System.Windows.Forms.GroupBox
        Me.cmbPaddingSelectTop = New System.Windows.Forms.ComboBox
        Me.lblPaddingSelectTop = New System.Windows.Forms.Label
        Me.cmbPaddingSelectBottom = New System.Windows.Forms.ComboBox
        Me.lblPaddingSelectBottom = New System.Windows.Forms.Label
        Me.cmbPaddingSelectRight = New System.Windows.Forms.ComboBox
        Me.lblPaddingSelectRight = New System.Windows.Forms.Label
        Me.cmbPaddingSelectLeft = New System.Windows.Forms.ComboBox
        Me.lblPaddingSelectLeft = New System.Windows.Forms.Label
        Me.pnlBorderSelect = New System.Windows.Forms.Panel
        Me.pnlBorderVisualizationVertical = New System.Windows.Forms.Panel
        Me.pnlBorderVisualizationHorizontal = New System.Windows.Forms.Panel
        Me.pnlBorderApplyCenter = New System.Windows.Forms.Panel
        Me.pnlCornerHorRight = New System.Windows.Forms.Panel
        Me.pnlCornerHorLeft = New System.Windows.Forms.Panel
        Me.pnlCornerVerBottom = New System.Windows.Forms.Panel
        Me.pnlCornerVerTop = New System.Windows.Forms.Panel
        Me.pnlBorderVisualizationBottom = New System.Windows.Forms.Panel
        Me.pnlBorderVisualizationTop = New System.Windows.Forms.Panel
        Me.pnlBorderVisualizationRight = New System.Windows.Forms.Panel
        Me.pnlBorderVisualizationLeft = New System.Windows.Forms.Panel
        Me.pnlCornerRightTop = New System.Windows.Forms.Panel
        Me.pnlCornerRightBottom = New System.Windows.Forms.Panel
        Me.pnlCornerLeftBottom = New System.Windows.Forms.Panel
        Me.pnlCornerLeftTop = New System.Windows.Forms.Panel
        Me.pnlCornerBottomLeft = New System.Windows.Forms.Panel
        Me.pnlCornerBottomRight = New System.Windows.Forms.Panel
        Me.pnlCornerTopLeft = New System.Windows.Forms.Panel
        Me.pnlCornerTopRight = New System.Windows.Forms.Panel
        Me.pnlBorderApplyHorizontal = New System.Windows.Forms.Panel
        Me.pnlBorderApplyVertical = New System.Windows.Forms.Panel
        Me.pnlBorderApplyBottom = New System.Windows.Forms.Panel
        Me.pnlBorderApplyTop = New System.Windows.Forms.Panel
        Me.pnlBorderApplyLeft = New System.Windows.Forms.Panel
        Me.pnlBorderApplyRight = New System.Windows.Forms.Panel
        Me.grpBorderSelect = New System.Windows.Forms.GroupBox
        Me.lblBorderWidthSelect = New System.Windows.Forms.Label
        Me.cmbBorderWidthSelect = New System.Windows.Forms.ComboBox
        Me.lblBorderColorSelect = New System.Windows.Forms.Label
        Me.lblBorderStyleSelect = New System.Windows.Forms.Label
        Me.cmbBorderStyleSelect = New System.Windows.Forms.ComboBox
        Me.btnBorderColorSelect = New System.Windows.Forms.Button
        Me.pnlBorderColorSelect = New System.Windows.Forms.Panel
        Me.txtBorderColorSelect = New System.Windows.Forms.TextBox
        Me.btnBorderVisibilityBottom = New System.Windows.Forms.CheckBox
        Me.btnBorderVisibilityLeft = New System.Windows.Forms.CheckBox
        Me.btnBorderVisibilityRight = New System.Windows.Forms.CheckBox
        Me.btnBorderVisibilityVertical = New System.Windows.Forms.CheckBox
        Me.btnBorderVisibilityHorizontal = New System.Windows.Forms.CheckBox
        Me.tabBorder = New System.Windows.Forms.TabPage
        Me.grpBorderTop = New System.Windows.Forms.GroupBox
        Me.lblBorderWidthTop = New System.Windows.Forms.Label
        Me.cmbBorderWidthTop = New System.Windows.Forms.ComboBox
        Me.lblBorderColorTop = New System.Windows.Forms.Label
        Me.lblBorderStyleTop = New System.Windows.Forms.Label
        Me.cmbBorderPaddingTop = New System.Windows.Forms.ComboBox
        Me.lblBorderPaddingTop = New System.Windows.Forms.Label
        Me.cmbBorderStyleTop = New System.Windows.Forms.ComboBox
        Me.btnBorderColorSelectTop = New System.Windows.Forms.Button
        Me.pnlBorderColorTop = New System.Windows.Forms.Panel
        Me.txtBorderColorTopName = New System.Windows.Forms.TextBox
        Me.grpBorderAll = New System.Windows.Forms.GroupBox
        Me.lblBorderWidthAll = New System.Windows.Forms.Label
        Me.cmbBorderWidthAll = New System.Windows.Forms.ComboBox
        Me.lblBorderColorAll = New System.Windows.Forms.Label
        Me.lblBorderStyleAll = New System.Windows.Forms.Label
        Me.cmbBorderPaddingAll = New System.Windows.Forms.ComboBox
        Me.lblBorderPaddingAll = New System.Windows.Forms.Label
        Me.cmbBorderStyleAll = New System.Windows.Forms.ComboBox
        Me.btnBorderColorSelectAll = New System.Windows.Forms.Button
        Me.pnlBorderColorAll = New System.Windows.Forms.Panel
        Me.txtBorderColorAllName = New System.Windows.Forms.TextBox
        Me.grpBorderBottom = New System.Windows.Forms.GroupBox
        Me.lblBorderWidthBottom = New System.Windows.Forms.Label
        Me.cmbBorderWidthBottom = New System.Windows.Forms.ComboBox
        Me.lblBorderColorBottom = New System.Windows.Forms.Label
        Me.lblBorderStyleBottom = New System.Windows.Forms.Label
        Me.cmbBorderPaddingBottom = New System.Windows.Forms.ComboBox
        Me.lblBorderPaddingBottom = New System.Windows.Forms.Label
        Me.cmbBorderStyleBottom = New System.Windows.Forms.ComboBox
        Me.btnBorderColorSelectBottom = New System.Windows.Forms.Button
        Me.pnlBorderColorBottom = New System.Windows.Forms.Panel
        Me.txtBorderColorBottomName = New System.Windows.Forms.TextBox
        Me.grpBorderRight = New System.Windows.Forms.GroupBox
        Me.lblBorderWidthRight = New System.Windows.Forms.Label
        Me.cmbBorderWidthRight = New System.Windows.Forms.ComboBox
        Me.lblBorderColorRight = New System.Windows.Forms.Label
        Me.lblBorderStyleRight = New System.Windows.Forms.Label
        Me.cmbBorderPaddingRight = New System.Windows.Forms.ComboBox
        Me.lblBorderPaddingRight = New System.Windows.Forms.Label
        Me.cmbBorderStyleRight = New System.Windows.Forms.ComboBox
        Me.btnBorderColorSelectRight = New System.Windows.Forms.Button
        Me.pnlBorderColorRight = New System.Windows.Forms.Panel
        Me.txtBorderColorRightName = New System.Windows.Forms.TextBox
        Me.grpBorderLeft = New System.Windows.Forms.GroupBox
        Me.pnlBorderColorLeft = New System.Windows.Forms.Panel
        Me.btnBorderColorSelectLeft = New System.Windows.Forms.Button
        Me.lblBorderWidthLeft = New System.Windows.Forms.Label
        Me.cmbBorderWidthLeft = New System.Windows.Forms.ComboBox
        Me.lblBorderColorLeft = New System.Windows.Forms.Label
        Me.lblBorderStyleLeft = New System.Windows.Forms.Label
        Me.cmbBorderPaddingLeft = New System.Windows.Forms.ComboBox
        Me.lblBorderPaddingLeft = New System.Windows.Forms.Label
        Me.cmbBorderStyleLeft = New System.Windows.Forms.ComboBox
        Me.txtBorderColorLeftName = New System.Windows.Forms.TextBox
        Me.pnlPreview = New RDFormatCatalogCell
        Me.grpPreview = New System.Windows.Forms.GroupBox
        Me.pnlPreviewContent = New System.Windows.Forms.Panel
        Me.pnlPreviewOuter = New System.Windows.Forms.Panel
        Me.txtPreviewText = New System.Windows.Forms.TextBox
        Me.cmbPreviewWidth = New System.Windows.Forms.ComboBox
        Me.lblPreviewWidth = New System.Windows.Forms.Label
        Me.lblPreviewHeight = New System.Windows.Forms.Label
        Me.cmbPreviewHeight = New System.Windows.Forms.ComboBox
        Me.lblPreviewText = New System.Windows.Forms.Label
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.tabPage.SuspendLayout()
        Me.tabCell.SuspendLayout()
        Me.grpCellAdditional.SuspendLayout()
        Me.grpCellColor.SuspendLayout()
        Me.grpAlignment.SuspendLayout()
        Me.tabText.SuspendLayout()
        Me.grpTextColor.SuspendLayout()
        Me.grpTextAdditional.SuspendLayout()
        Me.grpTextFont.SuspendLayout()
        Me.pnlTextNotEditable.SuspendLayout()
        Me.tabBorderSelect.SuspendLayout()
        Me.grpPadding.SuspendLayout()
        Me.pnlBorderSelect.SuspendLayout()
        Me.grpBorderSelect.SuspendLayout()
        Me.tabBorder.SuspendLayout()
        Me.grpBorderTop.SuspendLayout()
        Me.grpBorderAll.SuspendLayout()
        Me.grpBorderBottom.SuspendLayout()
        Me.grpBorderRight.SuspendLayout()
        Me.grpBorderLeft.SuspendLayout()
        Me.grpPreview.SuspendLayout()
        Me.pnlPreviewContent.SuspendLayout()
        Me.pnlPreviewOuter.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabPage
        '
        Me.tabPage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabPage.Controls.Add(Me.tabCell)
        Me.tabPage.Controls.Add(Me.tabText)
        Me.tabPage.Controls.Add(Me.tabBorderSelect)
        Me.tabPage.Location = New System.Drawing.Point(5, 5)
        Me.tabPage.Name = "tabPage"
        Me.tabPage.SelectedIndex = 0
        Me.tabPage.Size = New System.Drawing.Size(460, 310)
        Me.tabPage.TabIndex = 1000
        '
        'tabCell
        '
        Me.tabCell.Controls.Add(Me.grpCellAdditional)
        Me.tabCell.Controls.Add(Me.grpCellColor)
        Me.tabCell.Controls.Add(Me.grpAlignment)
        Me.tabCell.Location = New System.Drawing.Point(4, 22)
        Me.tabCell.Name = "tabCell"
        Me.tabCell.Size = New System.Drawing.Size(452, 284)
        Me.tabCell.TabIndex = 0
        Me.tabCell.Text = "   Cell   "
        '
        'grpCellAdditional
        '
        Me.grpCellAdditional.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCellAdditional.Controls.Add(Me.chkCellWrapping)
        Me.grpCellAdditional.Location = New System.Drawing.Point(5, 155)
        Me.grpCellAdditional.Name = "grpCellAdditional"
        Me.grpCellAdditional.Size = New System.Drawing.Size(440, 55)
        Me.grpCellAdditional.TabIndex = 2
        Me.grpCellAdditional.TabStop = False
        Me.grpCellAdditional.Text = "Additional"
        '
        'chkCellWrapping
        '
        Me.chkCellWrapping.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCellWrapping.Location = New System.Drawing.Point(10, 25)
        Me.chkCellWrapping.Name = "chkCellWrapping"
        Me.chkCellWrapping.Size = New System.Drawing.Size(320, 20)
        Me.chkCellWrapping.TabIndex = 12090
        Me.chkCellWrapping.Text = "Field Wrapping"
        '
        'grpCellColor
        '
        Me.grpCellColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCellColor.Controls.Add(Me.pnlCellBackgroundColor)
        Me.grpCellColor.Controls.Add(Me.btnCellBackgroundColorSelect)
        Me.grpCellColor.Controls.Add(Me.lblCellBackgroundColor)
        Me.grpCellColor.Controls.Add(Me.lblCellBackgroundColorName)
        Me.grpCellColor.Location = New System.Drawing.Point(5, 95)
        Me.grpCellColor.Name = "grpCellColor"
        Me.grpCellColor.Size = New System.Drawing.Size(440, 55)
        Me.grpCellColor.TabIndex = 1
        Me.grpCellColor.TabStop = False
        Me.grpCellColor.Text = "Colors"
        '
        'pnlCellBackgroundColor
        '
        Me.pnlCellBackgroundColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCellBackgroundColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCellBackgroundColor.Location = New System.Drawing.Point(170, 25)
        Me.pnlCellBackgroundColor.Name = "pnlCellBackgroundColor"
        Me.pnlCellBackgroundColor.Size = New System.Drawing.Size(65, 20)
        Me.pnlCellBackgroundColor.TabIndex = 12060
        '
        'btnCellBackgroundColorSelect
        '
        Me.btnCellBackgroundColorSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCellBackgroundColorSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCellBackgroundColorSelect.Location = New System.Drawing.Point(240, 25)
        Me.btnCellBackgroundColorSelect.Name = "btnCellBackgroundColorSelect"
        Me.btnCellBackgroundColorSelect.Size = New System.Drawing.Size(20, 20)
        Me.btnCellBackgroundColorSelect.TabIndex = 12080
        Me.btnCellBackgroundColorSelect.Text = "..."
        Me.btnCellBackgroundColorSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCellBackgroundColor
        '
        Me.lblCellBackgroundColor.Location = New System.Drawing.Point(10, 25)
        Me.lblCellBackgroundColor.Name = "lblCellBackgroundColor"
        Me.lblCellBackgroundColor.Size = New System.Drawing.Size(150, 20)
        Me.lblCellBackgroundColor.TabIndex = 12050
        Me.lblCellBackgroundColor.Text = "Background"
        '
        'lblCellBackgroundColorName
        '
        Me.lblCellBackgroundColorName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCellBackgroundColorName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCellBackgroundColorName.Location = New System.Drawing.Point(270, 28)
        Me.lblCellBackgroundColorName.Name = "lblCellBackgroundColorName"
        Me.lblCellBackgroundColorName.ReadOnly = True
        Me.lblCellBackgroundColorName.Size = New System.Drawing.Size(70, 13)
        Me.lblCellBackgroundColorName.TabIndex = 12070
        Me.lblCellBackgroundColorName.Text = ""
        '
        'grpAlignment
        '
        Me.grpAlignment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAlignment.Controls.Add(Me.cmbHorizontalAlignment)
        Me.grpAlignment.Controls.Add(Me.lblHorizontalAlignment)
        Me.grpAlignment.Controls.Add(Me.lblVerticalAlignment)
        Me.grpAlignment.Controls.Add(Me.cmbVerticalAlignment)
        Me.grpAlignment.Location = New System.Drawing.Point(5, 5)
        Me.grpAlignment.Name = "grpAlignment"
        Me.grpAlignment.Size = New System.Drawing.Size(440, 85)
        Me.grpAlignment.TabIndex = 0
        Me.grpAlignment.TabStop = False
        Me.grpAlignment.Text = "Alignment"
        '
        'cmbHorizontalAlignment
        '
        Me.cmbHorizontalAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHorizontalAlignment.Location = New System.Drawing.Point(170, 25)
        Me.cmbHorizontalAlignment.Name = "cmbHorizontalAlignment"
        Me.cmbHorizontalAlignment.Size = New System.Drawing.Size(140, 21)
        Me.cmbHorizontalAlignment.TabIndex = 12020
        '
        'lblHorizontalAlignment
        '
        Me.lblHorizontalAlignment.Location = New System.Drawing.Point(10, 25)
        Me.lblHorizontalAlignment.Name = "lblHorizontalAlignment"
        Me.lblHorizontalAlignment.Size = New System.Drawing.Size(150, 20)
        Me.lblHorizontalAlignment.TabIndex = 12010
        Me.lblHorizontalAlignment.Text = "Horizontal"
        '
        'lblVerticalAlignment
        '
        Me.lblVerticalAlignment.Location = New System.Drawing.Point(10, 55)
        Me.lblVerticalAlignment.Name = "lblVerticalAlignment"
        Me.lblVerticalAlignment.Size = New System.Drawing.Size(150, 20)
        Me.lblVerticalAlignment.TabIndex = 12030
        Me.lblVerticalAlignment.Text = "Vertical"
        '
        'cmbVerticalAlignment
        '
        Me.cmbVerticalAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVerticalAlignment.Location = New System.Drawing.Point(170, 55)
        Me.cmbVerticalAlignment.Name = "cmbVerticalAlignment"
        Me.cmbVerticalAlignment.Size = New System.Drawing.Size(140, 21)
        Me.cmbVerticalAlignment.TabIndex = 12040
        '
        'tabText
        '
        Me.tabText.Controls.Add(Me.grpTextColor)
        Me.tabText.Controls.Add(Me.grpTextAdditional)
        Me.tabText.Controls.Add(Me.grpTextFont)
        Me.tabText.Controls.Add(Me.pnlTextNotEditable)
        Me.tabText.Location = New System.Drawing.Point(4, 22)
        Me.tabText.Name = "tabText"
        Me.tabText.Size = New System.Drawing.Size(452, 284)
        Me.tabText.TabIndex = 1
        Me.tabText.Text = "   Text   "
        '
        'grpTextColor
        '
        Me.grpTextColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTextColor.Controls.Add(Me.pnlFontBackgroundColor)
        Me.grpTextColor.Controls.Add(Me.lblFontBackgroundColorSelect)
        Me.grpTextColor.Controls.Add(Me.lblFontBackgroundColor)
        Me.grpTextColor.Controls.Add(Me.pnlFontForegroundColor)
        Me.grpTextColor.Controls.Add(Me.btnFontForegroundColorSelect)
        Me.grpTextColor.Controls.Add(Me.lblFontForegroundColor)
        Me.grpTextColor.Controls.Add(Me.lblFontForegroundColorName)
        Me.grpTextColor.Controls.Add(Me.lblFontBackgroundColorName)
        Me.grpTextColor.Location = New System.Drawing.Point(5, 150)
        Me.grpTextColor.Name = "grpTextColor"
        Me.grpTextColor.Size = New System.Drawing.Size(440, 80)
        Me.grpTextColor.TabIndex = 1
        Me.grpTextColor.TabStop = False
        Me.grpTextColor.Text = "Colors"
        '
        'pnlFontBackgroundColor
        '
        Me.pnlFontBackgroundColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFontBackgroundColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFontBackgroundColor.Location = New System.Drawing.Point(170, 55)
        Me.pnlFontBackgroundColor.Name = "pnlFontBackgroundColor"
        Me.pnlFontBackgroundColor.Size = New System.Drawing.Size(65, 20)
        Me.pnlFontBackgroundColor.TabIndex = 11150
        '
        'lblFontBackgroundColorSelect
        '
        Me.lblFontBackgroundColorSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFontBackgroundColorSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFontBackgroundColorSelect.Location = New System.Drawing.Point(240, 55)
        Me.lblFontBackgroundColorSelect.Name = "lblFontBackgroundColorSelect"
        Me.lblFontBackgroundColorSelect.Size = New System.Drawing.Size(20, 20)
        Me.lblFontBackgroundColorSelect.TabIndex = 11170
        Me.lblFontBackgroundColorSelect.Text = "..."
        Me.lblFontBackgroundColorSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFontBackgroundColor
        '
        Me.lblFontBackgroundColor.Location = New System.Drawing.Point(10, 55)
        Me.lblFontBackgroundColor.Name = "lblFontBackgroundColor"
        Me.lblFontBackgroundColor.Size = New System.Drawing.Size(150, 20)
        Me.lblFontBackgroundColor.TabIndex = 11140
        Me.lblFontBackgroundColor.Text = "Background Color"
        '
        'pnlFontForegroundColor
        '
        Me.pnlFontForegroundColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFontForegroundColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFontForegroundColor.Location = New System.Drawing.Point(170, 25)
        Me.pnlFontForegroundColor.Name = "pnlFontForegroundColor"
        Me.pnlFontForegroundColor.Size = New System.Drawing.Size(65, 20)
        Me.pnlFontForegroundColor.TabIndex = 11110
        '
        'btnFontForegroundColorSelect
        '
        Me.btnFontForegroundColorSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFontForegroundColorSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFontForegroundColorSelect.Location = New System.Drawing.Point(240, 25)
        Me.btnFontForegroundColorSelect.Name = "btnFontForegroundColorSelect"
        Me.btnFontForegroundColorSelect.Size = New System.Drawing.Size(20, 20)
        Me.btnFontForegroundColorSelect.TabIndex = 11130
        Me.btnFontForegroundColorSelect.Text = "..."
        Me.btnFontForegroundColorSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFontForegroundColor
        '
        Me.lblFontForegroundColor.Location = New System.Drawing.Point(10, 25)
        Me.lblFontForegroundColor.Name = "lblFontForegroundColor"
        Me.lblFontForegroundColor.Size = New System.Drawing.Size(150, 20)
        Me.lblFontForegroundColor.TabIndex = 11100
        Me.lblFontForegroundColor.Text = "Text Color"
        '
        'lblFontForegroundColorName
        '
        Me.lblFontForegroundColorName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFontForegroundColorName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFontForegroundColorName.Location = New System.Drawing.Point(270, 28)
        Me.lblFontForegroundColorName.Name = "lblFontForegroundColorName"
        Me.lblFontForegroundColorName.ReadOnly = True
        Me.lblFontForegroundColorName.Size = New System.Drawing.Size(70, 13)
        Me.lblFontForegroundColorName.TabIndex = 11120
        Me.lblFontForegroundColorName.Text = ""
        '
        'lblFontBackgroundColorName
        '
        Me.lblFontBackgroundColorName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFontBackgroundColorName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFontBackgroundColorName.Location = New System.Drawing.Point(270, 58)
        Me.lblFontBackgroundColorName.Name = "lblFontBackgroundColorName"
        Me.lblFontBackgroundColorName.ReadOnly = True
        Me.lblFontBackgroundColorName.Size = New System.Drawing.Size(70, 13)
        Me.lblFontBackgroundColorName.TabIndex = 11160
        Me.lblFontBackgroundColorName.Text = ""
        '
        'grpTextAdditional
        '
        Me.grpTextAdditional.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTextAdditional.Controls.Add(Me.chkTextWrapping)
        Me.grpTextAdditional.Controls.Add(Me.btnTextUnderline)
        Me.grpTextAdditional.Controls.Add(Me.btnTextItalic)
        Me.grpTextAdditional.Controls.Add(Me.btnTextBold)
        Me.grpTextAdditional.Location = New System.Drawing.Point(5, 235)
        Me.grpTextAdditional.Name = "grpTextAdditional"
        Me.grpTextAdditional.Size = New System.Drawing.Size(440, 45)
        Me.grpTextAdditional.TabIndex = 1
        Me.grpTextAdditional.TabStop = False
        Me.grpTextAdditional.Text = "Additional"
        '
        'chkTextWrapping
        '
        Me.chkTextWrapping.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTextWrapping.Location = New System.Drawing.Point(10, 20)
        Me.chkTextWrapping.Name = "chkTextWrapping"
        Me.chkTextWrapping.Size = New System.Drawing.Size(335, 20)
        Me.chkTextWrapping.TabIndex = 11180
        Me.chkTextWrapping.Text = "Word Wrapping"
        '
        'btnTextUnderline
        '
        Me.btnTextUnderline.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTextUnderline.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTextUnderline.Location = New System.Drawing.Point(525, 15)
        Me.btnTextUnderline.Name = "btnTextUnderline"
        Me.btnTextUnderline.Size = New System.Drawing.Size(20, 20)
        Me.btnTextUnderline.TabIndex = 2
        Me.btnTextUnderline.Text = "U"
        Me.btnTextUnderline.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTextUnderline.Visible = False
        '
        'btnTextItalic
        '
        Me.btnTextItalic.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTextItalic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTextItalic.Location = New System.Drawing.Point(490, 15)
        Me.btnTextItalic.Name = "btnTextItalic"
        Me.btnTextItalic.Size = New System.Drawing.Size(20, 20)
        Me.btnTextItalic.TabIndex = 2
        Me.btnTextItalic.Text = "I"
        Me.btnTextItalic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTextItalic.Visible = False
        '
        'btnTextBold
        '
        Me.btnTextBold.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTextBold.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTextBold.Location = New System.Drawing.Point(455, 15)
        Me.btnTextBold.Name = "btnTextBold"
        Me.btnTextBold.Size = New System.Drawing.Size(20, 20)
        Me.btnTextBold.TabIndex = 2
        Me.btnTextBold.Text = "B"
        Me.btnTextBold.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTextBold.Visible = False
        '
        'grpTextFont
        '
        Me.grpTextFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTextFont.Controls.Add(Me.txtTextFamily)
        Me.grpTextFont.Controls.Add(Me.lblTextFamily)
        Me.grpTextFont.Controls.Add(Me.lstTextFamily)
        Me.grpTextFont.Controls.Add(Me.lblTextSize)
        Me.grpTextFont.Controls.Add(Me.lstTextSize)
        Me.grpTextFont.Controls.Add(Me.lblTextStyle)
        Me.grpTextFont.Controls.Add(Me.txtTextSize)
        Me.grpTextFont.Controls.Add(Me.txtTextStyle)
        Me.grpTextFont.Controls.Add(Me.lstTextStyle)
        Me.grpTextFont.Location = New System.Drawing.Point(5, 5)
        Me.grpTextFont.Name = "grpTextFont"
        Me.grpTextFont.Size = New System.Drawing.Size(440, 137)
        Me.grpTextFont.TabIndex = 0
        Me.grpTextFont.TabStop = False
        Me.grpTextFont.Text = "Font"
        '
        'txtTextFamily
        '
        Me.txtTextFamily.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextFamily.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtTextFamily.Location = New System.Drawing.Point(15, 40)
        Me.txtTextFamily.Name = "txtTextFamily"
        Me.txtTextFamily.Size = New System.Drawing.Size(180, 20)
        Me.txtTextFamily.TabIndex = 11020
        Me.txtTextFamily.Text = ""
        '
        'lblTextFamily
        '
        Me.lblTextFamily.Location = New System.Drawing.Point(15, 20)
        Me.lblTextFamily.Name = "lblTextFamily"
        Me.lblTextFamily.Size = New System.Drawing.Size(180, 20)
        Me.lblTextFamily.TabIndex = 11010
        Me.lblTextFamily.Text = "Font Family"
        '
        'lstTextFamily
        '
        Me.lstTextFamily.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTextFamily.Location = New System.Drawing.Point(20, 60)
        Me.lstTextFamily.Name = "lstTextFamily"
        Me.lstTextFamily.Size = New System.Drawing.Size(175, 67)
        Me.lstTextFamily.TabIndex = 11030
        '
        'lblTextSize
        '
        Me.lblTextSize.Location = New System.Drawing.Point(340, 20)
        Me.lblTextSize.Name = "lblTextSize"
        Me.lblTextSize.Size = New System.Drawing.Size(82, 20)
        Me.lblTextSize.TabIndex = 11070
        Me.lblTextSize.Text = "Font Size"
        '
        'lstTextSize
        '
        Me.lstTextSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTextSize.Location = New System.Drawing.Point(345, 60)
        Me.lstTextSize.Name = "lstTextSize"
        Me.lstTextSize.Size = New System.Drawing.Size(80, 67)
        Me.lstTextSize.TabIndex = 11090
        '
        'lblTextStyle
        '
        Me.lblTextStyle.Location = New System.Drawing.Point(215, 20)
        Me.lblTextStyle.Name = "lblTextStyle"
        Me.lblTextStyle.Size = New System.Drawing.Size(105, 20)
        Me.lblTextStyle.TabIndex = 11040
        Me.lblTextStyle.Text = "Font Style"
        '
        'txtTextSize
        '
        Me.txtTextSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextSize.Location = New System.Drawing.Point(340, 40)
        Me.txtTextSize.Name = "txtTextSize"
        Me.txtTextSize.Size = New System.Drawing.Size(85, 20)
        Me.txtTextSize.TabIndex = 11080
        Me.txtTextSize.Text = ""
        '
        'txtTextStyle
        '
        Me.txtTextStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextStyle.Location = New System.Drawing.Point(215, 40)
        Me.txtTextStyle.Name = "txtTextStyle"
        Me.txtTextStyle.Size = New System.Drawing.Size(105, 20)
        Me.txtTextStyle.TabIndex = 11050
        Me.txtTextStyle.Text = ""
        '
        'lstTextStyle
        '
        Me.lstTextStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTextStyle.Items.AddRange(New Object() {"Normal", "Bold", "Italic", "Bold Italic"})
        Me.lstTextStyle.Location = New System.Drawing.Point(220, 60)
        Me.lstTextStyle.Name = "lstTextStyle"
        Me.lstTextStyle.Size = New System.Drawing.Size(100, 67)
        Me.lstTextStyle.TabIndex = 11060
        '
        'pnlTextNotEditable
        '
        Me.pnlTextNotEditable.Controls.Add(Me.lblTextNotEditable)
        Me.pnlTextNotEditable.Location = New System.Drawing.Point(5, 10)
        Me.pnlTextNotEditable.Name = "pnlTextNotEditable"
        Me.pnlTextNotEditable.Size = New System.Drawing.Size(440, 80)
        Me.pnlTextNotEditable.TabIndex = 2
        '
        'lblTextNotEditable
        '
        Me.lblTextNotEditable.Location = New System.Drawing.Point(10, 10)
        Me.lblTextNotEditable.Name = "lblTextNotEditable"
        Me.lblTextNotEditable.Size = New System.Drawing.Size(395, 60)
        Me.lblTextNotEditable.TabIndex = 0
        Me.lblTextNotEditable.Text = "Text format cannot be edited because there are any fields in this selection. Inse" & _
            "rt fields before editing."
        '
        'tabBorderSelect
        '
        Me.tabBorderSelect.Controls.Add(Me.btnBorderVisibilityTop)
        Me.tabBorderSelect.Controls.Add(Me.grpPadding)
        Me.tabBorderSelect.Controls.Add(Me.pnlBorderSelect)
        Me.tabBorderSelect.Controls.Add(Me.grpBorderSelect)
        Me.tabBorderSelect.Controls.Add(Me.btnBorderVisibilityBottom)
        Me.tabBorderSelect.Controls.Add(Me.btnBorderVisibilityLeft)
        Me.tabBorderSelect.Controls.Add(Me.btnBorderVisibilityRight)
        Me.tabBorderSelect.Controls.Add(Me.btnBorderVisibilityVertical)
        Me.tabBorderSelect.Controls.Add(Me.btnBorderVisibilityHorizontal)
        Me.tabBorderSelect.Location = New System.Drawing.Point(4, 22)
        Me.tabBorderSelect.Name = "tabBorderSelect"
        Me.tabBorderSelect.Size = New System.Drawing.Size(452, 284)
        Me.tabBorderSelect.TabIndex = 3
        Me.tabBorderSelect.Text = "Border"
        '
        'btnBorderVisibilityTop
        '
        Me.btnBorderVisibilityTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnBorderVisibilityTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderVisibilityTop.Location = New System.Drawing.Point(5, 15)
        Me.btnBorderVisibilityTop.Name = "btnBorderVisibilityTop"
        Me.btnBorderVisibilityTop.Size = New System.Drawing.Size(25, 24)
        Me.btnBorderVisibilityTop.TabIndex = 13110
        '
        'grpPadding
        '
        Me.grpPadding.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPadding.Controls.Add(Me.cmbPaddingSelectTop)
        Me.grpPadding.Controls.Add(Me.lblPaddingSelectTop)
        Me.grpPadding.Controls.Add(Me.cmbPaddingSelectBottom)
        Me.grpPadding.Controls.Add(Me.lblPaddingSelectBottom)
        Me.grpPadding.Controls.Add(Me.cmbPaddingSelectRight)
        Me.grpPadding.Controls.Add(Me.lblPaddingSelectRight)
        Me.grpPadding.Controls.Add(Me.cmbPaddingSelectLeft)
        Me.grpPadding.Controls.Add(Me.lblPaddingSelectLeft)
        Me.grpPadding.Location = New System.Drawing.Point(5, 165)
        Me.grpPadding.Name = "grpPadding"
        Me.grpPadding.Size = New System.Drawing.Size(440, 85)
        Me.grpPadding.TabIndex = 5
        Me.grpPadding.TabStop = False
        Me.grpPadding.Text = "Padding"
        '
        'cmbPaddingSelectTop
        '
        Me.cmbPaddingSelectTop.Location = New System.Drawing.Point(90, 25)
        Me.cmbPaddingSelectTop.Name = "cmbPaddingSelectTop"
        Me.cmbPaddingSelectTop.Size = New System.Drawing.Size(75, 21)
        Me.cmbPaddingSelectTop.TabIndex = 13410
        '
        'lblPaddingSelectTop
        '
        Me.lblPaddingSelectTop.Location = New System.Drawing.Point(10, 25)
        Me.lblPaddingSelectTop.Name = "lblPaddingSelectTop"
        Me.lblPaddingSelectTop.Size = New System.Drawing.Size(80, 21)
        Me.lblPaddingSelectTop.TabIndex = 13101
        Me.lblPaddingSelectTop.Text = "Top"
        '
        'cmbPaddingSelectBottom
        '
        Me.cmbPaddingSelectBottom.Location = New System.Drawing.Point(90, 55)
        Me.cmbPaddingSelectBottom.Name = "cmbPaddingSelectBottom"
        Me.cmbPaddingSelectBottom.Size = New System.Drawing.Size(75, 21)
        Me.cmbPaddingSelectBottom.TabIndex = 13420
        '
        'lblPaddingSelectBottom
        '
        Me.lblPaddingSelectBottom.Location = New System.Drawing.Point(10, 55)
        Me.lblPaddingSelectBottom.Name = "lblPaddingSelectBottom"
        Me.lblPaddingSelectBottom.Size = New System.Drawing.Size(80, 21)
        Me.lblPaddingSelectBottom.TabIndex = 13401
        Me.lblPaddingSelectBottom.Text = "Bottom"
        '
        'cmbPaddingSelectRight
        '
        Me.cmbPaddingSelectRight.Location = New System.Drawing.Point(315, 55)
        Me.cmbPaddingSelectRight.Name = "cmbPaddingSelectRight"
        Me.cmbPaddingSelectRight.Size = New System.Drawing.Size(75, 21)
        Me.cmbPaddingSelectRight.TabIndex = 13440
        '
        'lblPaddingSelectRight
        '
        Me.lblPaddingSelectRight.Location = New System.Drawing.Point(235, 55)
        Me.lblPaddingSelectRight.Name = "lblPaddingSelectRight"
        Me.lblPaddingSelectRight.Size = New System.Drawing.Size(80, 21)
        Me.lblPaddingSelectRight.TabIndex = 13401
        Me.lblPaddingSelectRight.Text = "Right"
        '
        'cmbPaddingSelectLeft
        '
        Me.cmbPaddingSelectLeft.Location = New System.Drawing.Point(315, 25)
        Me.cmbPaddingSelectLeft.Name = "cmbPaddingSelectLeft"
        Me.cmbPaddingSelectLeft.Size = New System.Drawing.Size(75, 21)
        Me.cmbPaddingSelectLeft.TabIndex = 13430
        '
        'lblPaddingSelectLeft
        '
        Me.lblPaddingSelectLeft.Location = New System.Drawing.Point(235, 25)
        Me.lblPaddingSelectLeft.Name = "lblPaddingSelectLeft"
        Me.lblPaddingSelectLeft.Size = New System.Drawing.Size(80, 21)
        Me.lblPaddingSelectLeft.TabIndex = 13401
        Me.lblPaddingSelectLeft.Text = "Left"
        '
        'pnlBorderSelect
        '
        Me.pnlBorderSelect.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBorderSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderVisualizationVertical)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderVisualizationHorizontal)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyCenter)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerHorRight)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerHorLeft)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerVerBottom)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerVerTop)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderVisualizationBottom)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderVisualizationTop)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderVisualizationRight)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderVisualizationLeft)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerRightTop)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerRightBottom)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerLeftBottom)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerLeftTop)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerBottomLeft)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerBottomRight)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerTopLeft)
        Me.pnlBorderSelect.Controls.Add(Me.pnlCornerTopRight)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyHorizontal)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyVertical)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyBottom)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyTop)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyLeft)
        Me.pnlBorderSelect.Controls.Add(Me.pnlBorderApplyRight)
        Me.pnlBorderSelect.Location = New System.Drawing.Point(35, 10)
        Me.pnlBorderSelect.Name = "pnlBorderSelect"
        Me.pnlBorderSelect.Size = New System.Drawing.Size(170, 115)
        Me.pnlBorderSelect.TabIndex = 4
        '
        'pnlBorderVisualizationVertical
        '
        Me.pnlBorderVisualizationVertical.BackColor = System.Drawing.Color.Black
        Me.pnlBorderVisualizationVertical.Location = New System.Drawing.Point(84, 16)
        Me.pnlBorderVisualizationVertical.Name = "pnlBorderVisualizationVertical"
        Me.pnlBorderVisualizationVertical.Size = New System.Drawing.Size(1, 80)
        Me.pnlBorderVisualizationVertical.TabIndex = 18
        '
        'pnlBorderVisualizationHorizontal
        '
        Me.pnlBorderVisualizationHorizontal.BackColor = System.Drawing.Color.Black
        Me.pnlBorderVisualizationHorizontal.Location = New System.Drawing.Point(17, 56)
        Me.pnlBorderVisualizationHorizontal.Name = "pnlBorderVisualizationHorizontal"
        Me.pnlBorderVisualizationHorizontal.Size = New System.Drawing.Size(135, 1)
        Me.pnlBorderVisualizationHorizontal.TabIndex = 19
        '
        'pnlBorderApplyCenter
        '
        Me.pnlBorderApplyCenter.Location = New System.Drawing.Point(75, 47)
        Me.pnlBorderApplyCenter.Name = "pnlBorderApplyCenter"
        Me.pnlBorderApplyCenter.Size = New System.Drawing.Size(20, 20)
        Me.pnlBorderApplyCenter.TabIndex = 20
        '
        'pnlCornerHorRight
        '
        Me.pnlCornerHorRight.BackColor = System.Drawing.Color.Black
        Me.pnlCornerHorRight.Location = New System.Drawing.Point(145, 56)
        Me.pnlCornerHorRight.Name = "pnlCornerHorRight"
        Me.pnlCornerHorRight.Size = New System.Drawing.Size(15, 1)
        Me.pnlCornerHorRight.TabIndex = 17
        '
        'pnlCornerHorLeft
        '
        Me.pnlCornerHorLeft.BackColor = System.Drawing.Color.Black
        Me.pnlCornerHorLeft.Location = New System.Drawing.Point(5, 56)
        Me.pnlCornerHorLeft.Name = "pnlCornerHorLeft"
        Me.pnlCornerHorLeft.Size = New System.Drawing.Size(15, 1)
        Me.pnlCornerHorLeft.TabIndex = 16
        '
        'pnlCornerVerBottom
        '
        Me.pnlCornerVerBottom.BackColor = System.Drawing.Color.Black
        Me.pnlCornerVerBottom.Location = New System.Drawing.Point(84, 90)
        Me.pnlCornerVerBottom.Name = "pnlCornerVerBottom"
        Me.pnlCornerVerBottom.Size = New System.Drawing.Size(1, 15)
        Me.pnlCornerVerBottom.TabIndex = 15
        '
        'pnlCornerVerTop
        '
        Me.pnlCornerVerTop.BackColor = System.Drawing.Color.Black
        Me.pnlCornerVerTop.Location = New System.Drawing.Point(84, 5)
        Me.pnlCornerVerTop.Name = "pnlCornerVerTop"
        Me.pnlCornerVerTop.Size = New System.Drawing.Size(1, 15)
        Me.pnlCornerVerTop.TabIndex = 14
        '
        'pnlBorderVisualizationBottom
        '
        Me.pnlBorderVisualizationBottom.BackColor = System.Drawing.Color.Black
        Me.pnlBorderVisualizationBottom.Location = New System.Drawing.Point(15, 95)
        Me.pnlBorderVisualizationBottom.Name = "pnlBorderVisualizationBottom"
        Me.pnlBorderVisualizationBottom.Size = New System.Drawing.Size(135, 1)
        Me.pnlBorderVisualizationBottom.TabIndex = 5
        '
        'pnlBorderVisualizationTop
        '
        Me.pnlBorderVisualizationTop.BackColor = System.Drawing.Color.Black
        Me.pnlBorderVisualizationTop.Location = New System.Drawing.Point(15, 15)
        Me.pnlBorderVisualizationTop.Name = "pnlBorderVisualizationTop"
        Me.pnlBorderVisualizationTop.Size = New System.Drawing.Size(135, 1)
        Me.pnlBorderVisualizationTop.TabIndex = 6
        '
        'pnlBorderVisualizationRight
        '
        Me.pnlBorderVisualizationRight.BackColor = System.Drawing.Color.Black
        Me.pnlBorderVisualizationRight.Location = New System.Drawing.Point(150, 15)
        Me.pnlBorderVisualizationRight.Name = "pnlBorderVisualizationRight"
        Me.pnlBorderVisualizationRight.Size = New System.Drawing.Size(1, 80)
        Me.pnlBorderVisualizationRight.TabIndex = 11
        '
        'pnlBorderVisualizationLeft
        '
        Me.pnlBorderVisualizationLeft.BackColor = System.Drawing.Color.Black
        Me.pnlBorderVisualizationLeft.Location = New System.Drawing.Point(15, 15)
        Me.pnlBorderVisualizationLeft.Name = "pnlBorderVisualizationLeft"
        Me.pnlBorderVisualizationLeft.Size = New System.Drawing.Size(1, 80)
        Me.pnlBorderVisualizationLeft.TabIndex = 6
        '
        'pnlCornerRightTop
        '
        Me.pnlCornerRightTop.BackColor = System.Drawing.Color.Black
        Me.pnlCornerRightTop.Location = New System.Drawing.Point(150, 15)
        Me.pnlCornerRightTop.Name = "pnlCornerRightTop"
        Me.pnlCornerRightTop.Size = New System.Drawing.Size(10, 1)
        Me.pnlCornerRightTop.TabIndex = 6
        '
        'pnlCornerRightBottom
        '
        Me.pnlCornerRightBottom.BackColor = System.Drawing.Color.Black
        Me.pnlCornerRightBottom.Location = New System.Drawing.Point(150, 95)
        Me.pnlCornerRightBottom.Name = "pnlCornerRightBottom"
        Me.pnlCornerRightBottom.Size = New System.Drawing.Size(10, 1)
        Me.pnlCornerRightBottom.TabIndex = 5
        '
        'pnlCornerLeftBottom
        '
        Me.pnlCornerLeftBottom.BackColor = System.Drawing.Color.Black
        Me.pnlCornerLeftBottom.Location = New System.Drawing.Point(5, 95)
        Me.pnlCornerLeftBottom.Name = "pnlCornerLeftBottom"
        Me.pnlCornerLeftBottom.Size = New System.Drawing.Size(10, 1)
        Me.pnlCornerLeftBottom.TabIndex = 4
        '
        'pnlCornerLeftTop
        '
        Me.pnlCornerLeftTop.BackColor = System.Drawing.Color.Black
        Me.pnlCornerLeftTop.Location = New System.Drawing.Point(5, 15)
        Me.pnlCornerLeftTop.Name = "pnlCornerLeftTop"
        Me.pnlCornerLeftTop.Size = New System.Drawing.Size(10, 1)
        Me.pnlCornerLeftTop.TabIndex = 3
        '
        'pnlCornerBottomLeft
        '
        Me.pnlCornerBottomLeft.BackColor = System.Drawing.Color.Black
        Me.pnlCornerBottomLeft.Location = New System.Drawing.Point(15, 95)
        Me.pnlCornerBottomLeft.Name = "pnlCornerBottomLeft"
        Me.pnlCornerBottomLeft.Size = New System.Drawing.Size(1, 10)
        Me.pnlCornerBottomLeft.TabIndex = 2
        '
        'pnlCornerBottomRight
        '
        Me.pnlCornerBottomRight.BackColor = System.Drawing.Color.Black
        Me.pnlCornerBottomRight.Location = New System.Drawing.Point(150, 95)
        Me.pnlCornerBottomRight.Name = "pnlCornerBottomRight"
        Me.pnlCornerBottomRight.Size = New System.Drawing.Size(1, 10)
        Me.pnlCornerBottomRight.TabIndex = 1
        '
        'pnlCornerTopLeft
        '
        Me.pnlCornerTopLeft.BackColor = System.Drawing.Color.Black
        Me.pnlCornerTopLeft.Location = New System.Drawing.Point(15, 5)
        Me.pnlCornerTopLeft.Name = "pnlCornerTopLeft"
        Me.pnlCornerTopLeft.Size = New System.Drawing.Size(1, 10)
        Me.pnlCornerTopLeft.TabIndex = 0
        '
        'pnlCornerTopRight
        '
        Me.pnlCornerTopRight.BackColor = System.Drawing.Color.Black
        Me.pnlCornerTopRight.Location = New System.Drawing.Point(150, 5)
        Me.pnlCornerTopRight.Name = "pnlCornerTopRight"
        Me.pnlCornerTopRight.Size = New System.Drawing.Size(1, 10)
        Me.pnlCornerTopRight.TabIndex = 0
        '
        'pnlBorderApplyHorizontal
        '
        Me.pnlBorderApplyHorizontal.Location = New System.Drawing.Point(25, 47)
        Me.pnlBorderApplyHorizontal.Name = "pnlBorderApplyHorizontal"
        Me.pnlBorderApplyHorizontal.Size = New System.Drawing.Size(115, 20)
        Me.pnlBorderApplyHorizontal.TabIndex = 13
        '
        'pnlBorderApplyVertical
        '
        Me.pnlBorderApplyVertical.Location = New System.Drawing.Point(75, 25)
        Me.pnlBorderApplyVertical.Name = "pnlBorderApplyVertical"
        Me.pnlBorderApplyVertical.Size = New System.Drawing.Size(20, 60)
        Me.pnlBorderApplyVertical.TabIndex = 12
        '
        'pnlBorderApplyBottom
        '
        Me.pnlBorderApplyBottom.Location = New System.Drawing.Point(15, 80)
        Me.pnlBorderApplyBottom.Name = "pnlBorderApplyBottom"
        Me.pnlBorderApplyBottom.Size = New System.Drawing.Size(135, 30)
        Me.pnlBorderApplyBottom.TabIndex = 8
        '
        'pnlBorderApplyTop
        '
        Me.pnlBorderApplyTop.Location = New System.Drawing.Point(15, 0)
        Me.pnlBorderApplyTop.Name = "pnlBorderApplyTop"
        Me.pnlBorderApplyTop.Size = New System.Drawing.Size(135, 30)
        Me.pnlBorderApplyTop.TabIndex = 7
        '
        'pnlBorderApplyLeft
        '
        Me.pnlBorderApplyLeft.Location = New System.Drawing.Point(5, 15)
        Me.pnlBorderApplyLeft.Name = "pnlBorderApplyLeft"
        Me.pnlBorderApplyLeft.Size = New System.Drawing.Size(35, 80)
        Me.pnlBorderApplyLeft.TabIndex = 9
        '
        'pnlBorderApplyRight
        '
        Me.pnlBorderApplyRight.Location = New System.Drawing.Point(125, 16)
        Me.pnlBorderApplyRight.Name = "pnlBorderApplyRight"
        Me.pnlBorderApplyRight.Size = New System.Drawing.Size(40, 80)
        Me.pnlBorderApplyRight.TabIndex = 10
        '
        'grpBorderSelect
        '
        Me.grpBorderSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBorderSelect.Controls.Add(Me.lblBorderWidthSelect)
        Me.grpBorderSelect.Controls.Add(Me.cmbBorderWidthSelect)
        Me.grpBorderSelect.Controls.Add(Me.lblBorderColorSelect)
        Me.grpBorderSelect.Controls.Add(Me.lblBorderStyleSelect)
        Me.grpBorderSelect.Controls.Add(Me.cmbBorderStyleSelect)
        Me.grpBorderSelect.Controls.Add(Me.btnBorderColorSelect)
        Me.grpBorderSelect.Controls.Add(Me.pnlBorderColorSelect)
        Me.grpBorderSelect.Controls.Add(Me.txtBorderColorSelect)
        Me.grpBorderSelect.Location = New System.Drawing.Point(215, 5)
        Me.grpBorderSelect.Name = "grpBorderSelect"
        Me.grpBorderSelect.Size = New System.Drawing.Size(230, 120)
        Me.grpBorderSelect.TabIndex = 3
        Me.grpBorderSelect.TabStop = False
        Me.grpBorderSelect.Text = "Line"
        '
        'lblBorderWidthSelect
        '
        Me.lblBorderWidthSelect.Location = New System.Drawing.Point(10, 55)
        Me.lblBorderWidthSelect.Name = "lblBorderWidthSelect"
        Me.lblBorderWidthSelect.Size = New System.Drawing.Size(80, 21)
        Me.lblBorderWidthSelect.TabIndex = 13230
        Me.lblBorderWidthSelect.Text = "Width"
        '
        'cmbBorderWidthSelect
        '
        Me.cmbBorderWidthSelect.Location = New System.Drawing.Point(90, 55)
        Me.cmbBorderWidthSelect.Name = "cmbBorderWidthSelect"
        Me.cmbBorderWidthSelect.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderWidthSelect.TabIndex = 13240
        '
        'lblBorderColorSelect
        '
        Me.lblBorderColorSelect.Location = New System.Drawing.Point(10, 85)
        Me.lblBorderColorSelect.Name = "lblBorderColorSelect"
        Me.lblBorderColorSelect.Size = New System.Drawing.Size(80, 21)
        Me.lblBorderColorSelect.TabIndex = 13250
        Me.lblBorderColorSelect.Text = "Color"
        '
        'lblBorderStyleSelect
        '
        Me.lblBorderStyleSelect.Location = New System.Drawing.Point(10, 25)
        Me.lblBorderStyleSelect.Name = "lblBorderStyleSelect"
        Me.lblBorderStyleSelect.Size = New System.Drawing.Size(80, 21)
        Me.lblBorderStyleSelect.TabIndex = 13210
        Me.lblBorderStyleSelect.Text = "Style"
        '
        'cmbBorderStyleSelect
        '
        Me.cmbBorderStyleSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyleSelect.Location = New System.Drawing.Point(90, 25)
        Me.cmbBorderStyleSelect.Name = "cmbBorderStyleSelect"
        Me.cmbBorderStyleSelect.Size = New System.Drawing.Size(121, 21)
        Me.cmbBorderStyleSelect.TabIndex = 13220
        '
        'btnBorderColorSelect
        '
        Me.btnBorderColorSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderColorSelect.Location = New System.Drawing.Point(125, 85)
        Me.btnBorderColorSelect.Name = "btnBorderColorSelect"
        Me.btnBorderColorSelect.Size = New System.Drawing.Size(20, 20)
        Me.btnBorderColorSelect.TabIndex = 13280
        Me.btnBorderColorSelect.Text = "..."
        Me.btnBorderColorSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBorderColorSelect
        '
        Me.pnlBorderColorSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderColorSelect.Location = New System.Drawing.Point(90, 85)
        Me.pnlBorderColorSelect.Name = "pnlBorderColorSelect"
        Me.pnlBorderColorSelect.Size = New System.Drawing.Size(30, 20)
        Me.pnlBorderColorSelect.TabIndex = 13260
        '
        'txtBorderColorSelect
        '
        Me.txtBorderColorSelect.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBorderColorSelect.Location = New System.Drawing.Point(150, 88)
        Me.txtBorderColorSelect.Name = "txtBorderColorSelect"
        Me.txtBorderColorSelect.ReadOnly = True
        Me.txtBorderColorSelect.Size = New System.Drawing.Size(70, 13)
        Me.txtBorderColorSelect.TabIndex = 13270
        Me.txtBorderColorSelect.Text = ""
        '
        'btnBorderVisibilityBottom
        '
        Me.btnBorderVisibilityBottom.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnBorderVisibilityBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderVisibilityBottom.Location = New System.Drawing.Point(5, 95)
        Me.btnBorderVisibilityBottom.Name = "btnBorderVisibilityBottom"
        Me.btnBorderVisibilityBottom.Size = New System.Drawing.Size(25, 24)
        Me.btnBorderVisibilityBottom.TabIndex = 13130
        '
        'btnBorderVisibilityLeft
        '
        Me.btnBorderVisibilityLeft.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnBorderVisibilityLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderVisibilityLeft.Location = New System.Drawing.Point(40, 130)
        Me.btnBorderVisibilityLeft.Name = "btnBorderVisibilityLeft"
        Me.btnBorderVisibilityLeft.Size = New System.Drawing.Size(25, 24)
        Me.btnBorderVisibilityLeft.TabIndex = 13140
        '
        'btnBorderVisibilityRight
        '
        Me.btnBorderVisibilityRight.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnBorderVisibilityRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderVisibilityRight.Location = New System.Drawing.Point(175, 130)
        Me.btnBorderVisibilityRight.Name = "btnBorderVisibilityRight"
        Me.btnBorderVisibilityRight.Size = New System.Drawing.Size(25, 24)
        Me.btnBorderVisibilityRight.TabIndex = 13160
        '
        'btnBorderVisibilityVertical
        '
        Me.btnBorderVisibilityVertical.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnBorderVisibilityVertical.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderVisibilityVertical.Location = New System.Drawing.Point(110, 130)
        Me.btnBorderVisibilityVertical.Name = "btnBorderVisibilityVertical"
        Me.btnBorderVisibilityVertical.Size = New System.Drawing.Size(25, 24)
        Me.btnBorderVisibilityVertical.TabIndex = 13150
        '
        'btnBorderVisibilityHorizontal
        '
        Me.btnBorderVisibilityHorizontal.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnBorderVisibilityHorizontal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderVisibilityHorizontal.Location = New System.Drawing.Point(5, 55)
        Me.btnBorderVisibilityHorizontal.Name = "btnBorderVisibilityHorizontal"
        Me.btnBorderVisibilityHorizontal.Size = New System.Drawing.Size(25, 24)
        Me.btnBorderVisibilityHorizontal.TabIndex = 13120
        '
        'tabBorder
        '
        Me.tabBorder.Controls.Add(Me.grpBorderTop)
        Me.tabBorder.Controls.Add(Me.grpBorderAll)
        Me.tabBorder.Controls.Add(Me.grpBorderBottom)
        Me.tabBorder.Controls.Add(Me.grpBorderRight)
        Me.tabBorder.Controls.Add(Me.grpBorderLeft)
        Me.tabBorder.Location = New System.Drawing.Point(4, 25)
        Me.tabBorder.Name = "tabBorder"
        Me.tabBorder.Size = New System.Drawing.Size(452, 281)
        Me.tabBorder.TabIndex = 2
        Me.tabBorder.Text = "   Border   "
        '
        'grpBorderTop
        '
        Me.grpBorderTop.Controls.Add(Me.lblBorderWidthTop)
        Me.grpBorderTop.Controls.Add(Me.cmbBorderWidthTop)
        Me.grpBorderTop.Controls.Add(Me.lblBorderColorTop)
        Me.grpBorderTop.Controls.Add(Me.lblBorderStyleTop)
        Me.grpBorderTop.Controls.Add(Me.cmbBorderPaddingTop)
        Me.grpBorderTop.Controls.Add(Me.lblBorderPaddingTop)
        Me.grpBorderTop.Controls.Add(Me.cmbBorderStyleTop)
        Me.grpBorderTop.Controls.Add(Me.btnBorderColorSelectTop)
        Me.grpBorderTop.Controls.Add(Me.pnlBorderColorTop)
        Me.grpBorderTop.Controls.Add(Me.txtBorderColorTopName)
        Me.grpBorderTop.Location = New System.Drawing.Point(160, 10)
        Me.grpBorderTop.Name = "grpBorderTop"
        Me.grpBorderTop.Size = New System.Drawing.Size(245, 125)
        Me.grpBorderTop.TabIndex = 2
        Me.grpBorderTop.TabStop = False
        Me.grpBorderTop.Text = "Top"
        '
        'lblBorderWidthTop
        '
        Me.lblBorderWidthTop.Location = New System.Drawing.Point(15, 45)
        Me.lblBorderWidthTop.Name = "lblBorderWidthTop"
        Me.lblBorderWidthTop.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderWidthTop.TabIndex = 13130
        Me.lblBorderWidthTop.Text = "Width"
        '
        'cmbBorderWidthTop
        '
        Me.cmbBorderWidthTop.Location = New System.Drawing.Point(115, 45)
        Me.cmbBorderWidthTop.Name = "cmbBorderWidthTop"
        Me.cmbBorderWidthTop.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderWidthTop.TabIndex = 13140
        '
        'lblBorderColorTop
        '
        Me.lblBorderColorTop.Location = New System.Drawing.Point(15, 70)
        Me.lblBorderColorTop.Name = "lblBorderColorTop"
        Me.lblBorderColorTop.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderColorTop.TabIndex = 13150
        Me.lblBorderColorTop.Text = "Color"
        '
        'lblBorderStyleTop
        '
        Me.lblBorderStyleTop.Location = New System.Drawing.Point(15, 20)
        Me.lblBorderStyleTop.Name = "lblBorderStyleTop"
        Me.lblBorderStyleTop.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderStyleTop.TabIndex = 13110
        Me.lblBorderStyleTop.Text = "Style"
        '
        'cmbBorderPaddingTop
        '
        Me.cmbBorderPaddingTop.Location = New System.Drawing.Point(115, 95)
        Me.cmbBorderPaddingTop.Name = "cmbBorderPaddingTop"
        Me.cmbBorderPaddingTop.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderPaddingTop.TabIndex = 13200
        '
        'lblBorderPaddingTop
        '
        Me.lblBorderPaddingTop.Location = New System.Drawing.Point(15, 95)
        Me.lblBorderPaddingTop.Name = "lblBorderPaddingTop"
        Me.lblBorderPaddingTop.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderPaddingTop.TabIndex = 13190
        Me.lblBorderPaddingTop.Text = "Padding"
        '
        'cmbBorderStyleTop
        '
        Me.cmbBorderStyleTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyleTop.Location = New System.Drawing.Point(115, 20)
        Me.cmbBorderStyleTop.Name = "cmbBorderStyleTop"
        Me.cmbBorderStyleTop.Size = New System.Drawing.Size(121, 21)
        Me.cmbBorderStyleTop.TabIndex = 13120
        '
        'btnBorderColorSelectTop
        '
        Me.btnBorderColorSelectTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBorderColorSelectTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderColorSelectTop.Location = New System.Drawing.Point(220, 70)
        Me.btnBorderColorSelectTop.Name = "btnBorderColorSelectTop"
        Me.btnBorderColorSelectTop.Size = New System.Drawing.Size(20, 20)
        Me.btnBorderColorSelectTop.TabIndex = 13180
        Me.btnBorderColorSelectTop.Text = "..."
        Me.btnBorderColorSelectTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBorderColorTop
        '
        Me.pnlBorderColorTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBorderColorTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderColorTop.Location = New System.Drawing.Point(115, 70)
        Me.pnlBorderColorTop.Name = "pnlBorderColorTop"
        Me.pnlBorderColorTop.Size = New System.Drawing.Size(30, 20)
        Me.pnlBorderColorTop.TabIndex = 13160
        '
        'txtBorderColorTopName
        '
        Me.txtBorderColorTopName.AutoSize = False
        Me.txtBorderColorTopName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBorderColorTopName.Location = New System.Drawing.Point(150, 70)
        Me.txtBorderColorTopName.Name = "txtBorderColorTopName"
        Me.txtBorderColorTopName.ReadOnly = True
        Me.txtBorderColorTopName.Size = New System.Drawing.Size(65, 20)
        Me.txtBorderColorTopName.TabIndex = 13170
        Me.txtBorderColorTopName.Text = ""
        '
        'grpBorderAll
        '
        Me.grpBorderAll.Controls.Add(Me.lblBorderWidthAll)
        Me.grpBorderAll.Controls.Add(Me.cmbBorderWidthAll)
        Me.grpBorderAll.Controls.Add(Me.lblBorderColorAll)
        Me.grpBorderAll.Controls.Add(Me.lblBorderStyleAll)
        Me.grpBorderAll.Controls.Add(Me.cmbBorderPaddingAll)
        Me.grpBorderAll.Controls.Add(Me.lblBorderPaddingAll)
        Me.grpBorderAll.Controls.Add(Me.cmbBorderStyleAll)
        Me.grpBorderAll.Controls.Add(Me.btnBorderColorSelectAll)
        Me.grpBorderAll.Controls.Add(Me.pnlBorderColorAll)
        Me.grpBorderAll.Controls.Add(Me.txtBorderColorAllName)
        Me.grpBorderAll.Location = New System.Drawing.Point(160, 150)
        Me.grpBorderAll.Name = "grpBorderAll"
        Me.grpBorderAll.Size = New System.Drawing.Size(245, 125)
        Me.grpBorderAll.TabIndex = 2
        Me.grpBorderAll.TabStop = False
        Me.grpBorderAll.Text = "All"
        '
        'lblBorderWidthAll
        '
        Me.lblBorderWidthAll.Location = New System.Drawing.Point(15, 45)
        Me.lblBorderWidthAll.Name = "lblBorderWidthAll"
        Me.lblBorderWidthAll.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderWidthAll.TabIndex = 13230
        Me.lblBorderWidthAll.Text = "Width"
        '
        'cmbBorderWidthAll
        '
        Me.cmbBorderWidthAll.Location = New System.Drawing.Point(115, 45)
        Me.cmbBorderWidthAll.Name = "cmbBorderWidthAll"
        Me.cmbBorderWidthAll.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderWidthAll.TabIndex = 13240
        '
        'lblBorderColorAll
        '
        Me.lblBorderColorAll.Location = New System.Drawing.Point(15, 70)
        Me.lblBorderColorAll.Name = "lblBorderColorAll"
        Me.lblBorderColorAll.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderColorAll.TabIndex = 13250
        Me.lblBorderColorAll.Text = "Color"
        '
        'lblBorderStyleAll
        '
        Me.lblBorderStyleAll.Location = New System.Drawing.Point(15, 20)
        Me.lblBorderStyleAll.Name = "lblBorderStyleAll"
        Me.lblBorderStyleAll.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderStyleAll.TabIndex = 13210
        Me.lblBorderStyleAll.Text = "Style"
        '
        'cmbBorderPaddingAll
        '
        Me.cmbBorderPaddingAll.Location = New System.Drawing.Point(115, 95)
        Me.cmbBorderPaddingAll.Name = "cmbBorderPaddingAll"
        Me.cmbBorderPaddingAll.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderPaddingAll.TabIndex = 13300
        '
        'lblBorderPaddingAll
        '
        Me.lblBorderPaddingAll.Location = New System.Drawing.Point(15, 95)
        Me.lblBorderPaddingAll.Name = "lblBorderPaddingAll"
        Me.lblBorderPaddingAll.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderPaddingAll.TabIndex = 13290
        Me.lblBorderPaddingAll.Text = "Padding"
        '
        'cmbBorderStyleAll
        '
        Me.cmbBorderStyleAll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyleAll.Location = New System.Drawing.Point(115, 20)
        Me.cmbBorderStyleAll.Name = "cmbBorderStyleAll"
        Me.cmbBorderStyleAll.Size = New System.Drawing.Size(121, 21)
        Me.cmbBorderStyleAll.TabIndex = 13220
        '
        'btnBorderColorSelectAll
        '
        Me.btnBorderColorSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBorderColorSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderColorSelectAll.Location = New System.Drawing.Point(220, 70)
        Me.btnBorderColorSelectAll.Name = "btnBorderColorSelectAll"
        Me.btnBorderColorSelectAll.Size = New System.Drawing.Size(20, 20)
        Me.btnBorderColorSelectAll.TabIndex = 13280
        Me.btnBorderColorSelectAll.Text = "..."
        Me.btnBorderColorSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBorderColorAll
        '
        Me.pnlBorderColorAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBorderColorAll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderColorAll.Location = New System.Drawing.Point(115, 70)
        Me.pnlBorderColorAll.Name = "pnlBorderColorAll"
        Me.pnlBorderColorAll.Size = New System.Drawing.Size(30, 20)
        Me.pnlBorderColorAll.TabIndex = 13260
        '
        'txtBorderColorAllName
        '
        Me.txtBorderColorAllName.AutoSize = False
        Me.txtBorderColorAllName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBorderColorAllName.Location = New System.Drawing.Point(150, 70)
        Me.txtBorderColorAllName.Name = "txtBorderColorAllName"
        Me.txtBorderColorAllName.ReadOnly = True
        Me.txtBorderColorAllName.Size = New System.Drawing.Size(65, 20)
        Me.txtBorderColorAllName.TabIndex = 13270
        Me.txtBorderColorAllName.Text = ""
        '
        'grpBorderBottom
        '
        Me.grpBorderBottom.Controls.Add(Me.lblBorderWidthBottom)
        Me.grpBorderBottom.Controls.Add(Me.cmbBorderWidthBottom)
        Me.grpBorderBottom.Controls.Add(Me.lblBorderColorBottom)
        Me.grpBorderBottom.Controls.Add(Me.lblBorderStyleBottom)
        Me.grpBorderBottom.Controls.Add(Me.cmbBorderPaddingBottom)
        Me.grpBorderBottom.Controls.Add(Me.lblBorderPaddingBottom)
        Me.grpBorderBottom.Controls.Add(Me.cmbBorderStyleBottom)
        Me.grpBorderBottom.Controls.Add(Me.btnBorderColorSelectBottom)
        Me.grpBorderBottom.Controls.Add(Me.pnlBorderColorBottom)
        Me.grpBorderBottom.Controls.Add(Me.txtBorderColorBottomName)
        Me.grpBorderBottom.Location = New System.Drawing.Point(160, 290)
        Me.grpBorderBottom.Name = "grpBorderBottom"
        Me.grpBorderBottom.Size = New System.Drawing.Size(245, 125)
        Me.grpBorderBottom.TabIndex = 2
        Me.grpBorderBottom.TabStop = False
        Me.grpBorderBottom.Text = "Bottom"
        '
        'lblBorderWidthBottom
        '
        Me.lblBorderWidthBottom.Location = New System.Drawing.Point(15, 45)
        Me.lblBorderWidthBottom.Name = "lblBorderWidthBottom"
        Me.lblBorderWidthBottom.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderWidthBottom.TabIndex = 13330
        Me.lblBorderWidthBottom.Text = "Width"
        '
        'cmbBorderWidthBottom
        '
        Me.cmbBorderWidthBottom.Location = New System.Drawing.Point(115, 45)
        Me.cmbBorderWidthBottom.Name = "cmbBorderWidthBottom"
        Me.cmbBorderWidthBottom.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderWidthBottom.TabIndex = 13340
        '
        'lblBorderColorBottom
        '
        Me.lblBorderColorBottom.Location = New System.Drawing.Point(15, 70)
        Me.lblBorderColorBottom.Name = "lblBorderColorBottom"
        Me.lblBorderColorBottom.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderColorBottom.TabIndex = 13350
        Me.lblBorderColorBottom.Text = "Color"
        '
        'lblBorderStyleBottom
        '
        Me.lblBorderStyleBottom.Location = New System.Drawing.Point(15, 20)
        Me.lblBorderStyleBottom.Name = "lblBorderStyleBottom"
        Me.lblBorderStyleBottom.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderStyleBottom.TabIndex = 13310
        Me.lblBorderStyleBottom.Text = "Style"
        '
        'cmbBorderPaddingBottom
        '
        Me.cmbBorderPaddingBottom.Location = New System.Drawing.Point(115, 95)
        Me.cmbBorderPaddingBottom.Name = "cmbBorderPaddingBottom"
        Me.cmbBorderPaddingBottom.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderPaddingBottom.TabIndex = 13400
        '
        'lblBorderPaddingBottom
        '
        Me.lblBorderPaddingBottom.Location = New System.Drawing.Point(15, 95)
        Me.lblBorderPaddingBottom.Name = "lblBorderPaddingBottom"
        Me.lblBorderPaddingBottom.Size = New System.Drawing.Size(100, 21)
        Me.lblBorderPaddingBottom.TabIndex = 13390
        Me.lblBorderPaddingBottom.Text = "Padding"
        '
        'cmbBorderStyleBottom
        '
        Me.cmbBorderStyleBottom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyleBottom.Location = New System.Drawing.Point(115, 20)
        Me.cmbBorderStyleBottom.Name = "cmbBorderStyleBottom"
        Me.cmbBorderStyleBottom.Size = New System.Drawing.Size(121, 21)
        Me.cmbBorderStyleBottom.TabIndex = 13320
        '
        'btnBorderColorSelectBottom
        '
        Me.btnBorderColorSelectBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBorderColorSelectBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderColorSelectBottom.Location = New System.Drawing.Point(220, 70)
        Me.btnBorderColorSelectBottom.Name = "btnBorderColorSelectBottom"
        Me.btnBorderColorSelectBottom.Size = New System.Drawing.Size(20, 20)
        Me.btnBorderColorSelectBottom.TabIndex = 13380
        Me.btnBorderColorSelectBottom.Text = "..."
        Me.btnBorderColorSelectBottom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBorderColorBottom
        '
        Me.pnlBorderColorBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBorderColorBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderColorBottom.Location = New System.Drawing.Point(115, 70)
        Me.pnlBorderColorBottom.Name = "pnlBorderColorBottom"
        Me.pnlBorderColorBottom.Size = New System.Drawing.Size(30, 20)
        Me.pnlBorderColorBottom.TabIndex = 13360
        '
        'txtBorderColorBottomName
        '
        Me.txtBorderColorBottomName.AutoSize = False
        Me.txtBorderColorBottomName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBorderColorBottomName.Location = New System.Drawing.Point(150, 70)
        Me.txtBorderColorBottomName.Name = "txtBorderColorBottomName"
        Me.txtBorderColorBottomName.ReadOnly = True
        Me.txtBorderColorBottomName.Size = New System.Drawing.Size(65, 20)
        Me.txtBorderColorBottomName.TabIndex = 13370
        Me.txtBorderColorBottomName.Text = ""
        '
        'grpBorderRight
        '
        Me.grpBorderRight.Controls.Add(Me.lblBorderWidthRight)
        Me.grpBorderRight.Controls.Add(Me.cmbBorderWidthRight)
        Me.grpBorderRight.Controls.Add(Me.lblBorderColorRight)
        Me.grpBorderRight.Controls.Add(Me.lblBorderStyleRight)
        Me.grpBorderRight.Controls.Add(Me.cmbBorderPaddingRight)
        Me.grpBorderRight.Controls.Add(Me.lblBorderPaddingRight)
        Me.grpBorderRight.Controls.Add(Me.cmbBorderStyleRight)
        Me.grpBorderRight.Controls.Add(Me.btnBorderColorSelectRight)
        Me.grpBorderRight.Controls.Add(Me.pnlBorderColorRight)
        Me.grpBorderRight.Controls.Add(Me.txtBorderColorRightName)
        Me.grpBorderRight.Location = New System.Drawing.Point(420, 100)
        Me.grpBorderRight.Name = "grpBorderRight"
        Me.grpBorderRight.Size = New System.Drawing.Size(140, 220)
        Me.grpBorderRight.TabIndex = 2
        Me.grpBorderRight.TabStop = False
        Me.grpBorderRight.Text = "Right"
        Me.grpBorderRight.Visible = False
        '
        'lblBorderWidthRight
        '
        Me.lblBorderWidthRight.Location = New System.Drawing.Point(15, 70)
        Me.lblBorderWidthRight.Name = "lblBorderWidthRight"
        Me.lblBorderWidthRight.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderWidthRight.TabIndex = 13430
        Me.lblBorderWidthRight.Text = "Width"
        '
        'cmbBorderWidthRight
        '
        Me.cmbBorderWidthRight.Location = New System.Drawing.Point(15, 90)
        Me.cmbBorderWidthRight.Name = "cmbBorderWidthRight"
        Me.cmbBorderWidthRight.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderWidthRight.TabIndex = 13440
        '
        'lblBorderColorRight
        '
        Me.lblBorderColorRight.Location = New System.Drawing.Point(15, 120)
        Me.lblBorderColorRight.Name = "lblBorderColorRight"
        Me.lblBorderColorRight.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderColorRight.TabIndex = 13450
        Me.lblBorderColorRight.Text = "Color"
        '
        'lblBorderStyleRight
        '
        Me.lblBorderStyleRight.Location = New System.Drawing.Point(15, 20)
        Me.lblBorderStyleRight.Name = "lblBorderStyleRight"
        Me.lblBorderStyleRight.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderStyleRight.TabIndex = 13410
        Me.lblBorderStyleRight.Text = "Style"
        '
        'cmbBorderPaddingRight
        '
        Me.cmbBorderPaddingRight.Location = New System.Drawing.Point(15, 190)
        Me.cmbBorderPaddingRight.Name = "cmbBorderPaddingRight"
        Me.cmbBorderPaddingRight.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderPaddingRight.TabIndex = 13500
        '
        'lblBorderPaddingRight
        '
        Me.lblBorderPaddingRight.Location = New System.Drawing.Point(15, 170)
        Me.lblBorderPaddingRight.Name = "lblBorderPaddingRight"
        Me.lblBorderPaddingRight.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderPaddingRight.TabIndex = 13490
        Me.lblBorderPaddingRight.Text = "Padding"
        '
        'cmbBorderStyleRight
        '
        Me.cmbBorderStyleRight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyleRight.Location = New System.Drawing.Point(15, 40)
        Me.cmbBorderStyleRight.Name = "cmbBorderStyleRight"
        Me.cmbBorderStyleRight.Size = New System.Drawing.Size(121, 21)
        Me.cmbBorderStyleRight.TabIndex = 13420
        '
        'btnBorderColorSelectRight
        '
        Me.btnBorderColorSelectRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBorderColorSelectRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderColorSelectRight.Location = New System.Drawing.Point(115, 145)
        Me.btnBorderColorSelectRight.Name = "btnBorderColorSelectRight"
        Me.btnBorderColorSelectRight.Size = New System.Drawing.Size(20, 20)
        Me.btnBorderColorSelectRight.TabIndex = 13480
        Me.btnBorderColorSelectRight.Text = "..."
        Me.btnBorderColorSelectRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBorderColorRight
        '
        Me.pnlBorderColorRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBorderColorRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderColorRight.Location = New System.Drawing.Point(15, 145)
        Me.pnlBorderColorRight.Name = "pnlBorderColorRight"
        Me.pnlBorderColorRight.Size = New System.Drawing.Size(30, 20)
        Me.pnlBorderColorRight.TabIndex = 13460
        '
        'txtBorderColorRightName
        '
        Me.txtBorderColorRightName.AutoSize = False
        Me.txtBorderColorRightName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBorderColorRightName.Location = New System.Drawing.Point(45, 145)
        Me.txtBorderColorRightName.Name = "txtBorderColorRightName"
        Me.txtBorderColorRightName.ReadOnly = True
        Me.txtBorderColorRightName.Size = New System.Drawing.Size(65, 20)
        Me.txtBorderColorRightName.TabIndex = 13470
        Me.txtBorderColorRightName.Text = ""
        '
        'grpBorderLeft
        '
        Me.grpBorderLeft.Controls.Add(Me.pnlBorderColorLeft)
        Me.grpBorderLeft.Controls.Add(Me.btnBorderColorSelectLeft)
        Me.grpBorderLeft.Controls.Add(Me.lblBorderWidthLeft)
        Me.grpBorderLeft.Controls.Add(Me.cmbBorderWidthLeft)
        Me.grpBorderLeft.Controls.Add(Me.lblBorderColorLeft)
        Me.grpBorderLeft.Controls.Add(Me.lblBorderStyleLeft)
        Me.grpBorderLeft.Controls.Add(Me.cmbBorderPaddingLeft)
        Me.grpBorderLeft.Controls.Add(Me.lblBorderPaddingLeft)
        Me.grpBorderLeft.Controls.Add(Me.cmbBorderStyleLeft)
        Me.grpBorderLeft.Controls.Add(Me.txtBorderColorLeftName)
        Me.grpBorderLeft.Location = New System.Drawing.Point(5, 100)
        Me.grpBorderLeft.Name = "grpBorderLeft"
        Me.grpBorderLeft.Size = New System.Drawing.Size(140, 220)
        Me.grpBorderLeft.TabIndex = 2
        Me.grpBorderLeft.TabStop = False
        Me.grpBorderLeft.Text = "Left"
        '
        'pnlBorderColorLeft
        '
        Me.pnlBorderColorLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBorderColorLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorderColorLeft.Location = New System.Drawing.Point(15, 145)
        Me.pnlBorderColorLeft.Name = "pnlBorderColorLeft"
        Me.pnlBorderColorLeft.Size = New System.Drawing.Size(30, 20)
        Me.pnlBorderColorLeft.TabIndex = 13060
        '
        'btnBorderColorSelectLeft
        '
        Me.btnBorderColorSelectLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBorderColorSelectLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBorderColorSelectLeft.Location = New System.Drawing.Point(115, 145)
        Me.btnBorderColorSelectLeft.Name = "btnBorderColorSelectLeft"
        Me.btnBorderColorSelectLeft.Size = New System.Drawing.Size(20, 20)
        Me.btnBorderColorSelectLeft.TabIndex = 13080
        Me.btnBorderColorSelectLeft.Text = "..."
        Me.btnBorderColorSelectLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBorderWidthLeft
        '
        Me.lblBorderWidthLeft.Location = New System.Drawing.Point(15, 70)
        Me.lblBorderWidthLeft.Name = "lblBorderWidthLeft"
        Me.lblBorderWidthLeft.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderWidthLeft.TabIndex = 13030
        Me.lblBorderWidthLeft.Text = "Width"
        '
        'cmbBorderWidthLeft
        '
        Me.cmbBorderWidthLeft.Location = New System.Drawing.Point(15, 90)
        Me.cmbBorderWidthLeft.Name = "cmbBorderWidthLeft"
        Me.cmbBorderWidthLeft.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderWidthLeft.TabIndex = 13040
        '
        'lblBorderColorLeft
        '
        Me.lblBorderColorLeft.Location = New System.Drawing.Point(15, 120)
        Me.lblBorderColorLeft.Name = "lblBorderColorLeft"
        Me.lblBorderColorLeft.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderColorLeft.TabIndex = 13050
        Me.lblBorderColorLeft.Text = "Color"
        '
        'lblBorderStyleLeft
        '
        Me.lblBorderStyleLeft.Location = New System.Drawing.Point(15, 20)
        Me.lblBorderStyleLeft.Name = "lblBorderStyleLeft"
        Me.lblBorderStyleLeft.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderStyleLeft.TabIndex = 13010
        Me.lblBorderStyleLeft.Text = "Style"
        '
        'cmbBorderPaddingLeft
        '
        Me.cmbBorderPaddingLeft.Location = New System.Drawing.Point(15, 190)
        Me.cmbBorderPaddingLeft.Name = "cmbBorderPaddingLeft"
        Me.cmbBorderPaddingLeft.Size = New System.Drawing.Size(75, 21)
        Me.cmbBorderPaddingLeft.TabIndex = 13100
        '
        'lblBorderPaddingLeft
        '
        Me.lblBorderPaddingLeft.Location = New System.Drawing.Point(15, 170)
        Me.lblBorderPaddingLeft.Name = "lblBorderPaddingLeft"
        Me.lblBorderPaddingLeft.Size = New System.Drawing.Size(100, 20)
        Me.lblBorderPaddingLeft.TabIndex = 13090
        Me.lblBorderPaddingLeft.Text = "Padding"
        '
        'cmbBorderStyleLeft
        '
        Me.cmbBorderStyleLeft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyleLeft.Location = New System.Drawing.Point(15, 40)
        Me.cmbBorderStyleLeft.Name = "cmbBorderStyleLeft"
        Me.cmbBorderStyleLeft.Size = New System.Drawing.Size(121, 21)
        Me.cmbBorderStyleLeft.TabIndex = 13020
        '
        'txtBorderColorLeftName
        '
        Me.txtBorderColorLeftName.AutoSize = False
        Me.txtBorderColorLeftName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBorderColorLeftName.Location = New System.Drawing.Point(50, 145)
        Me.txtBorderColorLeftName.Name = "txtBorderColorLeftName"
        Me.txtBorderColorLeftName.ReadOnly = True
        Me.txtBorderColorLeftName.Size = New System.Drawing.Size(65, 20)
        Me.txtBorderColorLeftName.TabIndex = 13070
        Me.txtBorderColorLeftName.Text = ""
        '
        'pnlPreview
        '
        Me.pnlPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreview.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPreview.CellFormatAllowed = True
        Me.pnlPreview.DisplayString = Nothing
        Me.pnlPreview.DragAndDropEnabled = False
        Me.pnlPreview.Format = Nothing
        Me.pnlPreview.HighlightBreakLine = False
        Me.pnlPreview.HighlightOnMouseOver = False
        Me.pnlPreview.Location = New System.Drawing.Point(-18, -2)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.RestrictBordersAndPadding = False
        Me.pnlPreview.ShowFormatTypeArea = True
        Me.pnlPreview.ShowToolTip = True
        Me.pnlPreview.Size = New System.Drawing.Size(335, 80)
        Me.pnlPreview.TabIndex = 1
        Me.pnlPreview.TextFormatAllowed = True
        '
        'grpPreview
        '
        Me.grpPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPreview.Controls.Add(Me.pnlPreviewContent)
        Me.grpPreview.Controls.Add(Me.txtPreviewText)
        Me.grpPreview.Controls.Add(Me.cmbPreviewWidth)
        Me.grpPreview.Controls.Add(Me.lblPreviewWidth)
        Me.grpPreview.Controls.Add(Me.lblPreviewHeight)
        Me.grpPreview.Controls.Add(Me.cmbPreviewHeight)
        Me.grpPreview.Controls.Add(Me.lblPreviewText)
        Me.grpPreview.Location = New System.Drawing.Point(5, 320)
        Me.grpPreview.Name = "grpPreview"
        Me.grpPreview.Size = New System.Drawing.Size(460, 105)
        Me.grpPreview.TabIndex = 2
        Me.grpPreview.TabStop = False
        Me.grpPreview.Text = "Preview"
        '
        'pnlPreviewContent
        '
        Me.pnlPreviewContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPreviewContent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPreviewContent.Controls.Add(Me.pnlPreviewOuter)
        Me.pnlPreviewContent.Location = New System.Drawing.Point(50, 15)
        Me.pnlPreviewContent.Name = "pnlPreviewContent"
        Me.pnlPreviewContent.Size = New System.Drawing.Size(350, 85)
        Me.pnlPreviewContent.TabIndex = 6
        '
        'pnlPreviewOuter
        '
        Me.pnlPreviewOuter.Controls.Add(Me.pnlPreview)
        Me.pnlPreviewOuter.Location = New System.Drawing.Point(15, 4)
        Me.pnlPreviewOuter.Name = "pnlPreviewOuter"
        Me.pnlPreviewOuter.Size = New System.Drawing.Size(315, 76)
        Me.pnlPreviewOuter.TabIndex = 5
        '
        'txtPreviewText
        '
        Me.txtPreviewText.Location = New System.Drawing.Point(420, 75)
        Me.txtPreviewText.Name = "txtPreviewText"
        Me.txtPreviewText.Size = New System.Drawing.Size(145, 20)
        Me.txtPreviewText.TabIndex = 14150
        Me.txtPreviewText.Text = ""
        Me.txtPreviewText.Visible = False
        '
        'cmbPreviewWidth
        '
        Me.cmbPreviewWidth.Location = New System.Drawing.Point(420, 25)
        Me.cmbPreviewWidth.Name = "cmbPreviewWidth"
        Me.cmbPreviewWidth.Size = New System.Drawing.Size(75, 21)
        Me.cmbPreviewWidth.TabIndex = 14110
        Me.cmbPreviewWidth.Visible = False
        '
        'lblPreviewWidth
        '
        Me.lblPreviewWidth.Location = New System.Drawing.Point(360, 25)
        Me.lblPreviewWidth.Name = "lblPreviewWidth"
        Me.lblPreviewWidth.Size = New System.Drawing.Size(60, 21)
        Me.lblPreviewWidth.TabIndex = 14100
        Me.lblPreviewWidth.Text = "Width"
        Me.lblPreviewWidth.Visible = False
        '
        'lblPreviewHeight
        '
        Me.lblPreviewHeight.Location = New System.Drawing.Point(360, 50)
        Me.lblPreviewHeight.Name = "lblPreviewHeight"
        Me.lblPreviewHeight.Size = New System.Drawing.Size(60, 21)
        Me.lblPreviewHeight.TabIndex = 14120
        Me.lblPreviewHeight.Text = "Height"
        Me.lblPreviewHeight.Visible = False
        '
        'cmbPreviewHeight
        '
        Me.cmbPreviewHeight.Location = New System.Drawing.Point(420, 50)
        Me.cmbPreviewHeight.Name = "cmbPreviewHeight"
        Me.cmbPreviewHeight.Size = New System.Drawing.Size(75, 21)
        Me.cmbPreviewHeight.TabIndex = 14130
        Me.cmbPreviewHeight.Visible = False
        '
        'lblPreviewText
        '
        Me.lblPreviewText.Location = New System.Drawing.Point(360, 75)
        Me.lblPreviewText.Name = "lblPreviewText"
        Me.lblPreviewText.Size = New System.Drawing.Size(60, 20)
        Me.lblPreviewText.TabIndex = 14140
        Me.lblPreviewText.Text = "Text"
        Me.lblPreviewText.Visible = False
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'RDbFormatDialog
        '
        Me.Controls.Add(Me.grpPreview)
        Me.Controls.Add(Me.tabPage)
        Me.Name = "RDbFormatDialog"
        Me.Size = New System.Drawing.Size(470, 430)
        Me.tabPage.ResumeLayout(False)
        Me.tabCell.ResumeLayout(False)
        Me.grpCellAdditional.ResumeLayout(False)
        Me.grpCellColor.ResumeLayout(False)
        Me.grpAlignment.ResumeLayout(False)
        Me.tabText.ResumeLayout(False)
        Me.grpTextColor.ResumeLayout(False)
        Me.grpTextAdditional.ResumeLayout(False)
        Me.grpTextFont.ResumeLayout(False)
        Me.pnlTextNotEditable.ResumeLayout(False)
        Me.tabBorderSelect.ResumeLayout(False)
        Me.grpPadding.ResumeLayout(False)
        Me.pnlBorderSelect.ResumeLayout(False)
        Me.grpBorderSelect.ResumeLayout(False)
        Me.tabBorder.ResumeLayout(False)
        Me.grpBorderTop.ResumeLayout(False)
        Me.grpBorderAll.ResumeLayout(False)
        Me.grpBorderBottom.ResumeLayout(False)
        Me.grpBorderRight.ResumeLayout(False)
        Me.grpBorderLeft.ResumeLayout(False)
        Me.grpPreview.ResumeLayout(False)
        Me.pnlPreviewContent.ResumeLayout(False)
        Me.pnlPreviewOuter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    #End Region
End Class
