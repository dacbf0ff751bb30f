Partial Class RDGridDyn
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
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RdGrid1 As RDGrid
    '' "Group Levels" column alignment is incorrectly shown
    Friend WithEvents sgrdGrpLvlVis As Syncfusion.Windows.Forms.Grid.GridControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim GridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Me.RdGrid1 = New RDGrid
        Me.sgrdGrpLvlVis = New Syncfusion.Windows.Forms.Grid.GridControl
        CType(Me.sgrdGrpLvlVis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RdGrid1
        '
        Me.RdGrid1.AllowDrop = True
        Me.RdGrid1.CurrentSelection = Nothing
        Me.RdGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RdGrid1.Location = New System.Drawing.Point(208, 0)
        Me.RdGrid1.Name = "RdGrid1"
        Me.RdGrid1.Size = New System.Drawing.Size(656, 312)
        Me.RdGrid1.TabIndex = 51
        '
        'sgrdGrpLvlVis
        '
        Me.sgrdGrpLvlVis.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
        Me.sgrdGrpLvlVis.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.None
        '
        '
        '
        GridBaseStyle1.Name = "Header"
        GridBaseStyle1.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle1.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle1.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle1.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle1.StyleInfo.CellType = "Header"
        GridBaseStyle1.StyleInfo.Font.Bold = True
        GridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.ForwardDiagonal, System.Drawing.Color.FromArgb(((CType(CType(203, Byte), Integer))), ((CType(CType(199, Byte), Integer))), ((CType(CType(184, Byte), Integer)))), System.Drawing.Color.FromArgb(((CType(CType(238, Byte), Integer))), ((CType(CType(234, Byte), Integer))), ((CType(CType(216, Byte), Integer)))))
        GridBaseStyle1.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        '
        '
        '
        GridBaseStyle2.Name = "Column Header"
        GridBaseStyle2.StyleInfo.BaseStyle = "Header"
        GridBaseStyle2.StyleInfo.CellType = "Static"
        GridBaseStyle2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle2.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.ForwardDiagonal, System.Drawing.Color.Silver, System.Drawing.Color.FromArgb(((CType(CType(238, Byte), Integer))), ((CType(CType(234, Byte), Integer))), ((CType(CType(216, Byte), Integer)))))
        '
        '
        '
        GridBaseStyle3.Name = "Row Header"
        GridBaseStyle3.StyleInfo.BaseStyle = "Header"
        GridBaseStyle3.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle3.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(((CType(CType(203, Byte), Integer))), ((CType(CType(199, Byte), Integer))), ((CType(CType(184, Byte), Integer)))), System.Drawing.Color.FromArgb(((CType(CType(238, Byte), Integer))), ((CType(CType(234, Byte), Integer))), ((CType(CType(216, Byte), Integer)))))
        '
        '
        '
        GridBaseStyle4.Name = "Standard"
        GridBaseStyle4.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        Me.sgrdGrpLvlVis.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle1, GridBaseStyle2, GridBaseStyle3, GridBaseStyle4})
        Me.sgrdGrpLvlVis.ColCount = 0
        Me.sgrdGrpLvlVis.ControllerOptions = Syncfusion.Windows.Forms.Grid.GridControllerOptions.ClickCells
        Me.sgrdGrpLvlVis.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid
        Me.sgrdGrpLvlVis.Dock = System.Windows.Forms.DockStyle.Left
        Me.sgrdGrpLvlVis.DragSelectedCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.None
        Me.sgrdGrpLvlVis.HScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Disabled
        Me.sgrdGrpLvlVis.Location = New System.Drawing.Point(0, 0)
        Me.sgrdGrpLvlVis.Name = "sgrdGrpLvlVis"
        Me.sgrdGrpLvlVis.NumberedColHeaders = False
        Me.sgrdGrpLvlVis.NumberedRowHeaders = False
        Me.sgrdGrpLvlVis.Properties.DisplayHorzLines = False
        Me.sgrdGrpLvlVis.Properties.DisplayVertLines = False
        Me.sgrdGrpLvlVis.Properties.MarkColHeader = False
        Me.sgrdGrpLvlVis.Properties.RowHeaders = False
        Me.sgrdGrpLvlVis.ReadOnly = True
        Me.sgrdGrpLvlVis.ResizeColsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.None
        Me.sgrdGrpLvlVis.RowCount = 0
        Me.sgrdGrpLvlVis.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.sgrdGrpLvlVis.Size = New System.Drawing.Size(208, 312)
        Me.sgrdGrpLvlVis.SmartSizeBox = False
        Me.sgrdGrpLvlVis.TabIndex = 50
        Me.sgrdGrpLvlVis.Text = "Group Levels"
        Me.sgrdGrpLvlVis.ThemesEnabled = True
        Me.sgrdGrpLvlVis.VScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Shared
        '
        'RDGridDyn
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.RdGrid1)
        Me.Controls.Add(Me.sgrdGrpLvlVis)
        Me.Name = "RDGridDyn"
        Me.Size = New System.Drawing.Size(864, 312)
        CType(Me.sgrdGrpLvlVis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
