Option Explicit On 

Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Syncfusion.Shared
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Grid
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.Tools
Imports Microsoft.Win32
Imports System.Security
Imports System.IO
Imports AxSAPCHARTCONTROLLib
Imports System.Xml


'--- This class displayes the main window for the report designer
Partial Public Class RDfMain
    Inherits System.Windows.Forms.Form


#Region " Auto generated section "
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDfMain))
        Me.DockingManager1 = New Syncfusion.Windows.Forms.Tools.DockingManager(Me.components)
        Me.PopupMenusManager = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenusManager(Me.components)
        Me.ctlMainFrameBarManager = New Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager(Me.components, Me)
        Me.tlbStandard = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.ctlMainFrameBarManager, "Standard")
        Me.cmdNew = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdOpen = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdSave = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertSectionQuery = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdExecute = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdPrintPreview = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.tlbMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.ctlMainFrameBarManager, "Menu")
        Me.mnuReport = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdClose = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdSaveAs = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdSaveToFile = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdDeleteReport = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdCheckDataprovider = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdPageSetup = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuPublish = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdPublishToRole = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdPublishToPCD = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdLaunchBroadcaster = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdExit = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuEdit = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdCut = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdCopy = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdPaste = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdPasteContents = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdDelete = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdDeleteSection = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuView = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdShowReportStructure = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdShowFieldCatalog = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdShowPropertiesDlg = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdShowFormatCatalog = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdShowGroupLevel = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdShowRuler = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuInsert = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdInsertPageHeader = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertPageFooter = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertSection = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertGrafic = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertChart = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuFormat = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdEditFormat = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdFont = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.cmdFontSize = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.cmdBold = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdItalic = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuAlignment = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdAlignLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdAlignRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdAlignCenter = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdAlignTop = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdAlignMiddle = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdAlignBottom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdColumnAlign = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuBorders = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdBorderAll = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdBorderNone = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdBorderTop = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdBordersBottom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdBordersLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdBorderRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdFillColor = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdFontColor = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdMergeCells = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdUnmergeCells = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertRule = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuFormatHierarchy = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdAddHierLevels = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdAddHierNodes = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuTools = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdLaunchQueryDesigner = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdLaunchWebAnalyzer = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdThemes = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.cmdShowOptions = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdStartTrace = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdStopTrace = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdRunTrace = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuHelp = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdShowDocumentation = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdShowAboutBox = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.tlbFormat = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.ctlMainFrameBarManager, "Format")
        Me.cmdBorders = New Syncfusion.Windows.Forms.Tools.XPMenus.DropDownBarItem
        Me.ImgLMain = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdUnderline = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdFormatBrush = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdRedo = New Syncfusion.Windows.Forms.Tools.XPMenus.DropDownBarItem
        Me.ctlPopUpCont = New Syncfusion.Windows.Forms.PopupControlContainer
        Me.ctlUndoListbox = New System.Windows.Forms.ListBox
        Me.ctlLabelUndoAction = New System.Windows.Forms.Label
        Me.cmdUndo = New Syncfusion.Windows.Forms.Tools.XPMenus.DropDownBarItem
        Me.btnSearch = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.btnSearchNext = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.mnuWindow = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdZoom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertRow = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdInsertReportHeader = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.ParentBarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.cmdInsertReportFooter = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cmdEditDescription = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.MainStatusBar = New com.sap.bi.et.common.BExSB.BExStatusBar
        Me.RDControl = New com.sap.bi.et.ReportDesigner.RDControl
        CType(Me.DockingManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlMainFrameBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctlPopUpCont.SuspendLayout()
        CType(Me.MainStatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DockingManager1
        '
        Me.DockingManager1.ActiveCaptionFont = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.DockingManager1.AutoHideTabFont = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.DockingManager1.DockLayoutStream = CType(resources.GetObject("DockingManager1.DockLayoutStream"), System.IO.MemoryStream)
        Me.DockingManager1.DockTabFont = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.DockingManager1.HostControl = Me
        Me.DockingManager1.InActiveCaptionFont = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.DockingManager1.ThemesEnabled = True
        '
        'ctlMainFrameBarManager
        '
        Me.ctlMainFrameBarManager.AllowUserRenaming = False
        Me.ctlMainFrameBarManager.BarPositionInfo = CType(resources.GetObject("ctlMainFrameBarManager.BarPositionInfo"), System.IO.MemoryStream)
        Me.ctlMainFrameBarManager.Bars.Add(Me.tlbStandard)
        Me.ctlMainFrameBarManager.Bars.Add(Me.tlbMenu)
        Me.ctlMainFrameBarManager.Bars.Add(Me.tlbFormat)
        Me.ctlMainFrameBarManager.Categories.Add("Menus")
        Me.ctlMainFrameBarManager.Categories.Add("MainFunctions")
        Me.ctlMainFrameBarManager.Categories.Add("Undo/Redo")
        Me.ctlMainFrameBarManager.Categories.Add("Windows")
        Me.ctlMainFrameBarManager.Categories.Add("Insert")
        Me.ctlMainFrameBarManager.Categories.Add("Format Functions")
        Me.ctlMainFrameBarManager.Categories.Add("Layout Functions")
        Me.ctlMainFrameBarManager.Categories.Add("Tools")
        Me.ctlMainFrameBarManager.Categories.Add("Help")
        Me.ctlMainFrameBarManager.Categories.Add("View")
        Me.ctlMainFrameBarManager.Categories.Add("Edit")
        Me.ctlMainFrameBarManager.CurrentBaseFormType = "System.Windows.Forms.Form"
        Me.ctlMainFrameBarManager.EnableCustomizing = False
        Me.ctlMainFrameBarManager.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlMainFrameBarManager.Form = Me
        Me.ctlMainFrameBarManager.ImageList = Me.ImgLMain
        Me.ctlMainFrameBarManager.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdBold, Me.cmdItalic, Me.cmdUnderline, Me.cmdAlignLeft, Me.cmdAlignRight, Me.cmdAlignCenter, Me.cmdFontColor, Me.cmdBorders, Me.cmdFormatBrush, Me.cmdColumnAlign, Me.cmdFillColor, Me.cmdFont, Me.cmdFontSize, Me.cmdAlignTop, Me.cmdAlignMiddle, Me.cmdAlignBottom, Me.cmdMergeCells, Me.cmdUnmergeCells, Me.mnuAlignment, Me.cmdInsertRule, Me.mnuFormatHierarchy, Me.cmdAddHierLevels, Me.cmdAddHierNodes, Me.cmdExecute, Me.cmdBorderAll, Me.cmdBorderNone, Me.cmdBorderTop, Me.cmdBorderRight, Me.mnuBorders, Me.cmdBordersBottom, Me.cmdBordersLeft, Me.cmdThemes, Me.cmdEditFormat, Me.cmdRedo, Me.cmdCopy, Me.cmdPaste, Me.cmdCut, Me.cmdUndo, Me.btnSearch, Me.btnSearchNext, Me.cmdOpen, Me.cmdNew, Me.cmdClose, Me.cmdSave, Me.cmdSaveAs, Me.cmdDeleteReport, Me.cmdExit, Me.mnuReport, Me.mnuEdit, Me.mnuView, Me.mnuInsert, Me.mnuFormat, Me.mnuTools, Me.cmdDelete, Me.cmdShowReportStructure, Me.cmdShowFieldCatalog, Me.cmdShowPropertiesDlg, Me.cmdShowFormatCatalog, Me.cmdInsertGrafic, Me.cmdInsertText, Me.cmdInsertChart, Me.cmdShowOptions, Me.cmdShowDocumentation, Me.cmdShowAboutBox, Me.mnuHelp, Me.cmdInsertSection, Me.cmdInsertPageHeader, Me.cmdInsertPageFooter, Me.mnuWindow, Me.cmdPrintPreview, Me.cmdZoom, Me.cmdShowRuler, Me.cmdInsertSectionQuery, Me.mnuPublish, Me.cmdLaunchBroadcaster, Me.cmdPublishToPCD, Me.cmdInsertRow, Me.cmdLaunchQueryDesigner, Me.cmdLaunchWebAnalyzer, Me.cmdPublishToRole, Me.cmdInsertReportHeader, Me.ParentBarItem1, Me.cmdInsertReportFooter, Me.cmdShowGroupLevel, Me.cmdPageSetup, Me.cmdDeleteSection, Me.cmdCheckDataprovider, Me.cmdPasteContents, Me.cmdSaveToFile, Me.cmdStartTrace, Me.cmdStopTrace, Me.cmdRunTrace, Me.cmdEditDescription})
        Me.ctlMainFrameBarManager.LargeImageList = Me.ImgLMain
        Me.ctlMainFrameBarManager.ResetCustomization = False
        Me.ctlMainFrameBarManager.ShowItemsInCustomizationDialog = False
        Me.ctlMainFrameBarManager.Style = Syncfusion.Windows.Forms.VisualStyle.Office2003
        '
        'tlbStandard
        '
        Me.tlbStandard.AllowCustomizing = False
        Me.tlbStandard.BarName = "Standard"
        Me.tlbStandard.BarStyle = CType(88, Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.tlbStandard.Caption = "Standard"
        Me.tlbStandard.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdNew, Me.cmdOpen, Me.cmdSave, Me.cmdInsertSectionQuery, Me.cmdExecute, Me.cmdPrintPreview})
        Me.tlbStandard.Manager = Me.ctlMainFrameBarManager
        Me.tlbStandard.SeparatorIndices.AddRange(New Integer() {3, 4})
        '
        'cmdNew
        '
        Me.cmdNew.CategoryIndex = 1
        Me.cmdNew.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNew.ID = "cmdNew"
        Me.cmdNew.ImageIndex = 51
        Me.cmdNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdNew.Text = "New"
        '
        'cmdOpen
        '
        Me.cmdOpen.CategoryIndex = 1
        Me.cmdOpen.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ID = "cmdOpen"
        Me.cmdOpen.ImageIndex = 8
        Me.cmdOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.cmdOpen.ShortcutText = "Ctrl+O"
        Me.cmdOpen.Text = "Open ..."
        '
        'cmdSave
        '
        Me.cmdSave.CategoryIndex = 1
        Me.cmdSave.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ID = "cmdSave"
        Me.cmdSave.ImageIndex = 4
        Me.cmdSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdSave.Text = "Save"
        '
        'cmdInsertSectionQuery
        '
        Me.cmdInsertSectionQuery.CategoryIndex = 4
        Me.cmdInsertSectionQuery.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertSectionQuery.ID = "cmdInsertSectionQuery"
        Me.cmdInsertSectionQuery.ImageIndex = 60
        Me.cmdInsertSectionQuery.Text = "InsertSectionQuery"
        '
        'cmdExecute
        '
        Me.cmdExecute.CategoryIndex = 1
        Me.cmdExecute.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExecute.ID = "cmdExecute"
        Me.cmdExecute.ImageIndex = 3
        Me.cmdExecute.Text = "Execute"
        '
        'cmdPrintPreview
        '
        Me.cmdPrintPreview.CategoryIndex = 1
        Me.cmdPrintPreview.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrintPreview.ID = "cmdPrintPreview"
        Me.cmdPrintPreview.ImageIndex = 61
        Me.cmdPrintPreview.Text = "Print Preview"
        '
        'tlbMenu
        '
        Me.tlbMenu.AllowCustomizing = False
        Me.tlbMenu.BarName = "Menu"
        Me.tlbMenu.BarStyle = CType(90, Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.tlbMenu.Caption = "Menu"
        Me.tlbMenu.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.mnuReport, Me.mnuEdit, Me.mnuView, Me.mnuInsert, Me.mnuFormat, Me.mnuTools, Me.mnuHelp})
        Me.tlbMenu.Manager = Me.ctlMainFrameBarManager
        '
        'mnuReport
        '
        Me.mnuReport.CategoryIndex = 0
        Me.mnuReport.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuReport.ID = "mnuReport"
        Me.mnuReport.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdNew, Me.cmdOpen, Me.cmdClose, Me.cmdSave, Me.cmdSaveAs, Me.cmdSaveToFile, Me.cmdDeleteReport, Me.cmdInsertSectionQuery, Me.cmdCheckDataprovider, Me.cmdPageSetup, Me.cmdExecute, Me.cmdPrintPreview, Me.mnuPublish, Me.cmdEditDescription, Me.cmdExit})
        Me.mnuReport.SeparatorIndices.AddRange(New Integer() {3, 7, 9, 12})
        Me.mnuReport.Text = "Report"
        '
        'cmdClose
        '
        Me.cmdClose.CategoryIndex = 1
        Me.cmdClose.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ID = "cmdClose"
        Me.cmdClose.Text = "Close"
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.CategoryIndex = 1
        Me.cmdSaveAs.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveAs.ID = "cmdSaveAs"
        Me.cmdSaveAs.Text = "SaveAs ..."
        '
        'cmdSaveToFile
        '
        Me.cmdSaveToFile.CategoryIndex = 0
        Me.cmdSaveToFile.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveToFile.ID = "cmdSaveToFile"
        Me.cmdSaveToFile.Text = "Save Report Design To File"
        '
        'cmdDeleteReport
        '
        Me.cmdDeleteReport.CategoryIndex = 1
        Me.cmdDeleteReport.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteReport.ID = "cmdDeleteReport"
        Me.cmdDeleteReport.ImageIndex = 1
        Me.cmdDeleteReport.Text = "DeleteReport"
        '
        'cmdCheckDataprovider
        '
        Me.cmdCheckDataprovider.CategoryIndex = 4
        Me.cmdCheckDataprovider.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCheckDataprovider.ID = "cmdCheckDataprovider"
        Me.cmdCheckDataprovider.Text = "Check Dataprovider"
        '
        'cmdPageSetup
        '
        Me.cmdPageSetup.CategoryIndex = 1
        Me.cmdPageSetup.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPageSetup.ID = "cmdPageSetup"
        Me.cmdPageSetup.Text = "Page Setup ..."
        '
        'mnuPublish
        '
        Me.mnuPublish.CategoryIndex = 1
        Me.mnuPublish.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuPublish.ID = "mnuPublish"
        Me.mnuPublish.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdPublishToRole, Me.cmdPublishToPCD, Me.cmdLaunchBroadcaster})
        Me.mnuPublish.SeparatorIndices.AddRange(New Integer() {2})
        Me.mnuPublish.Style = Syncfusion.Windows.Forms.VisualStyle.Office2003
        Me.mnuPublish.Text = "Publish"
        '
        'cmdPublishToRole
        '
        Me.cmdPublishToRole.CategoryIndex = 1
        Me.cmdPublishToRole.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPublishToRole.ID = "cmdPublishToRole"
        Me.cmdPublishToRole.Text = "Publish to Role"
        '
        'cmdPublishToPCD
        '
        Me.cmdPublishToPCD.CategoryIndex = 1
        Me.cmdPublishToPCD.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPublishToPCD.ID = "cmdPublishToPCD"
        Me.cmdPublishToPCD.Text = "Publish to PCD"
        '
        'cmdLaunchBroadcaster
        '
        Me.cmdLaunchBroadcaster.CategoryIndex = 1
        Me.cmdLaunchBroadcaster.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLaunchBroadcaster.ID = "cmdLaunchBroadcaster"
        Me.cmdLaunchBroadcaster.Text = "Launch Broadcaster"
        '
        'cmdExit
        '
        Me.cmdExit.CategoryIndex = 1
        Me.cmdExit.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ID = "cmdExit"
        Me.cmdExit.Shortcut = System.Windows.Forms.Shortcut.CtrlF4
        Me.cmdExit.Text = "Exit"
        '
        'mnuEdit
        '
        Me.mnuEdit.CategoryIndex = 0
        Me.mnuEdit.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuEdit.ID = "mnuEdit"
        Me.mnuEdit.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdCut, Me.cmdCopy, Me.cmdPaste, Me.cmdPasteContents, Me.cmdDelete, Me.cmdDeleteSection})
        Me.mnuEdit.SeparatorIndices.AddRange(New Integer() {0, 4})
        Me.mnuEdit.Text = "Edit"
        '
        'cmdCut
        '
        Me.cmdCut.CategoryIndex = 1
        Me.cmdCut.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCut.ID = "cmdCut"
        Me.cmdCut.ImageIndex = 5
        Me.cmdCut.Text = "Cut"
        '
        'cmdCopy
        '
        Me.cmdCopy.CategoryIndex = 1
        Me.cmdCopy.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.ID = "cmdCopy"
        Me.cmdCopy.ImageIndex = 7
        Me.cmdCopy.Text = "Copy"
        '
        'cmdPaste
        '
        Me.cmdPaste.CategoryIndex = 1
        Me.cmdPaste.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPaste.Enabled = False
        Me.cmdPaste.ID = "cmdPaste"
        Me.cmdPaste.ImageIndex = 6
        Me.cmdPaste.Text = "Paste"
        '
        'cmdPasteContents
        '
        Me.cmdPasteContents.CategoryIndex = 1
        Me.cmdPasteContents.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPasteContents.ID = "cmdPasteContents"
        Me.cmdPasteContents.Text = "Paste Contents"
        '
        'cmdDelete
        '
        Me.cmdDelete.CategoryIndex = 1
        Me.cmdDelete.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ID = "cmdDelete"
        Me.cmdDelete.Text = "Delete"
        '
        'cmdDeleteSection
        '
        Me.cmdDeleteSection.CategoryIndex = 10
        Me.cmdDeleteSection.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteSection.ID = "cmdDeleteSection"
        Me.cmdDeleteSection.Text = "Delete Section"
        '
        'mnuView
        '
        Me.mnuView.CategoryIndex = 0
        Me.mnuView.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuView.ID = "mnuView"
        Me.mnuView.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdShowReportStructure, Me.cmdShowFieldCatalog, Me.cmdShowPropertiesDlg, Me.cmdShowFormatCatalog, Me.cmdShowGroupLevel, Me.cmdShowRuler})
        Me.mnuView.SeparatorIndices.AddRange(New Integer() {4})
        Me.mnuView.Text = "View"
        '
        'cmdShowReportStructure
        '
        Me.cmdShowReportStructure.CategoryIndex = 3
        Me.cmdShowReportStructure.Checked = True
        Me.cmdShowReportStructure.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowReportStructure.ID = "cmdShowReportStructure"
        Me.cmdShowReportStructure.Text = "Show Report Structure"
        '
        'cmdShowFieldCatalog
        '
        Me.cmdShowFieldCatalog.CategoryIndex = 3
        Me.cmdShowFieldCatalog.Checked = True
        Me.cmdShowFieldCatalog.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowFieldCatalog.ID = "cmdShowFieldCatalog"
        Me.cmdShowFieldCatalog.Text = "Show Field Catalog"
        '
        'cmdShowPropertiesDlg
        '
        Me.cmdShowPropertiesDlg.CategoryIndex = 3
        Me.cmdShowPropertiesDlg.Checked = True
        Me.cmdShowPropertiesDlg.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowPropertiesDlg.ID = "cmdShowPropertiesDlg"
        Me.cmdShowPropertiesDlg.Text = "Show Properties Dlg"
        '
        'cmdShowFormatCatalog
        '
        Me.cmdShowFormatCatalog.CategoryIndex = 3
        Me.cmdShowFormatCatalog.Checked = True
        Me.cmdShowFormatCatalog.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowFormatCatalog.ID = "cmdShowFormatCatalog"
        Me.cmdShowFormatCatalog.Text = "Show Format Catalog"
        '
        'cmdShowGroupLevel
        '
        Me.cmdShowGroupLevel.CategoryIndex = 9
        Me.cmdShowGroupLevel.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowGroupLevel.ID = "cmdShowGroupLevel"
        Me.cmdShowGroupLevel.Text = "Show GroupLevel"
        '
        'cmdShowRuler
        '
        Me.cmdShowRuler.CategoryIndex = 9
        Me.cmdShowRuler.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowRuler.ID = "cmdShowRuler"
        Me.cmdShowRuler.Text = "Show Ruler"
        '
        'mnuInsert
        '
        Me.mnuInsert.CategoryIndex = 0
        Me.mnuInsert.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuInsert.ID = "mnuInsert"
        Me.mnuInsert.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdInsertPageHeader, Me.cmdInsertPageFooter, Me.cmdInsertSection, Me.cmdInsertText, Me.cmdInsertGrafic, Me.cmdInsertChart})
        Me.mnuInsert.SeparatorIndices.AddRange(New Integer() {3})
        Me.mnuInsert.Text = "Insert"
        '
        'cmdInsertPageHeader
        '
        Me.cmdInsertPageHeader.CategoryIndex = 4
        Me.cmdInsertPageHeader.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertPageHeader.ID = "cmdInsertPageHeader"
        Me.cmdInsertPageHeader.Text = "Insert PageHeader"
        '
        'cmdInsertPageFooter
        '
        Me.cmdInsertPageFooter.CategoryIndex = 4
        Me.cmdInsertPageFooter.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertPageFooter.ID = "cmdInsertPageFooter"
        Me.cmdInsertPageFooter.Text = "Insert PageFooter"
        '
        'cmdInsertSection
        '
        Me.cmdInsertSection.CategoryIndex = 4
        Me.cmdInsertSection.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertSection.ID = "cmdInsertSection"
        Me.cmdInsertSection.ImageIndex = 58
        Me.cmdInsertSection.Text = "Insert Section"
        '
        'cmdInsertText
        '
        Me.cmdInsertText.CategoryIndex = 4
        Me.cmdInsertText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertText.ID = "cmdInsertText"
        Me.cmdInsertText.Text = "Insert Text"
        '
        'cmdInsertGrafic
        '
        Me.cmdInsertGrafic.CategoryIndex = 4
        Me.cmdInsertGrafic.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertGrafic.ID = "cmdInsertGrafic"
        Me.cmdInsertGrafic.Text = "Insert Image"
        '
        'cmdInsertChart
        '
        Me.cmdInsertChart.CategoryIndex = 4
        Me.cmdInsertChart.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertChart.ID = "cmdInsertChart"
        Me.cmdInsertChart.Text = "Insert Chart"
        '
        'mnuFormat
        '
        Me.mnuFormat.CategoryIndex = 0
        Me.mnuFormat.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuFormat.ID = "mnuFormat"
        Me.mnuFormat.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdEditFormat, Me.cmdFont, Me.cmdFontSize, Me.cmdBold, Me.cmdItalic, Me.mnuAlignment, Me.cmdColumnAlign, Me.mnuBorders, Me.cmdFillColor, Me.cmdFontColor, Me.cmdMergeCells, Me.cmdUnmergeCells, Me.cmdInsertRule, Me.mnuFormatHierarchy})
        Me.mnuFormat.SeparatorIndices.AddRange(New Integer() {0, 1, 7, 10, 12})
        Me.mnuFormat.Text = "Format"
        '
        'cmdEditFormat
        '
        Me.cmdEditFormat.CategoryIndex = 5
        Me.cmdEditFormat.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditFormat.ID = "cmdEditFormat"
        Me.cmdEditFormat.Text = "Edit Format ..."
        '
        'cmdFont
        '
        Me.cmdFont.CategoryIndex = 5
        Me.cmdFont.ChoiceList.AddRange(New String() {"Arial", "Courier New", "Century", "Comic Sans MS", "Letter Gothic", "Symbol", "Times New Roman"})
        Me.cmdFont.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFont.ID = "cmdFont"
        Me.cmdFont.MinDropDownWidth = 140
        Me.cmdFont.MinWidth = 140
        Me.cmdFont.Text = "Name"
        Me.cmdFont.TextBoxValue = "Arial"
        Me.cmdFont.Tooltip = "Font"
        '
        'cmdFontSize
        '
        Me.cmdFontSize.CategoryIndex = 5
        Me.cmdFontSize.ChoiceList.AddRange(New String() {"6", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "28", "36", "48", "72"})
        Me.cmdFontSize.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFontSize.ID = "cmdFontSize"
        Me.cmdFontSize.MinDropDownWidth = 40
        Me.cmdFontSize.MinWidth = 40
        Me.cmdFontSize.Text = "Size"
        Me.cmdFontSize.TextBoxValue = "10"
        Me.cmdFontSize.Tooltip = "Font Size"
        '
        'cmdBold
        '
        Me.cmdBold.CategoryIndex = 5
        Me.cmdBold.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBold.Enabled = False
        Me.cmdBold.ID = "cmdBold"
        Me.cmdBold.ImageIndex = 9
        Me.cmdBold.Text = "Bold"
        '
        'cmdItalic
        '
        Me.cmdItalic.CategoryIndex = 5
        Me.cmdItalic.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdItalic.Enabled = False
        Me.cmdItalic.ID = "cmdItalic"
        Me.cmdItalic.ImageIndex = 10
        Me.cmdItalic.Text = "Italic"
        '
        'mnuAlignment
        '
        Me.mnuAlignment.CategoryIndex = 5
        Me.mnuAlignment.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuAlignment.ID = "mnuAlignment"
        Me.mnuAlignment.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdAlignLeft, Me.cmdAlignRight, Me.cmdAlignCenter, Me.cmdAlignTop, Me.cmdAlignMiddle, Me.cmdAlignBottom})
        Me.mnuAlignment.SeparatorIndices.AddRange(New Integer() {3})
        Me.mnuAlignment.Style = Syncfusion.Windows.Forms.VisualStyle.Office2003
        Me.mnuAlignment.Text = "Alignment"
        '
        'cmdAlignLeft
        '
        Me.cmdAlignLeft.CategoryIndex = 5
        Me.cmdAlignLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlignLeft.Enabled = False
        Me.cmdAlignLeft.ID = "cmdAlignLeft"
        Me.cmdAlignLeft.ImageIndex = 12
        Me.cmdAlignLeft.Text = "Align Left"
        '
        'cmdAlignRight
        '
        Me.cmdAlignRight.CategoryIndex = 5
        Me.cmdAlignRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlignRight.Enabled = False
        Me.cmdAlignRight.ID = "cmdAlignRight"
        Me.cmdAlignRight.ImageIndex = 13
        Me.cmdAlignRight.Text = "Align Right"
        '
        'cmdAlignCenter
        '
        Me.cmdAlignCenter.CategoryIndex = 5
        Me.cmdAlignCenter.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlignCenter.Enabled = False
        Me.cmdAlignCenter.ID = "cmdAlignCenter"
        Me.cmdAlignCenter.ImageIndex = 14
        Me.cmdAlignCenter.Text = "Align Center"
        '
        'cmdAlignTop
        '
        Me.cmdAlignTop.CategoryIndex = 5
        Me.cmdAlignTop.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlignTop.ID = "cmdAlignTop"
        Me.cmdAlignTop.ImageIndex = 12
        Me.cmdAlignTop.Text = "Align Top"
        '
        'cmdAlignMiddle
        '
        Me.cmdAlignMiddle.CategoryIndex = 5
        Me.cmdAlignMiddle.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlignMiddle.ID = "cmdAlignMiddle"
        Me.cmdAlignMiddle.ImageIndex = 14
        Me.cmdAlignMiddle.Text = "Align Middle"
        '
        'cmdAlignBottom
        '
        Me.cmdAlignBottom.CategoryIndex = 5
        Me.cmdAlignBottom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlignBottom.ID = "cmdAlignBottom"
        Me.cmdAlignBottom.ImageIndex = 13
        Me.cmdAlignBottom.Text = "Align Bottom"
        '
        'cmdColumnAlign
        '
        Me.cmdColumnAlign.CategoryIndex = 5
        Me.cmdColumnAlign.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdColumnAlign.ID = "cmdColumnAlign"
        Me.cmdColumnAlign.ImageIndex = 43
        Me.cmdColumnAlign.Text = "ColumnAlign"
        '
        'mnuBorders
        '
        Me.mnuBorders.CategoryIndex = 5
        Me.mnuBorders.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuBorders.ID = "mnuBorders"
        Me.mnuBorders.ImageIndex = 31
        Me.mnuBorders.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdBorderAll, Me.cmdBorderNone, Me.cmdBorderTop, Me.cmdBordersBottom, Me.cmdBordersLeft, Me.cmdBorderRight})
        Me.mnuBorders.Style = Syncfusion.Windows.Forms.VisualStyle.Office2003
        Me.mnuBorders.Text = "Menu Borders"
        '
        'cmdBorderAll
        '
        Me.cmdBorderAll.CategoryIndex = 5
        Me.cmdBorderAll.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBorderAll.ID = "cmdBorderAll"
        Me.cmdBorderAll.ImageIndex = 31
        Me.cmdBorderAll.Text = "All"
        '
        'cmdBorderNone
        '
        Me.cmdBorderNone.CategoryIndex = 5
        Me.cmdBorderNone.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBorderNone.ID = "cmdBorderNone"
        Me.cmdBorderNone.ImageIndex = 42
        Me.cmdBorderNone.Text = "None"
        '
        'cmdBorderTop
        '
        Me.cmdBorderTop.CategoryIndex = 5
        Me.cmdBorderTop.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBorderTop.ID = "cmdBorderTop"
        Me.cmdBorderTop.ImageIndex = 28
        Me.cmdBorderTop.Text = "Top"
        '
        'cmdBordersBottom
        '
        Me.cmdBordersBottom.CategoryIndex = 5
        Me.cmdBordersBottom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBordersBottom.ID = "cmdBordersBottom"
        Me.cmdBordersBottom.ImageIndex = 33
        Me.cmdBordersBottom.Text = "Bottom"
        '
        'cmdBordersLeft
        '
        Me.cmdBordersLeft.CategoryIndex = 5
        Me.cmdBordersLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBordersLeft.ID = "cmdBordersLeft"
        Me.cmdBordersLeft.ImageIndex = 30
        Me.cmdBordersLeft.Text = "Left"
        '
        'cmdBorderRight
        '
        Me.cmdBorderRight.CategoryIndex = 5
        Me.cmdBorderRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBorderRight.ID = "cmdBorderRight"
        Me.cmdBorderRight.ImageIndex = 29
        Me.cmdBorderRight.Text = "Right"
        '
        'cmdFillColor
        '
        Me.cmdFillColor.CategoryIndex = 5
        Me.cmdFillColor.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFillColor.ID = "cmdFillColor"
        Me.cmdFillColor.ImageIndex = 40
        Me.cmdFillColor.Text = "ColorPicker"
        '
        'cmdFontColor
        '
        Me.cmdFontColor.CategoryIndex = 5
        Me.cmdFontColor.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFontColor.Enabled = False
        Me.cmdFontColor.ID = "cmdFontColor"
        Me.cmdFontColor.ImageIndex = 34
        Me.cmdFontColor.Text = "Format"
        '
        'cmdMergeCells
        '
        Me.cmdMergeCells.CategoryIndex = 5
        Me.cmdMergeCells.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMergeCells.ID = "cmdMergeCells"
        Me.cmdMergeCells.ImageIndex = 41
        Me.cmdMergeCells.Text = "Merge Cells"
        '
        'cmdUnmergeCells
        '
        Me.cmdUnmergeCells.CategoryIndex = 5
        Me.cmdUnmergeCells.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnmergeCells.ID = "cmdUnmergeCells"
        Me.cmdUnmergeCells.Text = "Unmerge Cells"
        '
        'cmdInsertRule
        '
        Me.cmdInsertRule.CategoryIndex = 5
        Me.cmdInsertRule.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertRule.ID = "cmdInsertRule"
        Me.cmdInsertRule.ImageIndex = 59
        Me.cmdInsertRule.Text = "Conditional Formatting ..."
        '
        'mnuFormatHierarchy
        '
        Me.mnuFormatHierarchy.CategoryIndex = 5
        Me.mnuFormatHierarchy.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuFormatHierarchy.ID = "cmdFormatHierarchy"
        Me.mnuFormatHierarchy.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdAddHierLevels, Me.cmdAddHierNodes})
        Me.mnuFormatHierarchy.Style = Syncfusion.Windows.Forms.VisualStyle.Office2003
        Me.mnuFormatHierarchy.Text = "Format Hierarchy"
        '
        'cmdAddHierLevels
        '
        Me.cmdAddHierLevels.CategoryIndex = 5
        Me.cmdAddHierLevels.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddHierLevels.ID = "cmdAddHierLevels"
        Me.cmdAddHierLevels.Text = "Add Hier Levels"
        '
        'cmdAddHierNodes
        '
        Me.cmdAddHierNodes.CategoryIndex = 5
        Me.cmdAddHierNodes.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddHierNodes.ID = "cmdAddHierNodes"
        Me.cmdAddHierNodes.Text = "Add Hier Nodes"
        '
        'mnuTools
        '
        Me.mnuTools.CategoryIndex = 0
        Me.mnuTools.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuTools.ID = "mnuTools"
        Me.mnuTools.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdLaunchQueryDesigner, Me.cmdLaunchWebAnalyzer, Me.cmdThemes, Me.cmdShowOptions, Me.cmdStartTrace, Me.cmdStopTrace, Me.cmdRunTrace})
        Me.mnuTools.SeparatorIndices.AddRange(New Integer() {2, 4})
        Me.mnuTools.Text = "Tools"
        '
        'cmdLaunchQueryDesigner
        '
        Me.cmdLaunchQueryDesigner.CategoryIndex = 7
        Me.cmdLaunchQueryDesigner.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLaunchQueryDesigner.ID = "cmdLaunchQueryDesigner"
        Me.cmdLaunchQueryDesigner.Text = "Launch Query Designer"
        '
        'cmdLaunchWebAnalyzer
        '
        Me.cmdLaunchWebAnalyzer.CategoryIndex = 7
        Me.cmdLaunchWebAnalyzer.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLaunchWebAnalyzer.ID = "cmdLaunchWebAnalyzer"
        Me.cmdLaunchWebAnalyzer.Text = "Launch Web Analyzer"
        '
        'cmdThemes
        '
        Me.cmdThemes.CategoryIndex = 5
        Me.cmdThemes.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdThemes.Editable = False
        Me.cmdThemes.ID = "cmdThemes"
        Me.cmdThemes.MinWidth = 150
        Me.cmdThemes.Text = "Themes"
        '
        'cmdShowOptions
        '
        Me.cmdShowOptions.CategoryIndex = 7
        Me.cmdShowOptions.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowOptions.ID = "cmdShowOptions"
        Me.cmdShowOptions.Text = "Show Options ..."
        '
        'cmdStartTrace
        '
        Me.cmdStartTrace.CategoryIndex = 0
        Me.cmdStartTrace.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStartTrace.ID = "cmdStartTrace"
        Me.cmdStartTrace.Text = "Start Trace Recording"
        '
        'cmdStopTrace
        '
        Me.cmdStopTrace.CategoryIndex = 0
        Me.cmdStopTrace.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStopTrace.ID = "cmdStopTrace"
        Me.cmdStopTrace.Text = "Stop Trace Recording"
        '
        'cmdRunTrace
        '
        Me.cmdRunTrace.CategoryIndex = 0
        Me.cmdRunTrace.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRunTrace.ID = "cmdRunTrace"
        Me.cmdRunTrace.Text = "Execute Recorded Trace"
        '
        'mnuHelp
        '
        Me.mnuHelp.CategoryIndex = 0
        Me.mnuHelp.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuHelp.ID = "mnuHelp"
        Me.mnuHelp.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdShowDocumentation, Me.cmdShowAboutBox})
        Me.mnuHelp.Text = "Help"
        '
        'cmdShowDocumentation
        '
        Me.cmdShowDocumentation.CategoryIndex = 8
        Me.cmdShowDocumentation.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowDocumentation.ID = "cmdShowDocumentation"
        Me.cmdShowDocumentation.Text = "Show Documentation ..."
        '
        'cmdShowAboutBox
        '
        Me.cmdShowAboutBox.CategoryIndex = 8
        Me.cmdShowAboutBox.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowAboutBox.ID = "cmdShowAboutBox"
        Me.cmdShowAboutBox.Text = "Show About Box ..."
        '
        'tlbFormat
        '
        Me.tlbFormat.AllowCustomizing = False
        Me.tlbFormat.BarName = "Format"
        Me.tlbFormat.BarStyle = CType(88, Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.tlbFormat.Caption = "Format"
        Me.tlbFormat.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cmdFont, Me.cmdFontSize, Me.cmdBold, Me.cmdItalic, Me.cmdAlignLeft, Me.cmdAlignCenter, Me.cmdAlignRight, Me.cmdAlignTop, Me.cmdAlignMiddle, Me.cmdAlignBottom, Me.cmdMergeCells, Me.cmdColumnAlign, Me.cmdBorders, Me.cmdFillColor, Me.cmdFontColor})
        Me.tlbFormat.Manager = Me.ctlMainFrameBarManager
        Me.tlbFormat.SeparatorIndices.AddRange(New Integer() {1, 2, 4, 12})
        '
        'cmdBorders
        '
        Me.cmdBorders.CategoryIndex = 5
        Me.cmdBorders.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBorders.Enabled = False
        Me.cmdBorders.ID = "cmdBorders"
        Me.cmdBorders.ImageIndex = 31
        Me.cmdBorders.Text = "Borders"
        '
        'ImgLMain
        '
        Me.ImgLMain.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgLMain.ImageStream = CType(resources.GetObject("ImgLMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLMain.TransparentColor = System.Drawing.Color.White
        '
        'cmdUnderline
        '
        Me.cmdUnderline.CategoryIndex = 5
        Me.cmdUnderline.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnderline.Enabled = False
        Me.cmdUnderline.ID = "cmdUnderline"
        Me.cmdUnderline.ImageIndex = 11
        Me.cmdUnderline.Text = "Underline"
        '
        'cmdFormatBrush
        '
        Me.cmdFormatBrush.CategoryIndex = 5
        Me.cmdFormatBrush.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFormatBrush.ID = "cmdFormatBrush"
        Me.cmdFormatBrush.ImageIndex = 48
        Me.cmdFormatBrush.Text = "Brush"
        '
        'cmdRedo
        '
        Me.cmdRedo.CategoryIndex = 2
        Me.cmdRedo.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRedo.Enabled = False
        Me.cmdRedo.ID = "cmdRedo"
        Me.cmdRedo.ImageIndex = 55
        Me.cmdRedo.PopupControlContainer = Me.ctlPopUpCont
        Me.cmdRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.cmdRedo.Text = "Redo"
        '
        'ctlPopUpCont
        '
        Me.ctlPopUpCont.Controls.Add(Me.ctlUndoListbox)
        Me.ctlPopUpCont.Controls.Add(Me.ctlLabelUndoAction)
        Me.ctlPopUpCont.Location = New System.Drawing.Point(192, 168)
        Me.ctlPopUpCont.Name = "ctlPopUpCont"
        Me.ctlPopUpCont.Size = New System.Drawing.Size(200, 136)
        Me.ctlPopUpCont.TabIndex = 4
        Me.ctlPopUpCont.Visible = False
        '
        'ctlUndoListbox
        '
        Me.ctlUndoListbox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlUndoListbox.HorizontalScrollbar = True
        Me.ctlUndoListbox.Location = New System.Drawing.Point(0, 0)
        Me.ctlUndoListbox.Name = "ctlUndoListbox"
        Me.ctlUndoListbox.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ctlUndoListbox.Size = New System.Drawing.Size(200, 108)
        Me.ctlUndoListbox.TabIndex = 2
        '
        'ctlLabelUndoAction
        '
        Me.ctlLabelUndoAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ctlLabelUndoAction.Location = New System.Drawing.Point(0, 113)
        Me.ctlLabelUndoAction.Name = "ctlLabelUndoAction"
        Me.ctlLabelUndoAction.Size = New System.Drawing.Size(200, 23)
        Me.ctlLabelUndoAction.TabIndex = 1
        Me.ctlLabelUndoAction.Text = "Undo Action"
        '
        'cmdUndo
        '
        Me.cmdUndo.CategoryIndex = 2
        Me.cmdUndo.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUndo.Enabled = False
        Me.cmdUndo.ID = "cmdUndo"
        Me.cmdUndo.ImageIndex = 54
        Me.cmdUndo.PopupControlContainer = Me.ctlPopUpCont
        Me.cmdUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.cmdUndo.Text = "Undo"
        '
        'btnSearch
        '
        Me.btnSearch.CategoryIndex = 1
        Me.btnSearch.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.ID = "Search"
        Me.btnSearch.ImageIndex = 52
        Me.btnSearch.Text = "Search"
        '
        'btnSearchNext
        '
        Me.btnSearchNext.CategoryIndex = 1
        Me.btnSearchNext.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchNext.ID = "Search+"
        Me.btnSearchNext.ImageIndex = 53
        Me.btnSearchNext.Text = "Search+"
        '
        'mnuWindow
        '
        Me.mnuWindow.CategoryIndex = 0
        Me.mnuWindow.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuWindow.ID = "mnuWindow"
        Me.mnuWindow.Text = "Window"
        '
        'cmdZoom
        '
        Me.cmdZoom.CategoryIndex = 9
        Me.cmdZoom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZoom.ID = "cmdZoom"
        Me.cmdZoom.Text = "Zoom"
        '
        'cmdInsertRow
        '
        Me.cmdInsertRow.CategoryIndex = 4
        Me.cmdInsertRow.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertRow.ID = "cmdInsertRow"
        Me.cmdInsertRow.Text = "Insert Row"
        '
        'cmdInsertReportHeader
        '
        Me.cmdInsertReportHeader.CategoryIndex = 4
        Me.cmdInsertReportHeader.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertReportHeader.ID = "cmdInsertReportHeader"
        Me.cmdInsertReportHeader.ImageIndex = 64
        Me.cmdInsertReportHeader.Text = "Insert Report Header"
        '
        'ParentBarItem1
        '
        Me.ParentBarItem1.CategoryIndex = 0
        Me.ParentBarItem1.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParentBarItem1.ID = "cmdFont_1"
        Me.ParentBarItem1.Text = "cmdFont"
        '
        'cmdInsertReportFooter
        '
        Me.cmdInsertReportFooter.CategoryIndex = 4
        Me.cmdInsertReportFooter.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertReportFooter.ID = "cmdInsertReportFooter"
        Me.cmdInsertReportFooter.Text = "Insert Report Footer"
        '
        'cmdEditDescription
        '
        Me.cmdEditDescription.CategoryIndex = 1
        Me.cmdEditDescription.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditDescription.ID = "cmdEditDescription"
        Me.cmdEditDescription.Text = "Edit Description"
        '
        'MainStatusBar
        '
        Me.MainStatusBar.BackColor = System.Drawing.SystemColors.Control
        Me.MainStatusBar.BackgroundColor = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Control)
        Me.MainStatusBar.BExStatusBarType = com.sap.bi.et.common.BExSB.BExStatusBar.EnumBEXSBType.application
        Me.MainStatusBar.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.MainStatusBar.BorderColor = System.Drawing.Color.Transparent
        Me.MainStatusBar.BorderSides = System.Windows.Forms.Border3DSide.Top
        Me.MainStatusBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainStatusBar.CustomLayoutBounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me.MainStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MainStatusBar.DockPadding.All = 2
        Me.MainStatusBar.Location = New System.Drawing.Point(0, 684)
        Me.MainStatusBar.Name = "MainStatusBar"
        Me.MainStatusBar.Size = New System.Drawing.Size(982, 22)
        Me.MainStatusBar.Spacing = New System.Drawing.Size(0, 0)
        Me.MainStatusBar.TabIndex = 5
        '
        'RDControl
        '
        Me.RDControl.AllowDrop = True
        Me.RDControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RDControl.Location = New System.Drawing.Point(0, 51)
        Me.RDControl.Name = "RDControl"
        Me.RDControl.Size = New System.Drawing.Size(982, 633)
        Me.RDControl.TabIndex = 6
        '
        'RDfMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(982, 706)
        Me.Controls.Add(Me.RDControl)
        Me.Controls.Add(Me.ctlPopUpCont)
        Me.Controls.Add(Me.MainStatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RDfMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Designer"
        CType(Me.DockingManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlMainFrameBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctlPopUpCont.ResumeLayout(False)
        CType(Me.MainStatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
