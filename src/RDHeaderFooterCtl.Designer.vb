Partial Class RDHeaderFooterCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuCreateRowPattern As System.Windows.Forms.MenuItem
    Friend WithEvents RDGrid1 As RDGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDHeaderFooterCtl))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuCreateRowPattern = New System.Windows.Forms.MenuItem
        Me.RDGrid1 = New RDGrid
        Me.PnlSpacerLeft = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblName = New Syncfusion.Windows.Forms.Tools.GradientLabel
        Me.chkExpandCollapse = New Syncfusion.Windows.Forms.Tools.CheckBoxAdv
        Me.pnlTop.SuspendLayout()
        CType(Me.chkExpandCollapse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateRowPattern})
        '
        'mnuCreateRowPattern
        '
        Me.mnuCreateRowPattern.Index = 0
        Me.mnuCreateRowPattern.Text = "Insert Rowpattern"
        '
        'RDGrid1
        '
        Me.RDGrid1.AllowDrop = True
        Me.RDGrid1.ContextMenu = Me.ContextMenu1
        Me.RDGrid1.CurrentSelection = Nothing
        Me.RDGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RDGrid1.Location = New System.Drawing.Point(48, 24)
        Me.RDGrid1.Name = "RDGrid1"
        Me.RDGrid1.Rows = Nothing
        Me.RDGrid1.Size = New System.Drawing.Size(768, 184)
        Me.RDGrid1.TabIndex = 1
        '
        'PnlSpacerLeft
        '
        Me.PnlSpacerLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlSpacerLeft.Location = New System.Drawing.Point(0, 24)
        Me.PnlSpacerLeft.Name = "PnlSpacerLeft"
        Me.PnlSpacerLeft.Size = New System.Drawing.Size(48, 184)
        Me.PnlSpacerLeft.TabIndex = 2
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblName)
        Me.pnlTop.Controls.Add(Me.chkExpandCollapse)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(816, 24)
        Me.pnlTop.TabIndex = 5
        '
        'lblName
        '
        Me.lblName.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control)
        Me.lblName.BorderSides = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
                    Or System.Windows.Forms.Border3DSide.Right) _
                    Or System.Windows.Forms.Border3DSide.Bottom), System.Windows.Forms.Border3DSide)
        Me.lblName.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblName.Location = New System.Drawing.Point(18, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(798, 24)
        Me.lblName.TabIndex = 7
        Me.lblName.Text = "GradientLabel1"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkExpandCollapse
        '
        Me.chkExpandCollapse.BackColor = System.Drawing.SystemColors.Control
        Me.chkExpandCollapse.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.chkExpandCollapse.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.chkExpandCollapse.CheckedImage = CType(resources.GetObject("chkExpandCollapse.CheckedImage"), System.Drawing.Image)
        Me.chkExpandCollapse.CheckedInt = 1
        Me.chkExpandCollapse.CheckedString = "Checked"
        Me.chkExpandCollapse.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkExpandCollapse.DisabledImage = Nothing
        Me.chkExpandCollapse.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkExpandCollapse.GradientEnd = System.Drawing.SystemColors.ControlDark
        Me.chkExpandCollapse.GradientStart = System.Drawing.SystemColors.Control
        Me.chkExpandCollapse.HotBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.chkExpandCollapse.ImageCheckBox = True
        Me.chkExpandCollapse.IndeterminateImage = Nothing
        Me.chkExpandCollapse.IndeterminateInt = -1
        Me.chkExpandCollapse.IndeterminateString = "Indeterminate"
        Me.chkExpandCollapse.Location = New System.Drawing.Point(0, 0)
        Me.chkExpandCollapse.MouseOverCheckedImage = Nothing
        Me.chkExpandCollapse.MouseOverIndetermImage = Nothing
        Me.chkExpandCollapse.MouseOverUncheckedImage = Nothing
        Me.chkExpandCollapse.Name = "chkExpandCollapse"
        Me.chkExpandCollapse.ShadowColor = System.Drawing.Color.Black
        Me.chkExpandCollapse.ShadowOffset = New System.Drawing.Point(2, 2)
        Me.chkExpandCollapse.Size = New System.Drawing.Size(18, 24)
        Me.chkExpandCollapse.StretchImage = False
        Me.chkExpandCollapse.TabIndex = 6
        Me.chkExpandCollapse.ThemesEnabled = True
        Me.chkExpandCollapse.UncheckedImage = CType(resources.GetObject("chkExpandCollapse.UncheckedImage"), System.Drawing.Image)
        Me.chkExpandCollapse.UncheckedInt = 0
        Me.chkExpandCollapse.UncheckedString = "Unchecked"
        '
        'RDHeaderFooterCtl
        '
        Me.Controls.Add(Me.RDGrid1)
        Me.Controls.Add(Me.PnlSpacerLeft)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "RDHeaderFooterCtl"
        Me.Size = New System.Drawing.Size(816, 208)
        Me.pnlTop.ResumeLayout(False)
        CType(Me.chkExpandCollapse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents chkExpandCollapse As Syncfusion.Windows.Forms.Tools.CheckBoxAdv
    Friend WithEvents lblName As Syncfusion.Windows.Forms.Tools.GradientLabel
    Friend WithEvents PnlSpacerLeft As System.Windows.Forms.Panel

End Class
