' Defines the main window of the report designer: its menu, toolbar and docking fields, its
' status-bar panels and the constructor that wires it to the rest of the program. The constructor
' turns on the shared RDCommon.SuppressEvents flag while InitializeComponent builds the controls,
' then restores the flag's earlier value. After that it loads texts and icons and subscribes to
' clipboard notifications from the embedded RDControl. It also subscribes to operation and
' processing notifications from RDReportCommon. Dispose releases the components container before
' handing off to the base Form.
Option Explicit On 

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.common.BExWP
Imports com.sap.bi.et.common.BExSharedImageList

Partial Public Class RDfMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public event typed by BeforeCloseReportEventHandler; subscribers get whatever arguments that
    ''' delegate defines.
    ''' </summary>
    Public Event BeforeCloseReport As BeforeCloseReportEventHandler

#Region " Windows Form-Designer Code "

    ''' <summary>
    ''' Fields declared WithEvents let methods bind to their events with Handles clauses, and
    ''' assigning a new object to such a field moves those bindings to the new object.
    ''' </summary>
    Friend WithEvents DockingManager1 As Syncfusion.Windows.Forms.Tools.DockingManager
    Friend WithEvents PopupMenusManager As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenusManager
    Friend WithEvents ImgLMain As System.Windows.Forms.ImageList
    Friend WithEvents ctlPopUpCont As Syncfusion.Windows.Forms.PopupControlContainer
    Friend WithEvents ctlLabelUndoAction As System.Windows.Forms.Label
    Friend WithEvents ctlUndoListbox As System.Windows.Forms.ListBox
    Friend WithEvents tlbStandard As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
    Friend WithEvents tlbMenu As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
    Friend WithEvents tlbFormat As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
    Friend WithEvents btnSearch As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents btnSearchNext As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents ctlMainFrameBarManager As Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager
    Friend WithEvents MainStatusBar As common.BExSB.BExStatusBar
    Friend WithEvents mnuOpen As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdNew As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdOpen As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdClose As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdSave As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdSaveAs As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdExit As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    ''' <summary>
    ''' Undo and redo are DropDownBarItem rather than plain BarItem, so each can show a drop-down
    ''' part besides its button.
    ''' </summary>
    Friend WithEvents cmdUndo As Syncfusion.Windows.Forms.Tools.XPMenus.DropDownBarItem
    Friend WithEvents cmdRedo As Syncfusion.Windows.Forms.Tools.XPMenus.DropDownBarItem
    Friend WithEvents mnuReport As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents mnuEdit As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents mnuView As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents mnuInsert As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents mnuFormat As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents mnuTools As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents cmdCut As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdCopy As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdPaste As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdDeleteReport As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdDelete As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowReportStructure As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowFieldCatalog As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowPropertiesDlg As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowFormatCatalog As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertGrafic As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertText As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertChart As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowOptions As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowDocumentation As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowAboutBox As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents mnuHelp As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents cmdInsertSection As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertPageHeader As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertPageFooter As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents mnuWindow As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents cmdFormatBrush As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdFont As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents cmdFontSize As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents cmdBold As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdItalic As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdUnderline As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdAlignLeft As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdAlignCenter As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdAlignRight As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdAlignTop As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdAlignMiddle As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdAlignBottom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdColumnAlign As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdFillColor As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdFontColor As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdMergeCells As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdExecute As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdPrintPreview As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdZoom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdShowRuler As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertSectionQuery As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents mnuPublish As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents cmdPublishToPCD As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertRow As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdLaunchQueryDesigner As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdLaunchWebAnalyzer As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdLaunchBroadcaster As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdPublishToRole As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertReportHeader As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents mnuAlignment As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents ParentBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents cmdInsertRule As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdBorderAll As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdBorderTop As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdBorderRight As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents mnuBorders As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents cmdBorders As Syncfusion.Windows.Forms.Tools.XPMenus.DropDownBarItem
    Friend WithEvents cmdBordersBottom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdBordersLeft As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdInsertReportFooter As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdBorderNone As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents ListBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.ListBarItem
    Friend WithEvents cmdThemes As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents cmdShowGroupLevel As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdPageSetup As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents cmdDeleteSection As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    ''' <summary>
    ''' The field has the same name as its type; inside this class the name used as an expression
    ''' means the field, which the constructor makes explicit with Me.RDControl.
    ''' </summary>
    Friend WithEvents RDControl As RDControl
    ''' <summary>
    ''' The short XPMenus prefix resolves through the Imports of Syncfusion.Windows.Forms.Tools, so
    ''' these refer to the same BarItem type as the fully qualified declarations above.
    ''' </summary>
    Friend WithEvents cmdEditFormat As XPMenus.BarItem
    Friend WithEvents cmdCheckDataprovider As XPMenus.BarItem
    Friend WithEvents cmdUnmergeCells As XPMenus.BarItem
    Friend WithEvents cmdPasteContents As XPMenus.BarItem
    Friend WithEvents cmdSaveToFile As XPMenus.BarItem
    Friend WithEvents cmdStartTrace As XPMenus.BarItem
    Friend WithEvents cmdStopTrace As XPMenus.BarItem
    Friend WithEvents cmdRunTrace As XPMenus.BarItem
    Friend WithEvents mnuFormatHierarchy As XPMenus.ParentBarItem
    Friend WithEvents cmdAddHierLevels As XPMenus.BarItem
    Friend WithEvents cmdAddHierNodes As XPMenus.BarItem
    Friend WithEvents cmdEditDescription As XPMenus.BarItem
