Partial Class RDPrintPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents barPageSetup As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BarPrint As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents DockingManager1 As Syncfusion.Windows.Forms.Tools.DockingManager
    Friend WithEvents MainFrameBarManager1 As Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager
    Friend WithEvents BarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents BarItem2 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents ComboBoxBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents BarItem3 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents BarItem4 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents BarItem5 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents Bar1 As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents BarItem6 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents BarItem7 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDPrintPreview))
        Me.PrintPreviewControl1 = New System.Windows.Forms.PrintPreviewControl
        Me.barPageSetup = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BarPrint = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.DockingManager1 = New Syncfusion.Windows.Forms.Tools.DockingManager(Me.components)
        Me.MainFrameBarManager1 = New Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager(Me.components, Me)
        Me.Bar1 = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.MainFrameBarManager1, "Pagesetup")
        Me.BarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.ComboBoxBarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.BarItem3 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.BarItem4 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.BarItem6 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.BarItem7 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.BarItem5 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.BarItem2 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        CType(Me.DockingManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainFrameBarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintPreviewControl1
        '
        Me.PrintPreviewControl1.AutoZoom = False
        Me.PrintPreviewControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintPreviewControl1.Location = New System.Drawing.Point(0, 26)
        Me.PrintPreviewControl1.Name = "PrintPreviewControl1"
        Me.PrintPreviewControl1.Size = New System.Drawing.Size(744, 844)
        Me.PrintPreviewControl1.TabIndex = 0
        Me.PrintPreviewControl1.Zoom = 0.75
        '
        'barPageSetup
        '
        Me.barPageSetup.CategoryIndex = -1
        Me.barPageSetup.ID = "PageSetup"
        Me.barPageSetup.ImageIndex = 4
        Me.barPageSetup.ImageList = Me.ImageList1
        Me.barPageSetup.LargeImageList = Me.ImageList1
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'BarPrint
        '
        Me.BarPrint.CategoryIndex = -1
        Me.BarPrint.ID = "Print"
        Me.BarPrint.ImageIndex = 0
        Me.BarPrint.ImageList = Me.ImageList1
        Me.BarPrint.LargeImageList = Me.ImageList1
        '
        'DockingManager1
        '
        Me.DockingManager1.DockLayoutStream = CType(resources.GetObject("DockingManager1.DockLayoutStream"), System.IO.MemoryStream)
        Me.DockingManager1.HostControl = Me
        Me.DockingManager1.HostFormClientBorder = False
        Me.DockingManager1.PersistState = True
        '
        'MainFrameBarManager1
        '
        Me.MainFrameBarManager1.BarPositionInfo = CType(resources.GetObject("MainFrameBarManager1.BarPositionInfo"), System.IO.MemoryStream)
        Me.MainFrameBarManager1.Bars.Add(Me.Bar1)
        Me.MainFrameBarManager1.Categories.Add("Pagesettings")
        Me.MainFrameBarManager1.CurrentBaseFormType = "System.Windows.Forms.Form"
        Me.MainFrameBarManager1.Form = Me
        Me.MainFrameBarManager1.ImageList = Me.ImageList1
        Me.MainFrameBarManager1.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.BarItem1, Me.BarItem2, Me.ComboBoxBarItem1, Me.BarItem3, Me.BarItem4, Me.BarItem5, Me.BarItem6, Me.BarItem7})
        Me.MainFrameBarManager1.LargeImageList = Me.ImageList1
        Me.MainFrameBarManager1.ResetCustomization = False
        '
        'Bar1
        '
        Me.Bar1.BarName = "Pagesetup"
        Me.Bar1.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.BarItem1, Me.ComboBoxBarItem1, Me.BarItem3, Me.BarItem4, Me.BarItem7, Me.BarItem6, Me.BarItem5})
        Me.Bar1.Manager = Me.MainFrameBarManager1
        '
        'BarItem1
        '
        Me.BarItem1.CategoryIndex = 0
        Me.BarItem1.ID = "PageSetup"
        Me.BarItem1.ImageIndex = 4
        Me.BarItem1.Text = "PageSetup"
        '
        'ComboBoxBarItem1
        '
        Me.ComboBoxBarItem1.CategoryIndex = 0
        Me.ComboBoxBarItem1.ChoiceList.AddRange(New String() {"500%", "200%", "150%", "100%", "  75%", "  50%", "  25%"})
        Me.ComboBoxBarItem1.ID = "Zoom"
        Me.ComboBoxBarItem1.ImageIndex = 1
        Me.ComboBoxBarItem1.Text = "zoom"
        Me.ComboBoxBarItem1.TextBoxValue = "75%"
        '
        'BarItem3
        '
        Me.BarItem3.CategoryIndex = 0
        Me.BarItem3.ID = "ZoomIn"
        Me.BarItem3.ImageIndex = 2
        Me.BarItem3.Text = "Zoomin"
        '
        'BarItem4
        '
        Me.BarItem4.CategoryIndex = 0
        Me.BarItem4.ID = "ZoomOut"
        Me.BarItem4.ImageIndex = 3
        Me.BarItem4.Text = "ZoomOut"
        '
        'BarItem6
        '
        Me.BarItem6.CategoryIndex = 0
        Me.BarItem6.ID = "PageUp"
        Me.BarItem6.Text = "PageUp"
        '
        'BarItem7
        '
        Me.BarItem7.CategoryIndex = 0
        Me.BarItem7.ID = "PageDown"
        Me.BarItem7.Text = "PageDown"
        '
        'BarItem5
        '
        Me.BarItem5.CategoryIndex = 0
        Me.BarItem5.ID = "Close"
        Me.BarItem5.Text = "Close"
        '
        'BarItem2
        '
        Me.BarItem2.CategoryIndex = 0
        Me.BarItem2.ID = "Print"
        Me.BarItem2.ImageIndex = 0
        Me.BarItem2.Text = "Print"
        '
        'RDPrintPreview
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(744, 870)
        Me.Controls.Add(Me.PrintPreviewControl1)
        Me.Name = "RDPrintPreview"
        Me.Text = "RDPrintPreview"
        CType(Me.DockingManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainFrameBarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
