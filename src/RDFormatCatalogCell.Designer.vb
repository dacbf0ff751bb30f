Partial Class RDFormatCatalogCell
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        mDisposing = True
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderLead As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderTrail As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlPaddingLead As System.Windows.Forms.Panel
    Friend WithEvents pnlPaddingTrail As System.Windows.Forms.Panel
    Friend WithEvents pnlPaddingTop As System.Windows.Forms.Panel
    Friend WithEvents pnlPaddingBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlFormatSigns As System.Windows.Forms.Panel
    Friend WithEvents pnlCellSign As System.Windows.Forms.Panel
    Friend WithEvents pnlTextSign As System.Windows.Forms.Panel
    Friend WithEvents pnlBreakLine As System.Windows.Forms.Panel
    Friend WithEvents pnlComponent As System.Windows.Forms.PictureBox
    Friend WithEvents mmContextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
    Friend WithEvents pctCellStyle As System.Windows.Forms.PictureBox
    Friend WithEvents pctTextStyle As System.Windows.Forms.PictureBox
    Friend WithEvents pnlFullPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlTopSelection As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomSelection As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftSelection As System.Windows.Forms.Panel
    Friend WithEvents pnlRightSelection As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.pnlComponent = New System.Windows.Forms.PictureBox
        Me.pnlBreakLine = New System.Windows.Forms.Panel
        Me.pnlFormatSigns = New System.Windows.Forms.Panel
        Me.pnlCellSign = New System.Windows.Forms.Panel
        Me.pctCellStyle = New System.Windows.Forms.PictureBox
        Me.pnlTextSign = New System.Windows.Forms.Panel
        Me.pctTextStyle = New System.Windows.Forms.PictureBox
        Me.pnlBorderLead = New System.Windows.Forms.Panel
        Me.pnlBorderTrail = New System.Windows.Forms.Panel
        Me.pnlBorderTop = New System.Windows.Forms.Panel
        Me.pnlBorderBottom = New System.Windows.Forms.Panel
        Me.pnlPaddingLead = New System.Windows.Forms.Panel
        Me.pnlPaddingTrail = New System.Windows.Forms.Panel
        Me.pnlPaddingTop = New System.Windows.Forms.Panel
        Me.pnlPaddingBottom = New System.Windows.Forms.Panel
        Me.pnlFullPanel = New System.Windows.Forms.Panel
        Me.pnlTopSelection = New System.Windows.Forms.Panel
        Me.pnlBottomSelection = New System.Windows.Forms.Panel
        Me.pnlLeftSelection = New System.Windows.Forms.Panel
        Me.pnlRightSelection = New System.Windows.Forms.Panel
        Me.pnlContent.SuspendLayout()
        Me.pnlFormatSigns.SuspendLayout()
        Me.pnlCellSign.SuspendLayout()
        Me.pnlTextSign.SuspendLayout()
        Me.pnlFullPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.pnlComponent)
        Me.pnlContent.Controls.Add(Me.pnlBreakLine)
        Me.pnlContent.Controls.Add(Me.pnlFormatSigns)
        Me.pnlContent.Controls.Add(Me.pnlTopSelection)
        Me.pnlContent.Controls.Add(Me.pnlBottomSelection)
        Me.pnlContent.Controls.Add(Me.pnlLeftSelection)
        Me.pnlContent.Controls.Add(Me.pnlRightSelection)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(210, 32)
        Me.pnlContent.TabIndex = 0
        '
        'pnlComponent
        '
        Me.pnlComponent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlComponent.Location = New System.Drawing.Point(16, 0)
        Me.pnlComponent.Name = "pnlComponent"
        Me.pnlComponent.Size = New System.Drawing.Size(194, 32)
        Me.pnlComponent.TabIndex = 0
        '
        'pnlBreakLine
        '
        Me.pnlBreakLine.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBreakLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBreakLine.Location = New System.Drawing.Point(14, 0)
        Me.pnlBreakLine.Name = "pnlBreakLine"
        Me.pnlBreakLine.Size = New System.Drawing.Size(2, 32)
        Me.pnlBreakLine.TabIndex = 0
        '
        'pnlFormatSigns
        '
        Me.pnlFormatSigns.BackColor = System.Drawing.SystemColors.Window
        Me.pnlFormatSigns.Controls.Add(Me.pnlCellSign)
        Me.pnlFormatSigns.Controls.Add(Me.pnlTextSign)
        Me.pnlFormatSigns.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlFormatSigns.Location = New System.Drawing.Point(0, 0)
        Me.pnlFormatSigns.Name = "pnlFormatSigns"
        Me.pnlFormatSigns.Size = New System.Drawing.Size(14, 32)
        Me.pnlFormatSigns.TabIndex = 0
        '
        'pnlCellSign
        '
        Me.pnlCellSign.Controls.Add(Me.pctCellStyle)
        Me.pnlCellSign.Location = New System.Drawing.Point(0, 0)
        Me.pnlCellSign.Name = "pnlCellSign"
        Me.pnlCellSign.Size = New System.Drawing.Size(14, 14)
        Me.pnlCellSign.TabIndex = 0
        '
        'pctCellStyle
        '
        Me.pctCellStyle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctCellStyle.Location = New System.Drawing.Point(0, 0)
        Me.pctCellStyle.Name = "pctCellStyle"
        Me.pctCellStyle.Size = New System.Drawing.Size(14, 14)
        Me.pctCellStyle.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctCellStyle.TabIndex = 0
        Me.pctCellStyle.TabStop = False
        '
        'pnlTextSign
        '
        Me.pnlTextSign.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlTextSign.Controls.Add(Me.pctTextStyle)
        Me.pnlTextSign.Location = New System.Drawing.Point(0, 18)
        Me.pnlTextSign.Name = "pnlTextSign"
        Me.pnlTextSign.Size = New System.Drawing.Size(14, 14)
        Me.pnlTextSign.TabIndex = 0
        '
        'pctTextStyle
        '
        Me.pctTextStyle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctTextStyle.Location = New System.Drawing.Point(0, 0)
        Me.pctTextStyle.Name = "pctTextStyle"
        Me.pctTextStyle.Size = New System.Drawing.Size(14, 14)
        Me.pctTextStyle.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctTextStyle.TabIndex = 0
        Me.pctTextStyle.TabStop = False
        '
        'pnlBorderLead
        '
        Me.pnlBorderLead.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBorderLead.Location = New System.Drawing.Point(14, 1)
        Me.pnlBorderLead.Name = "pnlBorderLead"
        Me.pnlBorderLead.Size = New System.Drawing.Size(1, 28)
        Me.pnlBorderLead.TabIndex = 0
        '
        'pnlBorderTrail
        '
        Me.pnlBorderTrail.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBorderTrail.Location = New System.Drawing.Point(209, 1)
        Me.pnlBorderTrail.Name = "pnlBorderTrail"
        Me.pnlBorderTrail.Size = New System.Drawing.Size(1, 28)
        Me.pnlBorderTrail.TabIndex = 0
        '
        'pnlBorderTop
        '
        Me.pnlBorderTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBorderTop.Location = New System.Drawing.Point(14, 0)
        Me.pnlBorderTop.Name = "pnlBorderTop"
        Me.pnlBorderTop.Size = New System.Drawing.Size(196, 1)
        Me.pnlBorderTop.TabIndex = 0
        '
        'pnlBorderBottom
        '
        Me.pnlBorderBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBorderBottom.Location = New System.Drawing.Point(14, 29)
        Me.pnlBorderBottom.Name = "pnlBorderBottom"
        Me.pnlBorderBottom.Size = New System.Drawing.Size(196, 1)
        Me.pnlBorderBottom.TabIndex = 0
        '
        'pnlPaddingLead
        '
        Me.pnlPaddingLead.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlPaddingLead.Location = New System.Drawing.Point(14, 1)
        Me.pnlPaddingLead.Name = "pnlPaddingLead"
        Me.pnlPaddingLead.Size = New System.Drawing.Size(1, 28)
        Me.pnlPaddingLead.TabIndex = 0
        '
        'pnlPaddingTrail
        '
        Me.pnlPaddingTrail.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlPaddingTrail.Location = New System.Drawing.Point(209, 1)
        Me.pnlPaddingTrail.Name = "pnlPaddingTrail"
        Me.pnlPaddingTrail.Size = New System.Drawing.Size(1, 28)
        Me.pnlPaddingTrail.TabIndex = 0
        '
        'pnlPaddingTop
        '
        Me.pnlPaddingTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPaddingTop.Location = New System.Drawing.Point(14, 0)
        Me.pnlPaddingTop.Name = "pnlPaddingTop"
        Me.pnlPaddingTop.Size = New System.Drawing.Size(196, 1)
        Me.pnlPaddingTop.TabIndex = 0
        '
        'pnlPaddingBottom
        '
        Me.pnlPaddingBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPaddingBottom.Location = New System.Drawing.Point(14, 29)
        Me.pnlPaddingBottom.Name = "pnlPaddingBottom"
        Me.pnlPaddingBottom.Size = New System.Drawing.Size(196, 1)
        Me.pnlPaddingBottom.TabIndex = 0
        '
        'pnlFullPanel
        '
        Me.pnlFullPanel.BackColor = System.Drawing.Color.Transparent
        Me.pnlFullPanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlFullPanel.Name = "pnlFullPanel"
        Me.pnlFullPanel.Size = New System.Drawing.Size(210, 32)
        Me.pnlFullPanel.TabIndex = 0
        Me.pnlFullPanel.Visible = False
        '
        'pnlTopSelection
        '
        Me.pnlTopSelection.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopSelection.Name = "pnlTopSelection"
        Me.pnlTopSelection.Size = New System.Drawing.Size(210, 2)
        Me.pnlTopSelection.TabIndex = 0
        '
        'pnlBottomSelection
        '
        Me.pnlBottomSelection.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottomSelection.Name = "pnlBottomSelection"
        Me.pnlBottomSelection.Size = New System.Drawing.Size(210, 2)
        Me.pnlBottomSelection.TabIndex = 0
        '
        'pnlLeftSelection
        '
        Me.pnlLeftSelection.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftSelection.Name = "pnlLeftSelection"
        Me.pnlLeftSelection.Size = New System.Drawing.Size(2, 32)
        Me.pnlLeftSelection.TabIndex = 0
        '
        'pnlRightSelection
        '
        Me.pnlRightSelection.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlRightSelection.Name = "pnlRightSelection"
        Me.pnlRightSelection.Size = New System.Drawing.Size(2, 32)
        Me.pnlRightSelection.TabIndex = 0
        '
        'RDFormatCatalogCell
        '
        Me.Controls.Add(Me.pnlFullPanel)
        Me.Controls.Add(Me.pnlContent)
        Me.Name = "RDFormatCatalogCell"
        Me.Size = New System.Drawing.Size(210, 32)
        Me.pnlContent.ResumeLayout(False)
        Me.pnlFormatSigns.ResumeLayout(False)
        Me.pnlCellSign.ResumeLayout(False)
        Me.pnlTextSign.ResumeLayout(False)
        Me.pnlFullPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
