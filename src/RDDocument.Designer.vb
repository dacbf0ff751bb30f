#Region " Imports "

Imports System.Resources
Imports System.ComponentModel
Imports System.Drawing

#End Region

Partial Class RDDocument
    Inherits System.Windows.Forms.UserControl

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
    Private components As IContainer

    Friend WithEvents imgGridIcons As ImageList
    Friend WithEvents ContextMenuGrpLvl As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu

    Friend WithEvents mMainPage As RDPage
    Friend WithEvents pnlHorizRuler As System.Windows.Forms.Panel
    Friend WithEvents ctlRulerHorizontal As RDRulerControl.RulerControl
    Friend WithEvents pnlSpacerLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlVertRuler As System.Windows.Forms.Panel
    Friend WithEvents ctlRulerVertical As RDRulerControl.RulerControl
    Friend WithEvents pnlSpace As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerOnTop As System.Windows.Forms.Panel
    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDDocument))
        Me.imgGridIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.mMainPage = New com.sap.bi.et.ReportDesigner.RDPage
        Me.pnlHorizRuler = New System.Windows.Forms.Panel
        Me.ctlRulerHorizontal = New com.sap.bi.et.ReportDesigner.RDRulerControl.RulerControl
        Me.pnlSpacerLeft = New System.Windows.Forms.Panel
        Me.pnlVertRuler = New System.Windows.Forms.Panel
        Me.ctlRulerVertical = New com.sap.bi.et.ReportDesigner.RDRulerControl.RulerControl
        Me.pnlSpace = New System.Windows.Forms.Panel
        Me.pnlCornerOnTop = New System.Windows.Forms.Panel
        Me.pnlHorizRuler.SuspendLayout()
        Me.pnlVertRuler.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgGridIcons
        '
        Me.imgGridIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgGridIcons.ImageStream = CType(resources.GetObject("imgGridIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgGridIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'mMainPage
        '
        Me.mMainPage.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.mMainPage.CurrentSelection = Nothing
        Me.mMainPage.Location = New System.Drawing.Point(32, 32)
        Me.mMainPage.Name = "MainPage"
        Me.mMainPage.ShowGroupLevel = True
        Me.mMainPage.Size = New System.Drawing.Size(888, 616)
        Me.mMainPage.TabIndex = 52
        '
        'pnlHorizRuler
        '
        Me.pnlHorizRuler.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlHorizRuler.Controls.Add(Me.ctlRulerHorizontal)
        Me.pnlHorizRuler.Controls.Add(Me.pnlSpacerLeft)
        Me.pnlHorizRuler.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHorizRuler.Location = New System.Drawing.Point(30, 0)
        Me.pnlHorizRuler.Name = "pnlHorizRuler"
        Me.pnlHorizRuler.Size = New System.Drawing.Size(890, 28)
        Me.pnlHorizRuler.TabIndex = 56
        '
        'ctlRulerHorizontal
        '
        Me.ctlRulerHorizontal.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.ctlRulerHorizontal.DivisionMarkFactor = 5
        Me.ctlRulerHorizontal.Divisions = 5
        Me.ctlRulerHorizontal.ForeColor = System.Drawing.Color.Black
        Me.ctlRulerHorizontal.Location = New System.Drawing.Point(96, 0)
        Me.ctlRulerHorizontal.MajorInterval = 1
        Me.ctlRulerHorizontal.MiddleMarkFactor = 3
        Me.ctlRulerHorizontal.MouseTrackingOn = True
        Me.ctlRulerHorizontal.Name = "ctlRulerHorizontal"
        Me.ctlRulerHorizontal.Orientation = com.sap.bi.et.ReportDesigner.RDRulerControl.enumOrientation.Horizontal
        Me.ctlRulerHorizontal.RulerAlignment = com.sap.bi.et.ReportDesigner.RDRulerControl.enumRulerAlignment.TopOrLeft
        Me.ctlRulerHorizontal.ScaleMode = com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode.Inches
        Me.ctlRulerHorizontal.Size = New System.Drawing.Size(792, 25)
        Me.ctlRulerHorizontal.StartValue = 0.0R
        Me.ctlRulerHorizontal.TabIndex = 5
        Me.ctlRulerHorizontal.Text = "Ruler Horizontal"
        Me.ctlRulerHorizontal.VerticalNumbers = False
        Me.ctlRulerHorizontal.ZoomFactor = 1.0R
        '
        'pnlSpacerLeft
        '
        Me.pnlSpacerLeft.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlSpacerLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSpacerLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacerLeft.Name = "pnlSpacerLeft"
        Me.pnlSpacerLeft.Size = New System.Drawing.Size(890, 28)
        Me.pnlSpacerLeft.TabIndex = 3
        '
        'pnlVertRuler
        '
        Me.pnlVertRuler.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlVertRuler.Controls.Add(Me.ctlRulerVertical)
        Me.pnlVertRuler.Controls.Add(Me.pnlSpace)
        Me.pnlVertRuler.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlVertRuler.Location = New System.Drawing.Point(0, 0)
        Me.pnlVertRuler.Name = "pnlVertRuler"
        Me.pnlVertRuler.Size = New System.Drawing.Size(30, 640)
        Me.pnlVertRuler.TabIndex = 60
        '
        'ctlRulerVertical
        '
        Me.ctlRulerVertical.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.ctlRulerVertical.DivisionMarkFactor = 5
        Me.ctlRulerVertical.Divisions = 5
        Me.ctlRulerVertical.ForeColor = System.Drawing.Color.Black
        Me.ctlRulerVertical.Location = New System.Drawing.Point(0, 48)
        Me.ctlRulerVertical.MajorInterval = 1
        Me.ctlRulerVertical.MiddleMarkFactor = 3
        Me.ctlRulerVertical.MouseTrackingOn = True
        Me.ctlRulerVertical.Name = "ctlRulerVertical"
        Me.ctlRulerVertical.Orientation = com.sap.bi.et.ReportDesigner.RDRulerControl.enumOrientation.Vertical
        Me.ctlRulerVertical.RulerAlignment = com.sap.bi.et.ReportDesigner.RDRulerControl.enumRulerAlignment.TopOrLeft
        Me.ctlRulerVertical.ScaleMode = com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode.Inches
        Me.ctlRulerVertical.Size = New System.Drawing.Size(26, 592)
        Me.ctlRulerVertical.StartValue = 0.0R
        Me.ctlRulerVertical.TabIndex = 5
        Me.ctlRulerVertical.Text = "Ruler Vertical"
        Me.ctlRulerVertical.VerticalNumbers = False
        Me.ctlRulerVertical.ZoomFactor = 1.0R
        '
        'pnlSpace
        '
        Me.pnlSpace.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlSpace.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSpace.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpace.Name = "pnlSpace"
        Me.pnlSpace.Size = New System.Drawing.Size(26, 640)
        Me.pnlSpace.TabIndex = 4
        '
        'pnlCornerOnTop
        '
        Me.pnlCornerOnTop.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlCornerOnTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlCornerOnTop.Name = "pnlCornerOnTop"
        Me.pnlCornerOnTop.Size = New System.Drawing.Size(30, 25)
        Me.pnlCornerOnTop.TabIndex = 61
        '
        'RDDocument
        '
        Me.AllowDrop = True
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Controls.Add(Me.mMainPage)
        Me.Controls.Add(Me.pnlHorizRuler)
        Me.Controls.Add(Me.pnlVertRuler)
        Me.Controls.Add(Me.pnlCornerOnTop)
        Me.Name = "RDDocument"
        Me.Size = New System.Drawing.Size(920, 640)
        Me.pnlHorizRuler.ResumeLayout(False)
        Me.pnlVertRuler.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
