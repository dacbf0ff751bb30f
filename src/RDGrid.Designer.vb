Partial Class RDGrid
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents GridControl1 As com.sap.bi.et.ReportDesigner.RDGridDerived
    Friend WithEvents imgGridIcons As System.Windows.Forms.ImageList
#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim gridBaseStyle16 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim gridBaseStyle13 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim gridBaseStyle14 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim gridBaseStyle15 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDGrid))
        Me.GridControl1 = New RDGridDerived()
        Me.imgGridIcons = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.AccessibilityEnabled = True
        Me.GridControl1.AllowDragSelectedCols = True
        Me.GridControl1.AllowDragSelectedRows = True
        Me.GridControl1.AllowDrop = True
        Me.GridControl1.AllowIncreaseSmallChange = False
        Me.GridControl1.AllowScrollCurrentCellInView = Syncfusion.Windows.Forms.Grid.GridScrollCurrentCellReason.None
        Me.GridControl1.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        gridBaseStyle16.Name = "Header"
        gridBaseStyle16.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle16.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle16.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle16.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle16.StyleInfo.CellType = "Header"
        gridBaseStyle16.StyleInfo.Font.Bold = True
        gridBaseStyle16.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        gridBaseStyle16.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        gridBaseStyle13.Name = "Column Header"
        gridBaseStyle13.StyleInfo.BaseStyle = "Header"
        gridBaseStyle13.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        gridBaseStyle13.StyleInfo.ReadOnly = True
        gridBaseStyle14.Name = "Row Header"
        gridBaseStyle14.StyleInfo.BaseStyle = "Header"
        gridBaseStyle14.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        gridBaseStyle14.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        gridBaseStyle15.Name = "Standard"
        gridBaseStyle15.StyleInfo.Font.Facename = "Tahoma"
        gridBaseStyle15.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        Me.GridControl1.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {gridBaseStyle16, gridBaseStyle13, gridBaseStyle14, gridBaseStyle15})
        Me.GridControl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GridControl1.ColCount = 0
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.DragSelectedCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.None
        Me.GridControl1.EnterKeyBehavior = Syncfusion.Windows.Forms.Grid.GridDirectionType.None
        Me.GridControl1.ExcelLikeCurrentCell = True
        Me.GridControl1.ExcelLikeSelectionFrame = True
        Me.GridControl1.HScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Disabled
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.NumberedColHeaders = False
        Me.GridControl1.NumberedRowHeaders = False
        Me.GridControl1.OptimizeDrawBackground = True
        Me.GridControl1.Properties.ColHeaders = False
        Me.GridControl1.ResizeColsBehavior = CType(126, Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior)
        Me.GridControl1.ResizeRowsBehavior = CType(126, Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior)
        Me.GridControl1.RowCount = 0
        Me.GridControl1.ScrollFrozen = False
        Me.GridControl1.Size = New System.Drawing.Size(776, 304)
        Me.GridControl1.SmartSizeBox = False
        Me.GridControl1.TabIndex = 21
        Me.GridControl1.Text = "Report"
        Me.GridControl1.ThemesEnabled = True
        Me.GridControl1.VScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Disabled
        '
        'imgGridIcons
        '
        Me.imgGridIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgGridIcons.ImageStream = CType(resources.GetObject("imgGridIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgGridIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'RDGrid
        '
        Me.AllowDrop = True
        Me.Controls.Add(Me.GridControl1)
        Me.Name = "RDGrid"
        Me.Size = New System.Drawing.Size(776, 304)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
