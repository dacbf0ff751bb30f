Partial Class RDControl
  Inherits System.Windows.Forms.UserControl

  'Over-ride required by the Windows Form Designer
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      mDisposing = disposing

      If (Not (components) Is Nothing) Then
        components.Dispose()
      End If
    End If

    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer
  Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
  Friend WithEvents sgrdGrpLvlVis As Syncfusion.Windows.Forms.Grid.GridControl
  Friend WithEvents DockingManager1 As Syncfusion.Windows.Forms.Tools.DockingManager
  Friend WithEvents ImgLMain As System.Windows.Forms.ImageList
  Friend WithEvents MainDockingView As Syncfusion.Windows.Forms.Tools.DockingClientPanel
  Friend WithEvents WizardContainer1 As Syncfusion.Windows.Forms.Tools.WizardContainer
  Friend WithEvents WizardPage2 As Syncfusion.Windows.Forms.Tools.WizardPage
  Private WithEvents mMainDocument As RDDocument

  Friend WithEvents RdTaskList1 As com.sap.bi.et.ReportDesigner.RDTaskList
  Friend WithEvents PrintPreviewDialog As System.Windows.Forms.PrintPreviewDialog
  Friend WithEvents trvwFieldCatalog As RDTree

  Friend WithEvents trvwReport As com.sap.bi.et.ReportDesigner.RDTreeEnhanced
  Friend WithEvents RdPropertyContainer As com.sap.bi.et.ReportDesigner.RdPropertyContainer
  Friend WithEvents HorScrollBar As System.Windows.Forms.HScrollBar
  Friend WithEvents VertScrollBar As System.Windows.Forms.VScrollBar
  Friend WithEvents pnlTopScroll As System.Windows.Forms.Panel
  Friend WithEvents pnlLeftScroll As System.Windows.Forms.Panel
  Friend WithEvents pnlScrollbarEdge As System.Windows.Forms.Panel
  Friend WithEvents pnlScrollbarEdgeTop As System.Windows.Forms.Panel
  Friend WithEvents pnlScrollbarEdgeLeft As System.Windows.Forms.Panel
  Friend WithEvents sgrdFormat As Syncfusion.Windows.Forms.Grid.GridControl

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDControl))
    Dim TreeNodeAdvStyleInfo1 As Syncfusion.Windows.Forms.Tools.TreeNodeAdvStyleInfo = New Syncfusion.Windows.Forms.Tools.TreeNodeAdvStyleInfo
    Me.FontDialog1 = New System.Windows.Forms.FontDialog
    Me.DockingManager1 = New Syncfusion.Windows.Forms.Tools.DockingManager(Me.components)
    Me.trvwFieldCatalog = New com.sap.bi.et.ReportDesigner.RDTree
    Me.RdPropertyContainer = New com.sap.bi.et.ReportDesigner.RdPropertyContainer
    Me.trvwReport = New com.sap.bi.et.ReportDesigner.RDTreeEnhanced
    Me.RdTaskList1 = New com.sap.bi.et.ReportDesigner.RDTaskList
    Me.sgrdFormat = New Syncfusion.Windows.Forms.Grid.GridControl
    Me.ImgLMain = New System.Windows.Forms.ImageList(Me.components)
    Me.MainDockingView = New Syncfusion.Windows.Forms.Tools.DockingClientPanel
    Me.pnlScrollbarEdgeTop = New System.Windows.Forms.Panel
    Me.pnlScrollbarEdgeLeft = New System.Windows.Forms.Panel
    Me.pnlScrollbarEdge = New System.Windows.Forms.Panel
    Me.VertScrollBar = New System.Windows.Forms.VScrollBar
    Me.HorScrollBar = New System.Windows.Forms.HScrollBar
    Me.mMainDocument = New com.sap.bi.et.ReportDesigner.RDDocument
    Me.pnlTopScroll = New System.Windows.Forms.Panel
    Me.pnlLeftScroll = New System.Windows.Forms.Panel
    Me.PrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog
    CType(Me.DockingManager1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.trvwFieldCatalog, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.sgrdFormat, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.MainDockingView.SuspendLayout()
    Me.SuspendLayout()
    '
    'DockingManager1
    '
    Me.DockingManager1.ActiveCaptionFont = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
    Me.DockingManager1.DockLayoutStream = CType(resources.GetObject("DockingManager1.DockLayoutStream"), System.IO.MemoryStream)
    Me.DockingManager1.HostControl = Me
    Me.DockingManager1.InActiveCaptionFont = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
    Me.DockingManager1.ThemesEnabled = True
    Me.DockingManager1.SetDockLabel(Me.RdPropertyContainer, "Properties")
    Me.DockingManager1.SetDockLabel(Me.trvwReport, "Report")
    Me.DockingManager1.SetDockLabel(Me.RdTaskList1, "RDTaskList")
    Me.DockingManager1.SetHiddenOnLoad(Me.RdTaskList1, True)
    Me.DockingManager1.SetDockLabel(Me.sgrdFormat, "Formats")
    Me.DockingManager1.SetDockLabel(Me.trvwFieldCatalog, "Field Catalog")
    '
    'trvwFieldCatalog
    '
    Me.trvwFieldCatalog.AllowDrop = True
    Me.trvwFieldCatalog.BackgroundColor = New Syncfusion.Drawing.BrushInfo
    TreeNodeAdvStyleInfo1.EnsureDefaultOptionedChild = True
    TreeNodeAdvStyleInfo1.ThemesEnabled = True
    Me.trvwFieldCatalog.BaseStylePairs.AddRange(New Syncfusion.Windows.Forms.Tools.StyleNamePair() {New Syncfusion.Windows.Forms.Tools.StyleNamePair("Standard", TreeNodeAdvStyleInfo1)})
    Me.DockingManager1.SetEnableDocking(Me.trvwFieldCatalog, True)
    Me.trvwFieldCatalog.HelpTextControl.BackgroundColor = New Syncfusion.Drawing.BrushInfo
    Me.trvwFieldCatalog.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.trvwFieldCatalog.HelpTextControl.Location = New System.Drawing.Point(732, 0)
    Me.trvwFieldCatalog.HelpTextControl.Name = "helpText"
    Me.trvwFieldCatalog.HelpTextControl.Size = New System.Drawing.Size(50, 17)
    Me.trvwFieldCatalog.HelpTextControl.TabIndex = 0
    Me.trvwFieldCatalog.HelpTextControl.Text = "help text"
    Me.trvwFieldCatalog.Indent = 20
    Me.trvwFieldCatalog.Location = New System.Drawing.Point(1, 20)
    Me.trvwFieldCatalog.Name = "trvwFieldCatalog"
    Me.trvwFieldCatalog.PathSeparator = "/"
    Me.trvwFieldCatalog.Size = New System.Drawing.Size(237, 240)
    Me.trvwFieldCatalog.TabIndex = 0
    Me.trvwFieldCatalog.Text = "Field Catalog"
    Me.trvwFieldCatalog.ThemesEnabled = True
    Me.trvwFieldCatalog.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
    Me.trvwFieldCatalog.ToolTipControl.BackgroundColor = New Syncfusion.Drawing.BrushInfo
    Me.trvwFieldCatalog.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.trvwFieldCatalog.ToolTipControl.Location = New System.Drawing.Point(642, 0)
    Me.trvwFieldCatalog.ToolTipControl.Name = "toolTip"
    Me.trvwFieldCatalog.ToolTipControl.Size = New System.Drawing.Size(41, 17)
    Me.trvwFieldCatalog.ToolTipControl.TabIndex = 1
    Me.trvwFieldCatalog.ToolTipControl.Text = "toolTip"
    '
    'RdPropertyContainer
    '
    Me.RdPropertyContainer.AutoScroll = True
    Me.RdPropertyContainer.BackColor = System.Drawing.SystemColors.Window
    Me.DockingManager1.SetEnableDocking(Me.RdPropertyContainer, True)
    Me.RdPropertyContainer.Location = New System.Drawing.Point(1, 20)
    Me.RdPropertyContainer.Name = "RdPropertyContainer"
    Me.RdPropertyContainer.Size = New System.Drawing.Size(237, 267)
    Me.RdPropertyContainer.TabIndex = 52
    '
    'trvwReport
    '
    Me.trvwReport.AllowDrop = True
    Me.DockingManager1.SetEnableDocking(Me.trvwReport, True)
    Me.trvwReport.LeftImageList = Nothing
    Me.trvwReport.Location = New System.Drawing.Point(1, 20)
    Me.trvwReport.Name = "trvwReport"
    Me.trvwReport.SelectedNode = Nothing
    Me.trvwReport.Size = New System.Drawing.Size(237, 263)
    Me.trvwReport.StateImageList = Nothing
    Me.trvwReport.TabIndex = 52
    '
    'RdTaskList1
    '
    Me.DockingManager1.SetEnableDocking(Me.RdTaskList1, True)
    Me.RdTaskList1.Location = New System.Drawing.Point(1, 20)
    Me.RdTaskList1.Name = "RdTaskList1"
    Me.RdTaskList1.Size = New System.Drawing.Size(237, 263)
    Me.RdTaskList1.TabIndex = 54
    '
    'sgrdFormat
    '
    Me.sgrdFormat.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.None
    Me.sgrdFormat.ColCount = 3
    Me.sgrdFormat.ControllerOptions = Syncfusion.Windows.Forms.Grid.GridControllerOptions.ClickCells
    Me.DockingManager1.SetEnableDocking(Me.sgrdFormat, True)
    Me.sgrdFormat.EnableIntelliMouse = True
    Me.sgrdFormat.Location = New System.Drawing.Point(1, 20)
    Me.sgrdFormat.Name = "sgrdFormat"
    Me.sgrdFormat.NumberedColHeaders = False
    Me.sgrdFormat.NumberedRowHeaders = False
    Me.sgrdFormat.Properties.BackgroundColor = System.Drawing.SystemColors.Window
    Me.sgrdFormat.Properties.ColHeaders = False
    Me.sgrdFormat.Properties.RowHeaders = False
    Me.sgrdFormat.RowCount = 0
    Me.sgrdFormat.Size = New System.Drawing.Size(237, 244)
    Me.sgrdFormat.SmartSizeBox = False
    Me.sgrdFormat.TabIndex = 47
    Me.sgrdFormat.Text = "Formats"
    Me.sgrdFormat.ThemesEnabled = True
    '
    'ImgLMain
    '
    Me.ImgLMain.ImageSize = New System.Drawing.Size(16, 16)
    Me.ImgLMain.ImageStream = CType(resources.GetObject("ImgLMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImgLMain.TransparentColor = System.Drawing.Color.White
    '
    'MainDockingView
    '
    Me.MainDockingView.BackColor = System.Drawing.SystemColors.AppWorkspace
    Me.MainDockingView.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.MainDockingView.Controls.Add(Me.pnlScrollbarEdgeTop)
    Me.MainDockingView.Controls.Add(Me.pnlScrollbarEdgeLeft)
    Me.MainDockingView.Controls.Add(Me.pnlScrollbarEdge)
    Me.MainDockingView.Controls.Add(Me.VertScrollBar)
    Me.MainDockingView.Controls.Add(Me.HorScrollBar)
    Me.MainDockingView.Controls.Add(Me.mMainDocument)
    Me.MainDockingView.Controls.Add(Me.pnlTopScroll)
    Me.MainDockingView.Controls.Add(Me.pnlLeftScroll)
    Me.MainDockingView.Location = New System.Drawing.Point(243, 0)
    Me.MainDockingView.Name = "MainDockingView"
    Me.MainDockingView.Size = New System.Drawing.Size(781, 576)
    Me.MainDockingView.SizeToFit = True
    Me.MainDockingView.TabIndex = 35
    '
    'pnlScrollbarEdgeTop
    '
    Me.pnlScrollbarEdgeTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlScrollbarEdgeTop.BackColor = System.Drawing.SystemColors.InactiveCaption
    Me.pnlScrollbarEdgeTop.Location = New System.Drawing.Point(765, 0)
    Me.pnlScrollbarEdgeTop.Name = "pnlScrollbarEdgeTop"
    Me.pnlScrollbarEdgeTop.Size = New System.Drawing.Size(16, 28)
    Me.pnlScrollbarEdgeTop.TabIndex = 64
    '
    'pnlScrollbarEdgeLeft
    '
    Me.pnlScrollbarEdgeLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.pnlScrollbarEdgeLeft.BackColor = System.Drawing.SystemColors.InactiveCaption
    Me.pnlScrollbarEdgeLeft.Location = New System.Drawing.Point(0, 560)
    Me.pnlScrollbarEdgeLeft.Name = "pnlScrollbarEdgeLeft"
    Me.pnlScrollbarEdgeLeft.Size = New System.Drawing.Size(30, 16)
    Me.pnlScrollbarEdgeLeft.TabIndex = 64
    '
    'pnlScrollbarEdge
    '
    Me.pnlScrollbarEdge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlScrollbarEdge.BackColor = System.Drawing.SystemColors.InactiveCaption
    Me.pnlScrollbarEdge.Location = New System.Drawing.Point(765, 560)
    Me.pnlScrollbarEdge.Name = "pnlScrollbarEdge"
    Me.pnlScrollbarEdge.Size = New System.Drawing.Size(16, 16)
    Me.pnlScrollbarEdge.TabIndex = 64
    '
    'VertScrollBar
    '
    Me.VertScrollBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.VertScrollBar.Location = New System.Drawing.Point(765, 28)
    Me.VertScrollBar.Name = "VertScrollBar"
    Me.VertScrollBar.Size = New System.Drawing.Size(16, 560)
    Me.VertScrollBar.TabIndex = 63
    '
    'HorScrollBar
    '
    Me.HorScrollBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.HorScrollBar.Location = New System.Drawing.Point(30, 560)
    Me.HorScrollBar.Name = "HorScrollBar"
    Me.HorScrollBar.Size = New System.Drawing.Size(781, 16)
    Me.HorScrollBar.TabIndex = 62
    '
    'mMainDocument
    '
    Me.mMainDocument.AllowDrop = True
    Me.mMainDocument.BackColor = System.Drawing.SystemColors.AppWorkspace
    Me.mMainDocument.CurrentSelection = Nothing
    Me.mMainDocument.Location = New System.Drawing.Point(0, 0)
    Me.mMainDocument.Name = "mMainDocument"
    Me.mMainDocument.RulerUnit = com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode.cm
    Me.mMainDocument.Size = New System.Drawing.Size(816, 576)
    Me.mMainDocument.TabIndex = 36
    '
    'pnlTopScroll
    '
    Me.pnlTopScroll.BackColor = System.Drawing.SystemColors.InactiveCaption
    Me.pnlTopScroll.Location = New System.Drawing.Point(0, 0)
    Me.pnlTopScroll.Name = "pnlTopScroll"
    Me.pnlTopScroll.Size = New System.Drawing.Size(781, 28)
    Me.pnlTopScroll.TabIndex = 64
    '
    'pnlLeftScroll
    '
    Me.pnlLeftScroll.BackColor = System.Drawing.SystemColors.InactiveCaption
    Me.pnlLeftScroll.Location = New System.Drawing.Point(0, 0)
    Me.pnlLeftScroll.Name = "pnlLeftScroll"
    Me.pnlLeftScroll.Size = New System.Drawing.Size(30, 600)
    Me.pnlLeftScroll.TabIndex = 64
    '
    'PrintPreviewDialog
    '
    Me.PrintPreviewDialog.AutoScrollMargin = New System.Drawing.Size(0, 0)
    Me.PrintPreviewDialog.AutoScrollMinSize = New System.Drawing.Size(0, 0)
    Me.PrintPreviewDialog.ClientSize = New System.Drawing.Size(400, 300)
    Me.PrintPreviewDialog.Enabled = True
    Me.PrintPreviewDialog.Icon = CType(resources.GetObject("PrintPreviewDialog.Icon"), System.Drawing.Icon)
    Me.PrintPreviewDialog.Location = New System.Drawing.Point(198, 216)
    Me.PrintPreviewDialog.MinimumSize = New System.Drawing.Size(375, 250)
    Me.PrintPreviewDialog.Name = "PrintPreviewDialog"
    Me.PrintPreviewDialog.TransparencyKey = System.Drawing.Color.Empty
    Me.PrintPreviewDialog.Visible = False
    '
    'RDControl
    '
    Me.AllowDrop = True
    Me.Controls.Add(Me.MainDockingView)
    Me.Name = "RDControl"
    Me.Size = New System.Drawing.Size(1024, 576)
    CType(Me.DockingManager1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.trvwFieldCatalog, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.sgrdFormat, System.ComponentModel.ISupportInitialize).EndInit()
    Me.MainDockingView.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