#End Region

#Region "InitializeComponent"

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Field initializers run before the body of New, so all five status-bar panels already exist
    ''' when InitializeComponent and the handlers below run.
    ''' </summary>
    Private mStatusBarCopyCut As New RDStatusBarTextPanel
    Private mStatusBarSelection As New RDStatusBarTextPanel
    Private mStatusBarPosition As New RDStatusBarTextPanel
    Private mStatusBarSize As New RDStatusBarTextPanel
    Private mStatusBarUnit As New RDStatusBarTextPanel

    ''' <summary>
    ''' Both values start at zero, and nothing in the constructor assigns them.
    ''' </summary>
    Private mDecimalPlacesForDisplay As Integer = 0
    Private mRatioFromPixels As Double = 0

    Public Sub New()

        'This call is required by the Windows Form Designer.
        Dim c As Boolean = RDCommon.SuppressEvents
        ' Code that checks the shared flag sees True while the designer code sets control
        ' properties. Any events raised during that setup are therefore ignored.
        RDCommon.SuppressEvents = True
        InitializeComponent()
        ' Restoring the saved value c rather than writing False keeps an outer suppression in
        ' force. If the flag was already True before construction, it stays True afterwards.
        RDCommon.SuppressEvents = c
        ' This runs after the flag is restored, so any events triggered while setting texts and
        ' icons are not suppressed by this constructor.
        InitTextsAndIcons()
        ' register handler for activate/deactivate of clipboard events
        AddHandler Me.RDControl.ActivateClipboard, AddressOf ActivateClipboard
        ' These handlers are attached with AddHandler rather than Handles clauses, so they stay on
        ' the RDControl object that exists at this point. Assigning a new object to the field
        ' later does not move them.
        AddHandler Me.RDControl.DeActivateClipboard, AddressOf DeActivateClipboard
        ' These events are reached through the RDReportCommon name rather than an instance, so
        ' every RDfMain that is constructed adds its own set of handlers to the same source.
        AddHandler RDReportCommon.CurrentOperationChanged, AddressOf UpdateStatusbar
        AddHandler RDReportCommon.startProcessing, AddressOf StartProcessing
        AddHandler RDReportCommon.stopProcessing, AddressOf StopProcessing
    End Sub


    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call; on the finalizer path only the base
        ' class cleanup below runs.
        If disposing Then
            ' components can be Nothing when no designer component needed the container, hence the
            ' check before disposing it.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call sits outside both If blocks, so Form cleanup runs on both the explicit and
        ' finalizer paths.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Subscribed to RDReportCommon.startProcessing in the constructor; with an empty body, that
    ''' notification has no effect on this form.
    ''' </summary>
    Private Sub StartProcessing()

    End Sub

    ''' <summary>
    ''' Counterpart for RDReportCommon.stopProcessing; it is likewise empty, so stop notifications
    ''' change nothing here either.
    ''' </summary>
    Private Sub StopProcessing()

    End Sub
#End Region

End Class 'RDfMain
