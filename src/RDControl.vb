' Hosts a report design surface (mMainDocument) with dockable panels for the report structure
' tree, field catalog, format catalog grid and property container, and relays work between them
' and an RDController. Changes arrive as RDCommon.RedrawMode bit masks; mController_ElementChanged
' either runs OnElementChanged at once or hands it to RDThreadController, and OnElementChanged
' refreshes only the parts whose bits are set. UpdateFormats collects formats into sorted lists
' that UpdateFormatGrid draws through cached preview cells. Commands act on
' mMainDocument.CurrentSelection and end in RDReportCommon.OnElementChanged, and
' RDCommon.SuppressEvents is saved and restored around programmatic updates.
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Tools.XPMenus

Imports com.sap.bi.et.BExOpenSaveServices
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExObjects
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RSWAD

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Drawing
Imports com.sap.bi.et.common.BExSelectorDialog
Imports com.sap.bi.et.common.BExSelector

''' <summary>
''' Summary of RDControl.
''' </summary>
Public Class RDControl

  Private Const pDocking As Boolean = False
  Private pReportNode As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode ' dummy-Element um im Baum sofort nach Anlage einen selektierten Knoten zu haben
  ''' <summary>
  ''' Reset to False in mMainDocument_RDbElementSelected each time a new element becomes the current
  ''' selection; no other member shown here reads or sets it.
  ''' </summary>
  Private pMetaFormat As Boolean
  Private pRI_XML As String
  Private pJSP As String
  Private pJSP_URL As String
  ''' <summary>
  ''' Stays True from construction until the control's Load event clears it in RDControl_Load.
  ''' </summary>
  Private pStartup As Boolean = True

  ''' <summary>
  ''' Expansion state of the two format catalog sections, toggled by the header push buttons in
  ''' sgrdFormat_CellButtonClicked; UpdateFormatGrid reads both to choose row heights, the "+" or
  ''' "-" button label and whether the section's rows are rendered at all.
  ''' </summary>
  Private pFormatDefaultsExpand As Boolean = True
  Private pFormatSpecificExpand As Boolean = True
  ''' <summary>
  ''' Arms a drag from the format catalog: set by a mouse down over a cell whose Tag is an RDFormat,
  ''' cleared by mouse up, mouse leave, a mouse down elsewhere, or once a drag has been started in
  ''' sgrdFormat_MouseMove.
  ''' </summary>
  Private pFormatCatlgMouseDown As Boolean

  ''' <summary>
  ''' Declared WithEvents so the Handles clauses below (NewReport, ElementChanged, UndoStackChanged,
  ''' BeforeReportClose) follow whatever controller the field holds; assigning a new controller
  ''' through the Controller property rewires them to the new object.
  ''' </summary>
  Private WithEvents mController As RDController
  ''' <summary>
  ''' Decides in mController_ElementChanged whether redraw requests go through RDThreadController or
  ''' run on the calling thread; the shared constructor can only switch it on, never back off.
  ''' </summary>
  Public Shared UseThreads As Boolean = False

  ''' <summary>
  ''' Owns the context menus of the trees, the format grid and other controls; every menu assignment
  ''' in this class goes through SetXPContextMenu and GetXPContextMenu, which delegate to it.
  ''' </summary>
  Private PopupMenusManager As PopupMenusManager


  ''' <summary>
  ''' Backing field for the Disposing property; the catch block of UpdateFormatGrid reads it through
  ''' Controller.RDControl and drops exceptions quietly while it is True.
  ''' </summary>
  Private mDisposing As Boolean = False

  Public Property Disposing() As Boolean
    Get
      Return mDisposing
    End Get
    Set(ByVal Value As Boolean)
      mDisposing = Value
    End Set
  End Property


  ''' <summary>
  ''' Is thrown when the undo stack is changed 
  ''' </summary>
  Public Event UndoStackChanged()

  ''' <summary>
  ''' Is thrown when an element (cell, row, block, report, formatting) is changed
  ''' </summary>
  Public Event ElementChanged(ByVal iElement As IRD_Element)

  ''' <summary>
  ''' Is thrown when a new report has been started (with the command new or open)
  ''' </summary>
  Public Event NewReport()

  ''' <summary>
  ''' Is thrown when a report is closing
  ''' </summary>
  Public Event BeforeReportClose()

  ''' <summary>
  ''' Is thrown when any of the trees need redraw
  ''' </summary>
  Public Event UpdateTreesEvent()

  ''' <summary>
  ''' Is thrown when the user selects a new element (Click in design area or anywhere in the trees)
  ''' </summary>
  Public Event StatusBarUpdateElement(ByVal iElement As IRD_Element)

  ''' <summary>
  ''' Is thrown when the mouse position on the page changes
  ''' </summary>
  Public Event StatusBarUpdatePosition(ByVal iLeft As Double, ByVal iTop As Double)

  ''' <summary>
  ''' Is thrown when the ruler unit changes
  ''' </summary>
  Public Event StatusBarUpdateUnit(ByVal iScale As RDRulerControl.enumScaleMode)

  ''' <summary>
  ''' Re-entrancy guard for sgrdFormat_Resize: rebuilding the grid changes column widths and row
  ''' heights, which can raise SizeChanged again while the first rebuild is still running.
  ''' </summary>
  Private mUpdatingFormats As Boolean = False
  ''' <summary>
  ''' Contains the combination of default and specific formats that exists at a time in the lay out
  ''' </summary>
  Private mHashtableForMergedFormats As New SortedList
  ''' <summary>
  ''' Contains the defaults formats that exists at a time in the lay out
  ''' </summary>
  Private mHashtableForDefaultFormats As New SortedList

  ''' <summary>
  ''' Contains the number of unit test mode Exceptions
  ''' </summary>
  Private mNumberOfExceptionsInUnitTestMode As Integer
  ''' <summary>
  ''' Contains the format string for a frmat and the catalog cell that represents it graphically
  ''' </summary>
  Public Shared pCatalogCellCache As New Hashtable

  ''' <summary>
  ''' Checked first in UpdateProperties, which returns without touching the property container while
  ''' it is True; nothing in this class sets it.
  ''' </summary>
  Private mDoNotRenderProperties As Boolean = False

#Region "Initialisation"

  ''' <summary>
  ''' Lets FieldCatalogInit build the six root nodes of the field catalog only once; later calls
  ''' skip creation and just empty the children of five of them.
  ''' </summary>
  Private mInitialized As Boolean = False
  ''' <summary>
  ''' Root nodes of the field catalog. UpdateComponentsTree refills all but mReportFields on every
  ''' run; mReportFields keeps the two report-field nodes that AddReportFields adds when the roots
  ''' are created.
  ''' </summary>
  Private mCustomFields As TreeNodeAdv
  Private mQueryFields As TreeNodeAdv
  Private mTextElements As TreeNodeAdv
  Private mFilterElements As TreeNodeAdv
  Private mVariableElements As TreeNodeAdv
  Private mReportFields As TreeNodeAdv

#End Region

#Region "Constructor"

  ''' <summary>
  ''' Runs once per process, before the first instance is created or UseThreads is read, and turns
  ''' on threaded redraws when the registry value RD/USEEVENTSTHREADS reads True; a missing value
  ''' falls back to False.
  ''' </summary>
  Shared Sub New()
    Dim lTemp As Boolean = RegistryGetBool("RD", "USEEVENTSTHREADS", False)
    If lTemp = True Then
      UseThreads = True
    End If
  End Sub


  ''' <summary>
  ''' Order matters here: InitializeComponent creates the child controls that InitDockLabels and the
  ''' AddHandler calls touch, and the controller must exist before it is published through
  ''' RDReportCommon.Controller.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Needs DockingManager1 and the four docked panels, which only exist after InitializeComponent
    ' has run.
    InitDockLabels()

    'Add any initialization after the InitializeComponent() call
    'to make error not by beeing not initialized
    mController = New RDController(Nothing)
    ' Built on the designer's components container so the menus it creates share that container's
    ' lifetime.
    PopupMenusManager = New PopupMenusManager(components)

    ' Adding Gloabal Handles for RDCommon
    AddHandler RDGridGlobals.ComponentClicked, AddressOf HandlerComponentClicked
    ' RDGridGlobals and RDReportCommon expose shared events; these handlers connect grid clicks,
    ' element changes, selection clearing and reusable-element requests raised anywhere in the
    ' designer to this instance.
    AddHandler RDGridGlobals.ElementChanged, AddressOf ElementChangedHandler


    ' Key presses on the design surface decide between copy and move for drags (see
    ' mMainDocument_KeyDown), and element selection in the grid goes through the same handler as
    ' component clicks.
    AddHandler mMainDocument.KeyDown, AddressOf mMainDocument_KeyDown
    AddHandler mMainDocument.RDbElementSelected, AddressOf Me.mMainDocument_RDbElementSelected

    AddHandler RDReportCommon.ClearSelection, AddressOf Me.RDReportCommon_ClearSelection
    AddHandler RDReportCommon.ReportCreated, AddressOf Me.RDReportCommon_ReportCreated

    AddHandler RDReportCommon.SaveAsReusableElement, AddressOf SaveReusableElementToBackend
    AddHandler RDReportCommon.OpenReusableElement, AddressOf OpenReusableElementFromBackend

    ' The control handles its own public UpdateTreesEvent, so raising it both refreshes the field
    ' catalog through UpdateTrees and notifies any host subscribed to it.
    AddHandler UpdateTreesEvent, AddressOf UpdateTrees

    AddHandler sgrdFormat.CellButtonClicked, AddressOf sgrdFormat_CellButtonClicked

    ' Two-way link: shared code reaches this control through RDReportCommon.Controller.RDControl,
    ' which many handlers below use to set context menus.
    RDReportCommon.Controller = mController
    mController.RDControl = Me

    ' Formats draggen
    AddHandler mMainDocument.MousePositionChanged, AddressOf FireMouseMoveOnPage
    ' Mouse position and ruler unit changes on the page are only forwarded to the host as status
    ' bar events.
    AddHandler mMainDocument.RulerUnitChanged, AddressOf FireRulerUnitChanged

  End Sub
#End Region

#Region "Grenzbehandlungsroutinen: Controller <-> View"

  ''' <summary>
  ''' Relays an element changed event from the view (rd-grid) to the controller
  ''' </summary>
  Private Sub ElementChangedHandler(ByVal iRedrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element)
    ' Sends grid-originated changes down the same route as controller changes, so the UseThreads
    ' routing and the RedrawMode bits apply to both alike.
    mController_ElementChanged(iRedrawNeccessary, iElement)
  End Sub

#End Region

#Region "Event Handler für Events des Controllers"

  ''' <summary>
  ''' Raise event for application that manages control
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub mController_NewReport() Handles mController.NewReport
    ' Runs when the controller starts or opens a report: drops the old selection, tells the host,
    ' redraws everything and aligns the ruler with the report's design unit.
    Try
      ' Events des alten Reports stoppen
      mMainDocument.CurrentSelection = Nothing

      RaiseEvent NewReport()
      ' BlockingThread makes mController_ElementChanged run the full redraw synchronously under a
      ' wait cursor even when UseThreads is on, so the ruler unit set below is applied to a
      ' finished layout.
      mController_ElementChanged(RDCommon.RedrawMode.UpdateEverything Or RDCommon.RedrawMode.BlockingThread, Nothing)

      Dim lUnit As com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode
      ' Maps the report's design unit to the ruler scale; points are shown on a twips ruler. An
      ' unsupported unit is only reported through Log.Trace.Fail, and lUnit then keeps its zero
      ' default.
      Select Case RDReportCommon.Report.DesignUnit
        Case RDReportCommon.eUnit.inch
          lUnit = RDRulerControl.enumScaleMode.inch
        Case RDReportCommon.eUnit.cm
          lUnit = RDRulerControl.enumScaleMode.cm
        Case RDReportCommon.eUnit.pixel
          lUnit = RDRulerControl.enumScaleMode.pixel
        Case RDReportCommon.eUnit.points
          lUnit = RDRulerControl.enumScaleMode.twips
        Case Else
          Log.Trace.Fail("not supported", "")
      End Select
      mMainDocument.RulerUnit = lUnit

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Routing, in order of precedence: with UseThreads on, a BackgroundThread bit queues the change
  ''' as background work, a BlockingThread bit runs it here under a wait cursor, and any other mask
  ''' is queued through SetElementInformation. With UseThreads off every change runs here
  ''' synchronously. If both thread bits are set, BackgroundThread wins.
  ''' </summary>
  Private Sub mController_ElementChanged(ByVal iRedrawmode As RDCommon.RedrawMode, ByVal iElement As IRD_Element) Handles mController.ElementChanged
    If UseThreads Then
      If (iRedrawmode And RDCommon.RedrawMode.BackgroundThread) = RDCommon.RedrawMode.BackgroundThread Then
        RDThreadController.Instance.SetElementInformationBackground(iRedrawmode, iElement, Nothing)
      ElseIf (iRedrawmode And RDCommon.RedrawMode.BlockingThread) = RDCommon.RedrawMode.BlockingThread Then
        ' OnElementChanged catches its own exceptions, so the cursor is reset to Default on every
        ' path through this branch.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.OnElementChanged(iRedrawmode, iElement, Nothing)
        Cursor = System.Windows.Forms.Cursors.Default
      Else
        RDThreadController.Instance.SetElementInformation(iRedrawmode, iElement, Nothing)
      End If


    Else
      Cursor = System.Windows.Forms.Cursors.WaitCursor
      Me.OnElementChanged(iRedrawmode, iElement, Nothing)
      Cursor = System.Windows.Forms.Cursors.Default
    End If

  End Sub

  ''' <summary>
  ''' Entry point for worker threads: Control.Invoke runs the delegate on the UI thread and blocks
  ''' the caller until it returns. The argument array must match the delegate's parameter order:
  ''' redraw mode, element, command.
  ''' </summary>
  Public Sub OnElementChangedThreaded(ByVal iDeleg As RDThreadController.DelegOnElementChanged, ByVal iRedrawmode As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
    Me.Invoke(iDeleg, New Object() {iRedrawmode, iElement, iCommand})
  End Sub


  ''' <summary>
  ''' Applies one redraw request: each RedrawMode bit turns on one part of the refresh (trees, page,
  ''' formats, properties, grid), done under SuppressEvents with layout suspended, and ends by
  ''' raising ElementChanged to the host.
  ''' </summary>
  Public Sub OnElementChanged(ByVal iRedrawmode As RDCommon.RedrawMode, ByVal iElement As IRD_Element, _
                           ByVal iCommand As RDCommandObject)
    ' The caller's SuppressEvents value is kept so it can be restored on both the normal and the
    ' exception path; while it is True, handlers such as NodeClickActionReportTree,
    ' MainDockingView_Resize and UpdateFormatGrid return at once.
    Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
    Dim lLayoutSuspended As Boolean = False
    Try

      ' Threaded calls can arrive after the control has been disposed; touching its child controls
      ' then would throw.
      If Me.IsDisposed Then
        Exit Sub
      End If

      RDCommon.SuppressEvents = True

      If TypeOf iElement Is RDCell Then
        ' A cell that is the follower part of a merge has no own rendering, so a change request
        ' aimed at it is a debug assertion rather than an update.
        Log.Debug.Assert(Not (RDReportCommon.cRDCell(iElement).isMergedFollow), "This cell cannot be technically updated!", "")
      End If

      ' ************************************************************************
      ' begin upper model part
      ' ************************************************************************

      ' Incrementelle Baumabgleichung
      If (iRedrawmode And RDCommon.RedrawMode.ReportStructureTree) = RDCommon.RedrawMode.ReportStructureTree Then
        ' Rebuilds the whole report structure tree from the report's blocks; it returns without
        ' change when the controller has no report.
        UpdateReportModelTree()
      End If

      If (iRedrawmode And RDCommon.RedrawMode.Page) = RDCommon.RedrawMode.Page Then
        ' After a page setup change the page is rebuilt, scrolled back to its origin and the
        ' scroll limits recomputed. Setting ScrollBar.Value in code does not raise Scroll, so both
        ' scroll handlers are called by hand to move the page.
        mMainDocument.MainPage.SetupPage(RDReportCommon.Report.PageSetup)

        HorScrollBar.Value = 0
        VertScrollBar.Value = 0
        ValidateScrollBars()
        VertScrollbar_Scroll(Nothing, Nothing)
        HorScrollbar_Scroll(Nothing, Nothing)

      End If

      ' update formats in formatcatalog
      If (iRedrawmode And RDCommon.RedrawMode.Formats) = RDCommon.RedrawMode.Formats Then
        ' In unit tests the format lists are rebuilt here; otherwise only a flag is set and
        ' RDThreadController does the work later. Since SuppressEvents is True at this point,
        ' UpdateFormatGrid returns at once, so in unit tests only the lists change here.
        If Log.Trace.UnitTestsMode Then
          UpdateFormats()
        Else
          RDThreadController.Instance.GoOnFormats = True
        End If
      End If

      ' Opposite sense to the other bits: properties are refreshed unless NoProperties is set, so
      ' even a bare OnlySelectionChanged request updates the property container.
      If Not (iRedrawmode And RDCommon.RedrawMode.NoProperties) = RDCommon.RedrawMode.NoProperties Then
        If Log.Trace.UnitTestsMode Then
          UpdateProperties()
        Else
          RDThreadController.Instance.GoOnProperties = True
        End If
      End If


      ' ************************************************************************
      ' end upper model part
      ' ************************************************************************

      ' ************************************************************************
      ' begin lower model part
      ' ************************************************************************

      Dim lBackgroundMode As Boolean = (iRedrawmode And RDCommon.RedrawMode.BackgroundThread) = RDCommon.RedrawMode.BackgroundThread

      If Not lBackgroundMode Then
        ' Report coordinates are recomputed before the grid is redrawn below, except for
        ' background requests.
        Controller.Report.SetCoordinates()
      End If


      ' Set highligted cells to the selected Element
      If Not (iRedrawmode And RDCommon.RedrawMode.NoTreeSelection) = RDCommon.RedrawMode.NoTreeSelection AndAlso Not (mMainDocument.CurrentSelection Is Nothing) Then
        SelectNodeInReportTree(mMainDocument.CurrentSelection)
      End If

      Me.SuspendLayout()
      ' Tracks the suspension so the catch block calls ResumeLayout exactly once, and only if
      ' SuspendLayout was reached.
      lLayoutSuspended = True


      If (iRedrawmode And RDCommon.RedrawMode.Grid) = RDCommon.RedrawMode.Grid Then
        ' A row-height-only change takes the cheaper path and needs the changed block as iElement
        ' (asserted); any other grid change redraws the whole view for the report.
        If (iRedrawmode And RDCommon.RedrawMode.RowHeightChanged) = RDCommon.RedrawMode.RowHeightChanged Then
          Log.Trace.Assert(TypeOf iElement Is RDBlock, "No information provided")
          mMainDocument.UpdateViewOnlyRowHeightChanged(Controller.Report, iElement, True)
        Else
          mMainDocument.UpdateView(Controller.Report, iElement, lBackgroundMode)
        End If
      End If

      If (iRedrawmode And RDCommon.RedrawMode.ClearOtherGrids) = RDCommon.RedrawMode.ClearOtherGrids Then
        mMainDocument.ClearOtherGrids(Controller.Report, iElement, True)
      End If

      If (iRedrawmode And RDCommon.RedrawMode.ComponentsTree) = RDCommon.RedrawMode.ComponentsTree Then
        ' Raising this event also runs UpdateTrees through the handler added in the constructor,
        ' which rebuilds the field catalog.
        RaiseEvent UpdateTreesEvent()
      End If

      If Log.TraceLevel >= Log.Level.Debug Then
        CheckGridIntegrity()
      End If

      ' Restored before the layout resumes and before ElementChanged is raised, so host handlers
      ' run with the caller's flag, not with the suppressed one.
      RDCommon.SuppressEvents = lSuppressEvents
      ' ************************************************************************
      ' end lower model part
      ' ************************************************************************
      Me.ResumeLayout()
      lLayoutSuspended = False


      ' Both branches raise the event: a non-Nothing iElement always passes the interface test, so
      ' every call that gets this far ends with one ElementChanged.
      If iElement Is Nothing Then
        RaiseEvent ElementChanged(Nothing)
      ElseIf TypeOf iElement Is IRD_Element Then
        RaiseEvent ElementChanged(iElement)
      End If


    Catch lExc As Exception
      ' On failure the flag and layout are put back before logging, so a failed redraw does not
      ' leave events suppressed or layout frozen.
      RDCommon.SuppressEvents = lSuppressEvents
      If lLayoutSuspended Then
        Me.ResumeLayout()
      End If
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  Private Sub mController_UndoStackChanged() Handles mController.UndoStackChanged
    ' do not act only raise to other level
    RaiseEvent UndoStackChanged()
  End Sub
  ''' <summary>
  ''' The report name sent by the controller is dropped; the host only learns that a report is about
  ''' to close.
  ''' </summary>
  Private Sub mController_BeforeCloseReport(ByVal iReportName As String) Handles mController.BeforeReportClose
    ' do not act only raise to other level
    RaiseEvent BeforeReportClose()
  End Sub
#End Region

#Region "Event Handler für Events der Teilprodukte des Controls"

  ''' <summary>
  ''' Handles Double Click on element in grid
  ''' </summary>
  ''' <param name="iElement"></param>
  ''' <remarks></remarks>
  Private Sub HandlerComponentClicked(ByVal iElement As IRD_Element)
    ' A fresh RDSelection object is never reference-equal to the current one, so a component click
    ' always re-runs the full selection path in mMainDocument_RDbElementSelected.
    mMainDocument_RDbElementSelected(New RDSelection(iElement))
  End Sub

  ''' <summary>
  ''' Dragging of components between report and field catalog
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub mMainDocument_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    ' Holding Ctrl at the last key press turns drags into copies; any other key press turns them
    ' back into moves. No KeyUp handler is attached, so the mode holds until the next key down.
    If e.Control Then
      RDGridGlobals.DragModeCopy = True
    Else
      RDGridGlobals.DragModeCopy = False
    End If
  End Sub

  Private Sub mMainDocument_AddDataprovider() Handles mMainDocument.AddDataprovider
    ' Both page actions go through InsertSection, which clears the selection and reports success
    ' in the status line.
    InsertSection("dynamic")
  End Sub

  Private Sub mMainDocument_InsertStaticSection() Handles mMainDocument.InsertStaticSection
    InsertSection("static")
  End Sub

  ''' <summary>
  ''' Event handler für das auslösen der Events durch DobbleClick
  ''' </summary>
  Private Sub mMainDocument_RDbElementSelected(ByRef iElement As RDSelection)
    ' Handles selection on the design surface. Nothing clears selection and the report tree's
    ' menu; otherwise the work happens only when the new selection is a different object, so
    ' re-selecting the same object does not redraw.
    Try
      If iElement Is Nothing Then
        mMainDocument.CurrentSelection = Nothing
        trvwReport.ContextMenu = Nothing
        RaiseEvent ElementChanged(mMainDocument.CurrentSelection)
      Else
        If Not (iElement Is Nothing) Then
          Log.Push(Log.Level.Debug, "Element Selected " + iElement.ToString, Nothing)
        Else
          Log.Push(Log.Level.Debug, "Nothing Selected", Nothing)
        End If

        If Not mMainDocument.CurrentSelection Is iElement Then
          ' The selection is stored before the redraw request, because OnElementChanged and
          ' UpdateProperties read mMainDocument.CurrentSelection rather than the element passed to
          ' them.
          mMainDocument.CurrentSelection = iElement

          ' OnlySelectionChanged carries no NoProperties bit, so the property container is
          ' refreshed for the new element as part of this request.
          RDReportCommon.OnElementChanged(RDCommon.RedrawMode.OnlySelectionChanged, Nothing, Nothing)

          ' Set highligted cells to the selected Element
          SelectNodeInReportTree(iElement)
          UpdateCurrentSelection(iElement.RDElement)

          pMetaFormat = False

          RaiseEvent ElementChanged(mMainDocument.CurrentSelection)
        End If
      End If


    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

#Region "Treeview selection Events"

  Private Sub RDControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Marks the end of startup; set when the control first loads.
    pStartup = False
  End Sub

  Private Sub RDReportCommon_ReportCreated(ByVal iReport As RDReport)
  End Sub

  Private Sub RDReportCommon_SelectCell(ByVal iRow As Integer, ByVal iCol As Integer)
  End Sub

  ''' <summary>
  ''' Clicking a report tree node feeds the same action as the right-click path below; while
  ''' SuppressEvents is True that action ignores the selection.
  ''' </summary>
  Private Sub trvwReport_AfterSelect(ByVal sender As Object, ByVal e As EventArgs) Handles trvwReport.AfterSelect
    Try
      Dim lCurrentNode As TreeNodeAdv = CType(sender, TreeViewAdv).SelectedNode
      NodeClickActionReportTree(lCurrentNode)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub
  Private Sub trvwReport_NodeChangedBeforeContextMenu(ByVal iNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv) Handles trvwReport.NodeChangedBeforeContextmenu
    Try
      ' Raised before a context menu opens on a node, so the menu built by
      ' NodeClickActionReportTree matches the node under the pointer rather than the previously
      ' selected one.
      NodeClickActionReportTree(iNode)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub
  Private Sub trvwFieldCatalog_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvwFieldCatalog.MouseDown
    ' Selects the node under the pointer for every button, so right-clicks and drags act on that
    ' node; a click on empty space finds no node and clears the selection.
    trvwFieldCatalog.SelectedNode = trvwFieldCatalog.GetNodeAtPoint(e.X, e.Y)
  End Sub

  Private Sub trvwFieldCatalog_AfterSelect(ByVal sender As Object, ByVal e As EventArgs) Handles trvwFieldCatalog.AfterSelect
    Try
      ' Field catalog selection only sets the context menu and tooltip; it does not change the
      ' report selection.
      NodeClickActionComponentsTree(CType(sender, TreeViewAdv).SelectedNode)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub
  Private Sub trvwFieldCatalog_NodeChangedBeforeContextMenu(ByVal iNode As TreeNodeAdv) Handles trvwFieldCatalog.NodeChangedBeforeContextmenu
    Try
      NodeClickActionComponentsTree(iNode)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub


#Region " kapseln "

  Private Sub sgrdFormat_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles sgrdFormat.SizeChanged
    Try
      ' An empty default list means UpdateFormats has not yet completed a run (for example before
      ' styles are initialised), so there is nothing to lay out at the new size.
      If mHashtableForDefaultFormats.Count = 0 Then Exit Sub

      If mUpdatingFormats Then
        Exit Sub
      Else
        mUpdatingFormats = True
        UpdateFormatGrid()
        mUpdatingFormats = False
      End If

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  Private Sub sgrdFormat_CellButtonClicked(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellButtonClickedEventArgs)
    ' The header buttons carry the string tags "Default" and "Specific" set in UpdateFormatGrid.
    ' Toggling a section requests a Formats redraw, which rebuilds the grid with that section
    ' collapsed or expanded.
    If CStr(sgrdFormat(e.RowIndex, e.ColIndex).Tag) = "Default" Then
      pFormatDefaultsExpand = Not pFormatDefaultsExpand
      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats, Nothing, Nothing)
    ElseIf CStr(sgrdFormat(e.RowIndex, e.ColIndex).Tag) = "Specific" Then
      pFormatSpecificExpand = Not pFormatSpecificExpand
      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats, Nothing, Nothing)
    End If
  End Sub

#End Region

#End Region

  Private Sub FireMouseMoveOnPage(ByVal iLeft As Double, ByVal iTop As Double)
    ' Position and unit are only relayed to the host for its status bar.
    RaiseEvent StatusBarUpdatePosition(iLeft, iTop)
  End Sub

  Private Sub FireRulerUnitChanged(ByVal iScale As RDRulerControl.enumScaleMode)
    RaiseEvent StatusBarUpdateUnit(iScale)
  End Sub
#End Region

#Region "Verschiedene Event Handler der tools für Grid/Baumhandling"

  Private Sub trvwFieldCatalog_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvwFieldCatalog.ItemDrag
    Try
      ' Only field catalog nodes tagged with an RDCellComponent can be dragged; root and query
      ' nodes are ignored.
      Dim lSelectedNode As TreeNodeAdv = CType(sender, TreeViewAdv).SelectedNode
      If lSelectedNode Is Nothing Then Exit Sub
      If Not lSelectedNode.Tag Is Nothing Then
        If TypeOf lSelectedNode.Tag Is RDCellComponent Then
          ' DragObject and DragSource are set before DoDragDrop because that call blocks until the
          ' drop ends, and the drop target reads these shared fields rather than the data object.
          RDReportCommon.DragObject = CType(CType(sender, TreeViewAdv).SelectedNode.Tag, IRD_DragableObject)
          RDReportCommon.DragSource = RDReportCommon.eDragSource.FieldTree
          trvwFieldCatalog.DoDragDrop(CType(sender, TreeViewAdv).SelectedNode.Tag, DragDropEffects.Copy)
        End If
      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, "RDControl - trvwFieldCatalog_ItemDrag")
    End Try
  End Sub

#End Region

#Region "Verschiedene Event Handler für Scrollbar/Panels"

  Private Sub MainDockingView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainDockingView.Resize
    Try
      ' Skipped during programmatic updates; otherwise a resize scrolls the page back to its
      ' origin and recomputes the scroll limits, calling both scroll handlers since setting Value
      ' raises no Scroll event.
      If RDCommon.SuppressEvents Then Exit Sub

      HorScrollBar.Value = 0
      VertScrollBar.Value = 0
      ValidateScrollBars()
      VertScrollbar_Scroll(Nothing, Nothing)
      HorScrollbar_Scroll(Nothing, Nothing)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  Private Sub sgrdFormat_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles sgrdFormat.MouseDown
    ' The menu is dropped first so a click outside any format cell leaves the grid without a
    ' context menu.
    sgrdFormat.ContextMenu = Nothing

    Dim lColIndex As Integer
    Dim lRowIndex As Integer
    If Me.sgrdFormat.PointToRowCol(New Point(e.X, e.Y), lRowIndex, lColIndex) Then
      Dim lGridStyleInfo As GridStyleInfo = Me.sgrdFormat(lRowIndex, lColIndex)

      If TypeOf (lGridStyleInfo.Tag) Is RDFormat Then
        Me.pFormatCatlgMouseDown = True
        Dim lDefFormat As RDFormat = RDReportCommon.cRDFormat(lGridStyleInfo.Tag)
        ' A format with no owner gets a temporary RDCell as owner so its context menu has an
        ' element to act on. The new cell's Guid is removed from RDReportCommon's element registry
        ' at once, and the format is marked temporary with a manually created owner.
        If lDefFormat.OwnerElement Is Nothing Then
          Dim lDefaultElement As New RDCell
          RDReportCommon.Elements_Remove(lDefaultElement.Guid)
          lDefFormat.IsTemporary = True
          lDefaultElement.OwnFormat = lDefFormat
          lDefaultElement.AddEventsToFormat(lDefFormat)
          lDefFormat.OwnerElement = lDefaultElement
          lDefFormat.OwnerElementCreatedManually = True
        End If
        ' The menu comes from the format's default parameterised member, called with True, the
        ' format's CanEditTextStyle and False. Returning here keeps pFormatCatlgMouseDown True so
        ' the next mouse move can start a drag.
        RDReportCommon.Controller.RDControl.SetXPContextMenu(sgrdFormat, lDefFormat(True, lDefFormat.CanEditTextStyle, False))
        Return
      End If
    End If
    Me.pFormatCatlgMouseDown = False
  End Sub

  Private Sub sgrdFormat_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles sgrdFormat.MouseMove
    ' A drag starts on the first move after a mouse down over a format cell. DoDragDrop blocks
    ' until the drop ends; afterwards the flag and the grid's current cell are reset so the same
    ' press cannot start a second drag.
    If Me.pFormatCatlgMouseDown Then
      Dim lColIndex As Integer
      Dim lRowIndex As Integer
      If Me.sgrdFormat.PointToRowCol(New Point(e.X, e.Y), lRowIndex, lColIndex) Then
        Dim lGridStyleInfo As GridStyleInfo = Me.sgrdFormat(lRowIndex, lColIndex)
        Log.Trace.Assert(Not lGridStyleInfo Is Nothing, "Format Catalog: CurrentCell is Nothing")
        If TypeOf (lGridStyleInfo.Tag) Is RDFormat Then
          Dim lDefFormat As RDFormat = RDReportCommon.cRDFormat(lGridStyleInfo.Tag)
          Log.Trace.Assert(Not lDefFormat Is Nothing, "Format Catalog: Format Tag is Nothing")

          RDReportCommon.DragObject = lDefFormat
          RDReportCommon.DragSource = RDReportCommon.eDragSource.FormatTree
          Me.sgrdFormat.DoDragDrop(lDefFormat, DragDropEffects.Copy)

          Me.pFormatCatlgMouseDown = False
          Me.sgrdFormat.ResetCurrentCellInfo()
        End If
      End If
    End If
  End Sub

  Private Sub sgrdFormat_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles sgrdFormat.MouseUp
    Me.pFormatCatlgMouseDown = False
  End Sub

  Private Sub sgrdFormat_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles sgrdFormat.MouseLeave
    Me.pFormatCatlgMouseDown = False
  End Sub

  Private ReadOnly Property getReport() As RDReport
    Get
      Return mController.Report
    End Get
  End Property

  ''' <summary>
  ''' Exposes the design surface to the host and to shared code such as
  ''' RDReportCommon.Controller.RDControl.MainDocument.
  ''' </summary>
  Public ReadOnly Property MainDocument() As RDDocument
    Get
      Return Me.mMainDocument
    End Get
  End Property

#End Region


#Region "Functions for BExToolTest to access Report structure"
  Public Function FieldCatalogTreeToString() As String
    ' Text dumps of the trees, formats and properties, returned as strings for a test tool to
    ' compare.
    Return trvwFieldCatalog.TreeToString
  End Function

  Public Function ReportTreeToString() As String
    Return trvwReport.TreeToString
  End Function



  ''' <summary>
  ''' Rebuilds the format lists before dumping them, so the result reflects the current report.
  ''' Defaults come first, then each merged format that is not also a default, matching the grid's
  ''' order. A line looks like &lt;FORMAT DEFAULT="True" STR="..." /&gt;, with the Boolean
  ''' concatenated as True or False.
  ''' </summary>
  Public Function FormatsToString() As String
    UpdateFormats()
    Dim lRet As String = "<FORMATS>" & vbNewLine
    For Each lDefFormat As RDFormat In mHashtableForDefaultFormats.Values
      lRet &= "<FORMAT DEFAULT=" & Chr(34) & lDefFormat.isDefaultFormat & _
              Chr(34) & " STR=" & Chr(34) & lDefFormat.ToString & Chr(34) & " />" & vbNewLine
    Next

    For Each lFormat As RDFormat In mHashtableForMergedFormats.Values
      ' Default formats are added to both lists as the same objects, so ContainsValue finds them
      ' in the default list and they are not written twice.
      If Not mHashtableForDefaultFormats.ContainsValue(lFormat) Then
        lRet &= "<FORMAT DEFAULT=" & Chr(34) & lFormat.isDefaultFormat & _
                Chr(34) & " STR=" & Chr(34) & lFormat.ToString & Chr(34) & " />" & vbNewLine
      End If
    Next
    Return lRet & "</FORMATS>"
  End Function

  Public Function GeneralInfoToString() As String
    Dim lRet As String = "<GENERAL_INFORMATION>" & vbNewLine
    ' Element counts from RDReportCommon's collections, written as INFO entries with the attribute
    ' spelled NAMAE exactly as here.
    lRet &= "<INFO NAMAE=" & Chr(34) & "RDReportCommon.Elements.Count" & Chr(34) & " VALUE=" & Chr(34) & RDReportCommon.Elements.Count & Chr(34) & " />" & vbNewLine
    lRet &= "<INFO NAMAE=" & Chr(34) & "RDReportCommon.TextElements.Count" & Chr(34) & " VALUE=" & Chr(34) & RDReportCommon.TextElements.Count & Chr(34) & " />" & vbNewLine
    lRet &= "<INFO NAMAE=" & Chr(34) & "RDReportCommon.CommonComponents.Count" & Chr(34) & " VALUE=" & Chr(34) & RDReportCommon.CommonComponents.Count & Chr(34) & " />" & vbNewLine
    lRet &= "<INFO NAMAE=" & Chr(34) & "RDReportCommon.QueryCollection.Count" & Chr(34) & " VALUE=" & Chr(34) & RDReportCommon.QueryCollection.Count & Chr(34) & " />" & vbNewLine
    lRet &= "<INFO NAMAE=" & Chr(34) & "RDReportCommon.RDFormats.Count" & Chr(34) & " VALUE=" & Chr(34) & RDReportCommon.RDFormats.Count & Chr(34) & " />" & vbNewLine
    ' The unit-test message is written only when it is non-empty.
    If Not Log.Trace.Unit.SomethingToSay = "" Then
      lRet &= "<INFO NAMAE=" & Chr(34) & "Log.Trace.Unit.SomethingToSay" & Chr(34) & " VALUE=" & Chr(34) & Log.Trace.Unit.SomethingToSay & Chr(34) & " />" & vbNewLine
    End If
    Return lRet & "</GENERAL_INFORMATION>"
  End Function


  Public Function PropertiesToString() As String
    Return Me.RdPropertyContainer.PropertiesToXML
  End Function

  Public Function ContextMenuForReportTree() As String
    Return trvwReport.ContextMenuToString
  End Function
  Public Function GetElementForTreeCoordinates(ByVal lCoordinates As String()) As RDbElement
    ' The tree's element is cast to RDbElement, so a node whose element is of another type throws
    ' InvalidCastException here.
    Return CType(trvwReport.GetElementForTreeCoordinates(lCoordinates), RDbElement)
  End Function

  Public Function GetFieldCatalogElementForTreeCoordinates(ByVal lCoordinates As String()) As Object
    Return trvwFieldCatalog.GetElementForTreeCoordinates(lCoordinates)
  End Function

#End Region

#Region "Handling of ContextMenu strings"

  Private Sub RDReportCommon_ClearSelection()
    ' Raised through RDReportCommon.OnClearSelection (see DeleteElement and DeleteSection); it
    ' empties the property container and drops the selection without raising ElementChanged.
    RdPropertyContainer.Clear()
    mMainDocument.CurrentSelection = Nothing
  End Sub

  '
  ' Helper function; replaces a parameter value in the JSP template by a new value
  '
  Private Function ReplaceParamValueInJSPTemplate(ByVal iJSPTemplate As String, ByVal iParamName As String, _
                      ByVal iNewParValue As String, ByVal iDPBlock As Boolean, Optional ByVal iDPname As String = "") As String
    Dim lIndex As Integer
    Dim lCurPar As String
    Dim lSearchString As String
    Dim lStartIndex As Integer
    Dim lRet As String
    Dim lStartPos As Integer

    If iDPBlock = False Then
      lStartPos = iJSPTemplate.IndexOf("<body>")
    Else
      If iDPname <> "" Then
        iJSPTemplate = iJSPTemplate.Replace("<bi:data_provider name=""Sales", "<bi:data_provider name=""" & iDPname)
      End If
      lStartPos = iJSPTemplate.IndexOf("<bi:data_provider name=")
    End If

    lSearchString = "<bi:param name=""" & iParamName & """ value="""
    lStartIndex = iJSPTemplate.IndexOf(lSearchString, lStartPos) + Len(lSearchString) + 1 ' pointer beyond '"'
    lIndex = iJSPTemplate.IndexOf("""", lStartIndex) + 1 ' pointer beyond '"'

    lCurPar = Mid(iJSPTemplate, lStartIndex, lIndex - lStartIndex)
    lRet = iJSPTemplate.Replace("value=""" & lCurPar, "value=""" & iNewParValue)

    Return lRet

  End Function

  Private Sub UpdateCurrentSelection(ByVal iElement As IRD_Element)
    Dim lSelectedElement As IRD_Element = iElement

    If TypeOf (iElement) Is RDRowpattern Then
      lSelectedElement = RDReportCommon.cRDRowPattern(iElement)
    End If
  End Sub

#Region "Handler für Click-Events in der ReportTree bzw. Component Tree TreeView-Komponente"


  ''' <summary>
  ''' Applies a report tree click: context menu, grid selection and redraw. It returns while
  ''' SuppressEvents is True, which is how SelectNodeInReportTree sets the tree's node without
  ''' starting another selection round.
  ''' </summary>
  Private Sub NodeClickActionReportTree(ByVal iSelectedNode As TreeNodeAdv)
    Try
      If iSelectedNode Is Nothing Then Exit Sub

      If RDCommon.SuppressEvents Then
        Exit Sub
      End If

      If Not (TypeOf iSelectedNode.Tag Is RDbElement) Then

        ' For nodes without an element, only the tree's ROOT node (string tag "ROOT") gets an
        ' explicit change: its context menu is cleared.
        If TypeOf (trvwReport.SelectedNode.Tag) Is String _
          AndAlso CStr(trvwReport.SelectedNode.Tag) = "ROOT" Then
          RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwReport, Nothing)
        End If


      Else
        Dim lElement As IRD_Element
        lElement = CType(iSelectedNode.Tag, IRD_Element)

        Log.Push(Log.Level.Debug, "Tree Selected Element: " & lElement.Name & ", " & lElement.Name, Nothing)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Some Stuff to manipulate it such that it corresponds with the grid
        ' After Clicking on tree nodes rows-pattern cells are choosen
        ' not so on clicking at grid
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim lRowPattern As RDRowpattern = Nothing

        If TypeOf lElement Is RDRowpattern Then
          lRowPattern = RDReportCommon.cRDRowPattern(lElement)
        ElseIf TypeOf lElement Is RDRow Then
          lRowPattern = RDReportCommon.cRDRowPattern(lElement.Parent)
        ElseIf TypeOf lElement Is RDCell Then
          lRowPattern = RDReportCommon.cRDCell(lElement).GetRowPattern
        ElseIf TypeOf lElement Is RDCellComponent Then
          lRowPattern = RDReportCommon.cRDCellComponent(lElement).GetRowPattern
        End If


        ' The grid selection is updated first so the design surface highlights the element the
        ' tree node stands for.
        mMainDocument.MainPage.SelectElement(lElement)
        ' Set after SelectElement: clearing the grids' selections there reports an empty selection.
        mMainDocument.CurrentSelection = New RDSelection(lElement)

        ' BlockingThread makes the formats and properties refresh run synchronously when
        ' UseThreads is on, so the menu set below belongs to a finished update.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.OnlySelectionChanged Or RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Properties Or RDCommon.RedrawMode.BlockingThread, lElement, Nothing)


        If TypeOf lElement Is RDCellComponent Then
          ' Components selected in the report tree get their restricted menu; other elements get
          ' their full menu.
          RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwReport, CType(lElement, RDCellComponent).getContextMenuRestricted)
        Else
          RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwReport, lElement.getContextMenu)
        End If
        ' The host receives a new RDSelection wrapping the element, not the bare element.
        RaiseEvent ElementChanged(New RDSelection(lElement))

      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub


  ''' <summary>
  ''' Sets the field catalog's context menu and tooltip from the clicked node's tag. For example, a
  ''' node tagged with a BWField component gets no menu and its DisplayString as tooltip, while a
  ''' query node gets the query's menu and tooltip.
  ''' </summary>
  Private Sub NodeClickActionComponentsTree(ByVal iSelectedNode As TreeNodeAdv)
    Try
      If iSelectedNode Is Nothing Then Exit Sub

      ' Untagged nodes, such as the six roots, get neither menu nor tooltip.
      If iSelectedNode.Tag Is Nothing Then
        Me.trvwFieldCatalog.ContextMenu = Nothing
        Me.trvwFieldCatalog.ToolTipControl.Text = ""
      ElseIf TypeOf iSelectedNode.Tag Is RDQuery Then
        RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwFieldCatalog, RDReportCommon.cRDQuery(iSelectedNode.Tag).ContextMenu)
        trvwFieldCatalog.ToolTipControl.Text = RDReportCommon.cRDQuery(iSelectedNode.Tag).ToolTip
      ElseIf TypeOf iSelectedNode.Tag Is RDCellComponent Then
        Dim lComponent As RDCellComponent = RDReportCommon.cRDCellComponent(iSelectedNode.Tag)
        Select Case lComponent.Type
          ' Custom text, image and chart components get their restricted menu, field-type
          ' components none at all, and expander images their full menu; any other component type
          ' is a debug failure and leaves menu and tooltip as they were.
          Case RDCellComponent.eComponentType.CustomText, RDCellComponent.eComponentType.Image, _
            RDCellComponent.eComponentType.BWChart
            RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwFieldCatalog, RDReportCommon.cRDCellComponent(iSelectedNode.Tag).getContextMenuRestricted)
            trvwFieldCatalog.ToolTipControl.Text = RDReportCommon.cRDCellComponent(iSelectedNode.Tag).DisplayString
          Case RDCellComponent.eComponentType.BWField, _
              RDCellComponent.eComponentType.TextElement, _
              RDCellComponent.eComponentType.FilterElement, _
              RDCellComponent.eComponentType.VariableElement, _
              RDCellComponent.eComponentType.ReportField
            Me.trvwFieldCatalog.ContextMenu = Nothing
            trvwFieldCatalog.ToolTipControl.Text = RDReportCommon.cRDCellComponent(iSelectedNode.Tag).DisplayString
          Case RDCellComponent.eComponentType.ExpanderImage
            RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwFieldCatalog, RDReportCommon.cRDCellComponent(iSelectedNode.Tag).getContextMenu)
            trvwFieldCatalog.ToolTipControl.Text = RDReportCommon.cRDCellComponent(iSelectedNode.Tag).DisplayString

          Case Else
            Log.Debug.Fail("else", "")
        End Select
      Else
        ' Any other tag type, such as a string, also clears menu and tooltip.
        Me.trvwFieldCatalog.ContextMenu = Nothing
        trvwFieldCatalog.ToolTipControl.Text = ""
      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

#End Region

#End Region

#Region "Verschiedene Routinen zur Unterstützung: Grid"

  Private Sub CheckGridIntegrity()
  End Sub


#End Region

#Region "Formats Catalog"

  ''' <summary>
  ''' Moves the six default styles and every non-default format from the old theme to the
  ''' user-selected one. Each pair maps one semantic style: head, detail or foot.
  ''' RDReportCommon.userSelectedTheme must already hold the new theme, as SwitchTheme arranges.
  ''' </summary>
  Private Sub ApplyTheme(ByVal iOldTheme As BExTheme)
    Dim lOldStyle As BExSemanticStyle = iOldTheme.Styles(BExTheme.BExStyle.HeadCell)
    Dim lNewStyle As BExSemanticStyle = RDReportCommon.userSelectedTheme.Styles(BExTheme.BExStyle.HeadCell)
    Dim lOldDetailStyle As BExSemanticStyle = iOldTheme.Styles(BExTheme.BExStyle.DetailCell)
    Dim lNewDetailStyle As BExSemanticStyle = RDReportCommon.userSelectedTheme.Styles(BExTheme.BExStyle.DetailCell)
    Dim lOldResultStyle As BExSemanticStyle = iOldTheme.Styles(BExTheme.BExStyle.FootCell)
    Dim lNewResultStyle As BExSemanticStyle = RDReportCommon.userSelectedTheme.Styles(BExTheme.BExStyle.FootCell)


    ' The cell and text defaults of one section share the same semantic style pair, so head cell
    ' and head text both switch from the old to the new HeadCell style.
    RDReportCommon.DefaultHeadCellStyle.SwitchTheme(lOldStyle, lNewStyle)
    RDReportCommon.DefaultDetailCellStyle.SwitchTheme(lOldDetailStyle, lNewDetailStyle)
    RDReportCommon.DefaultFootCellStyle.SwitchTheme(lOldResultStyle, lNewResultStyle)
    RDReportCommon.DefaultHeadTextStyle.SwitchTheme(lOldStyle, lNewStyle)
    RDReportCommon.DefaultDetailTextStyle.SwitchTheme(lOldDetailStyle, lNewDetailStyle)
    RDReportCommon.DefaultFootTextStyle.SwitchTheme(lOldResultStyle, lNewResultStyle)

    ' Each non-default format follows the default style it was derived from, matched by Guid; for
    ' example a format whose DefaultStyle is DefaultDetailTextStyle.Guid switches with the
    ' DetailCell pair. An empty or unknown DefaultStyle is only logged and the format is left
    ' unchanged.
    For Each lFormat As IRD_Format In RDReportCommon.RDFormats.Values
      If Not lFormat.isDefaultFormat Then
        If lFormat.DefaultStyle = RDReportCommon.DefaultHeadCellStyle.Guid Then
          lFormat.SwitchTheme(lOldStyle, lNewStyle)
        ElseIf lFormat.DefaultStyle = RDReportCommon.DefaultDetailCellStyle.Guid Then
          lFormat.SwitchTheme(lOldDetailStyle, lNewDetailStyle)
        ElseIf lFormat.DefaultStyle = RDReportCommon.DefaultFootCellStyle.Guid Then
          lFormat.SwitchTheme(lOldResultStyle, lNewResultStyle)
        ElseIf lFormat.DefaultStyle = RDReportCommon.DefaultHeadTextStyle.Guid Then
          lFormat.SwitchTheme(lOldStyle, lNewStyle)
        ElseIf lFormat.DefaultStyle = RDReportCommon.DefaultDetailTextStyle.Guid Then
          lFormat.SwitchTheme(lOldDetailStyle, lNewDetailStyle)
        ElseIf lFormat.DefaultStyle = RDReportCommon.DefaultFootTextStyle.Guid Then
          lFormat.SwitchTheme(lOldResultStyle, lNewResultStyle)
        ElseIf lFormat.DefaultStyle = String.Empty Then
          Log.Debug.Fail("DefaultStyle is Empty", "")
        Else
          Log.Debug.Fail("DefaultStyle not Recognized", "")
        End If
      End If
    Next

  End Sub

  Public Sub UpdateFormatsThreaded(ByVal lDeleg As RDThreadController.DelegUpdateFormats)
    ' Control.Invoke runs UpdateFormats on the UI thread and blocks this worker until it returns;
    ' the forced garbage collection then runs on the calling thread, bracketed by debug log lines.
    Me.Invoke(lDeleg)
    Log.Push(Log.Level.Debug, "GC Collect Start", Nothing)
    System.GC.Collect()
    Log.Push(Log.Level.Debug, "GC Collect End", Nothing)
  End Sub


  ''' <summary>
  ''' Rebuilds the format catalog's data: three default entries, then one merged entry per distinct
  ''' cell-style and text-style combination found in the report's cells and components. Keys are the
  ''' formats' ToString, so the SortedList orders entries by that string. It ends by redrawing the
  ''' grid.
  ''' </summary>
  Public Sub UpdateFormats()
    Try
      Dim iFormat As RDFormat

      Log.Push(Log.Level.Debug, "Update formats start", Nothing)

      ' Returns before the lists are replaced when styles are not initialised yet, so they stay
      ' empty; sgrdFormat_Resize relies on an empty default list meaning nothing to draw.
      If RDReportCommon.StylesNotInitialized Then
        Exit Sub
      End If


      ' *** Check and Default Formats

      mHashtableForMergedFormats = New SortedList
      ' Both lists are replaced with new objects on every run, so stale entries from a previous
      ' report cannot survive.
      mHashtableForDefaultFormats = New SortedList

      Dim lMergedFormatKeyByCellStyle As New SortedList
      ' Header
      Dim lDefaultFormat As RDFormat = New RDFormat(RDReportCommon.DefaultHeadCellStyle.Clone(False), RDReportCommon.DefaultHeadTextStyle.Clone)
      ' Each default entry is a pair of clones of the default cell and text styles, whose string
      ' is also its key; the live default styles are attached to it through AddFormat.
      lDefaultFormat.AddFormat(New RDFormat(RDReportCommon.DefaultHeadCellStyle, RDReportCommon.DefaultHeadTextStyle))
      ' If two default pairs render to the same string, only the first is kept. For example, if
      ' head and detail styles are identical, the detail pair is not added, and the detail cell
      ' style maps to the head entry's key in the lookup below.
      If Not mHashtableForDefaultFormats.ContainsKey(lDefaultFormat.ToString) Then
        mHashtableForDefaultFormats.Add(lDefaultFormat.ToString, lDefaultFormat)
      End If
      If Not mHashtableForMergedFormats.ContainsKey(lDefaultFormat.ToString) Then
        mHashtableForMergedFormats.Add(lDefaultFormat.ToString, lDefaultFormat)
      End If

      ' lMergedFormatKeyByCellStyle maps a cell style's string to the key of the merged format that first used
      ' it. This is how later cells with the same cell style find their entry.
      If Not lMergedFormatKeyByCellStyle.ContainsKey(RDReportCommon.DefaultHeadCellStyle.ToString) Then
        lMergedFormatKeyByCellStyle.Add(RDReportCommon.DefaultHeadCellStyle.ToString, lDefaultFormat.ToString)
      End If

      ' Detail
      lDefaultFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle.Clone(False), RDReportCommon.DefaultDetailTextStyle.Clone)
      lDefaultFormat.AddFormat(New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle))
      If Not mHashtableForDefaultFormats.ContainsKey(lDefaultFormat.ToString) Then
        mHashtableForDefaultFormats.Add(lDefaultFormat.ToString, lDefaultFormat)
      End If
      If Not mHashtableForMergedFormats.ContainsKey(lDefaultFormat.ToString) Then
        mHashtableForMergedFormats.Add(lDefaultFormat.ToString, lDefaultFormat)
      End If

      If Not lMergedFormatKeyByCellStyle.ContainsKey(RDReportCommon.DefaultDetailCellStyle.ToString) Then
        lMergedFormatKeyByCellStyle.Add(RDReportCommon.DefaultDetailCellStyle.ToString, lDefaultFormat.ToString)
      End If


      ' Result
      lDefaultFormat = New RDFormat(RDReportCommon.DefaultFootCellStyle.Clone(False), RDReportCommon.DefaultFootTextStyle.Clone)
      lDefaultFormat.AddFormat(New RDFormat(RDReportCommon.DefaultFootCellStyle, RDReportCommon.DefaultFootTextStyle))
      If Not mHashtableForDefaultFormats.ContainsKey(lDefaultFormat.ToString) Then
        mHashtableForDefaultFormats.Add(lDefaultFormat.ToString, lDefaultFormat)
      End If
      If Not mHashtableForMergedFormats.ContainsKey(lDefaultFormat.ToString) Then
        mHashtableForMergedFormats.Add(lDefaultFormat.ToString, lDefaultFormat)
      End If

      If Not lMergedFormatKeyByCellStyle.ContainsKey(RDReportCommon.DefaultFootCellStyle.ToString) Then
        lMergedFormatKeyByCellStyle.Add(RDReportCommon.DefaultFootCellStyle.ToString, lDefaultFormat.ToString)
      End If

      'raise event for TaskList to create the section node
      RaiseEvent UpdateTreesEvent()

      ' *** Check and Default Formats
      Dim lNewParentNode As New TreeNodeAdv
      lNewParentNode.Text = RDCommon.GetTextFromBW("030", "Defaults", "", "", "", "")
      RDReportCommon.SetNodeImage(lNewParentNode, 121, 0, 0)

      Dim lSectionChildNode As New TreeNodeAdv
      lSectionChildNode.Text = RDCommon.GetTextFromBW("031", "Custom", "", "", "", "") & " [ " & RDCommon.GetTextFromBW("451", "Cell Styles", "", "", "", "") & " ]"
      RDReportCommon.SetNodeImage(lSectionChildNode, 121, 0, 0)

      Dim lTextSectionChildNode As New TreeNodeAdv
      lTextSectionChildNode.Text = RDCommon.GetTextFromBW("031", "Custom", "", "", "", "") & " [ " & RDCommon.GetTextFromBW("452", "Text Styles", "", "", "", "") & " ]"
      RDReportCommon.SetNodeImage(lTextSectionChildNode, 121, 0, 0)

      Dim lTextResultSectionChildNode As New TreeNodeAdv
      lTextResultSectionChildNode.Text = RDCommon.GetTextFromBW("031", "Custom", "", "", "", "") & " [ " & RDCommon.GetTextFromBW("yyy", "Merged Styles", "", "", "", "") & " ]"
      RDReportCommon.SetNodeImage(lTextResultSectionChildNode, 121, 0, 0)


      ' Without a report only the three default entries exist, and the grid is drawn with those
      ' alone.
      If RDReportCommon.Report Is Nothing Then
        Log.Push(Log.Level.Debug, "Report is Empty -> Only Defaults", Nothing)
        UpdateFormatGrid()
        Exit Sub
      End If


      Dim lCell As RDCell
      Dim lRow As RDRow

      ' Every row of every block is scanned; a Nothing entry in the row collection is only
      ' reported.
      For Each lRow In RDReportCommon.Report.GetRows.Values
        If Not lRow Is Nothing Then

          For Each lCell In lRow.getCells.Values

            ' Default-Format of cell
            iFormat = lCell.ToolbarFormat(False)


            ' The cell's toolbar format supplies the cell style; its string is the key into
            ' lMergedFormatKeyByCellStyle.
            Dim lCellStyleKey As String = iFormat.CellStyle.ToString
            Dim lTextStyleKey As String
            ' Within one cell, keeps the cell's Guid from being added more than once by the
            ' existing-entry branch below.
            Dim lReportingCellAdded As Boolean = False
            Dim lNewFormat As RDFormat

            ' specific formats of cell to formats of its components

            Dim lHashValue1 As String
            ' A cell without components contributes its cell style with the cell's visible text
            ' style. If that cell style is already known, the cell is folded into the entry that
            ' first used it. For example, two empty cells with the same cell style X: the first
            ' creates entry K and maps X to K, the second only adds its Guid to K.
            If lCell.GetChildCollection.Count <= 0 Then

              lNewFormat = New RDFormat(iFormat.CellStyle.Clone(False), lCell.VisibleFormat.TextStyle.Clone)
              lHashValue1 = lNewFormat.ToString

              If lMergedFormatKeyByCellStyle.ContainsKey(lCellStyleKey) Then
                CType(mHashtableForMergedFormats.Item(lMergedFormatKeyByCellStyle.Item(lCellStyleKey)), RDFormat).AddFormat(New RDFormat(iFormat.CellStyle, Nothing))
                CType(mHashtableForMergedFormats.Item(lMergedFormatKeyByCellStyle.Item(lCellStyleKey)), RDFormat).AddElementGuid(lCell.Guid)
              Else
                ' No component holds text in this cell, so the new entry does not allow text style
                ' editing.
                lNewFormat.CanEditTextStyle = False
                lNewFormat.AddElementGuid(lCell.Guid)
                mHashtableForMergedFormats.Add(lHashValue1, lNewFormat)

                ' Cell-Style
                If Not lMergedFormatKeyByCellStyle.ContainsKey(lCellStyleKey) Then
                  lMergedFormatKeyByCellStyle.Add(lCellStyleKey, lHashValue1)
                End If
              End If

            Else
              ' !!!!!!!!!! Schleife über die einzelnen componten einer Zelle !!!!!!!!!!
              Dim lComponentCount As Integer
              Dim lComponent As Object
              Dim lComponentCollection As IRD_Elements = lCell.GetChildCollection

              ' The child collection is 1-based; each child that can be formatted adds a pairing
              ' of the cell's style with its own text style.
              For lComponentCount = 1 To lCell.GetChildCollection.Count
                lComponent = lCell.GetChildCollection.Item(lComponentCount)

                If TypeOf lComponent Is RDCellComponent Then
                  If CType(lComponent, RDCellComponent).CanFormat Then
                    Dim lHashValue2 As String

                    Dim lNewFormat1 As RDFormat
                    ' Text-Style
                    lNewFormat = CType(lComponent, RDCellComponent).ToolbarFormat(False)

                    ' Components without a text style or with a Nothing text style key add nothing
                    ' to the catalog.
                    If lNewFormat.HasTextStyle Then
                      lTextStyleKey = lNewFormat.TextStyle.ToString

                      If lTextStyleKey IsNot Nothing Then
                        ' The merged key combines clones of the cell's style and the component's
                        ' text style, so two components with equal styles in cells with equal cell
                        ' styles share one entry.
                        lNewFormat1 = New RDFormat(iFormat.CellStyle.Clone(False), lNewFormat.TextStyle.Clone)
                        lHashValue2 = lNewFormat1.ToString

                        If Not mHashtableForMergedFormats.ContainsKey(lHashValue2) Then
                          lNewFormat1.AddElementGuid(lCell.Guid)
                          lNewFormat1.AddElementGuid(CType(lComponent, RDCellComponent).Guid)
                          lNewFormat1.CanEditTextStyle = True
                          ' A new entry records both the cell and the component, allows text
                          ' editing, and registers the cell style if no entry has used it yet.
                          mHashtableForMergedFormats.Add(lHashValue2, lNewFormat1)

                          ' Cell-Style
                          If Not lMergedFormatKeyByCellStyle.ContainsKey(lCellStyleKey) Then
                            lMergedFormatKeyByCellStyle.Add(lCellStyleKey, lHashValue2)
                          End If
                        Else
                          ' DefaultFormat Acts like SpecificFormat admin time (start of report)
                          ' specific format if component collides with cell-style

                          CType(mHashtableForMergedFormats.Item(lHashValue2), RDFormat).AddFormat(New RDFormat(iFormat.CellStyle, lNewFormat.TextStyle))
                          ' An existing entry gets the live styles through AddFormat, the cell's
                          ' Guid at most once from this branch per cell, and each component's
                          ' Guid.
                          If lReportingCellAdded = False Then
                            CType(mHashtableForMergedFormats.Item(lHashValue2), RDFormat).AddElementGuid(lCell.Guid)
                            lReportingCellAdded = True
                          End If

                          CType(mHashtableForMergedFormats.Item(lHashValue2), RDFormat).AddElementGuid(CType(lComponent, RDCellComponent).Guid)
                          CType(mHashtableForMergedFormats.Item(lHashValue2), RDFormat).CanEditTextStyle = True

                        End If
                      End If

                    End If
                  End If
                Else
                  ' Every child of a cell is expected to be an RDCellComponent; anything else is
                  ' reported and skipped.
                  Log.Trace.Fail("not an option", "")
                End If
              Next
            End If

          Next
        Else
          Log.Debug.Fail("Row is, but nothing?", "")
        End If
      Next


      ' At Full trace level every merged entry is written to the log with its key.
      If Log.TraceLevel = Log.Level.Full Then
        Log.Push(Log.Level.Full, "### Formats List Start ###", Nothing)
        For Each lItem As DictionaryEntry In mHashtableForMergedFormats
          Log.Push(Log.Level.Debug, lItem.Key.ToString & " ## " & CType(lItem.Value, RDFormat).ToString, Nothing)
        Next
        Log.Push(Log.Level.Full, "### Formats List End ###", Nothing)
      End If

      Log.Push(Log.Level.Debug, "Formats grid start", Nothing)
      ' The grid is redrawn from the new lists; like every UpdateFormatGrid call, it does nothing
      ' while SuppressEvents is set.
      UpdateFormatGrid()
      Log.Push(Log.Level.Debug, "Update formats end + GC Start", Nothing)

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Updates the GridGontrol that contains the formats in the formats catalog
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub UpdateFormatGrid()
    ' Does nothing while SuppressEvents is set, so format catalog redraws during other
    ' programmatic updates are skipped.
    If RDCommon.SuppressEvents Then
      Exit Sub
    End If

    ' Row 1 holds the Defaults header; rows below follow the layout chosen by the expansion flags.
    Const lBttnRowStart As Integer = 1

    Dim lDisplayFormatDefaults As String
    Const lFormatIndent As Integer = 3
    Try

      sgrdFormat.SuspendLayout()
      sgrdFormat.BeginUpdate()
      ' The catalog cells shown so far leave their formats' events before the grid drops them; the
      ' cells rendered below take them again, so a format answers one cell, not each size it had.
      For lShownRow As Integer = 1 To sgrdFormat.RowCount
        Dim lShown As RDFormatCatalogCell = TryCast(sgrdFormat.Item(lShownRow, 4).Control, RDFormatCatalogCell)
        If lShown IsNot Nothing Then lShown.RemoveEventsFromFormat(lShown.Format)
      Next
      ' Cell data is cleared only after the old catalog cells have left their formats' events.
      sgrdFormat.Data.Clear()

      ' Covered ranges from the previous build are dropped, because the two header spans are added
      ' again below and the header rows may have moved.
      sgrdFormat.CoveredRanges.Clear()
      ' Forcing all(!!)  borders to be invisible is necessary since we want to define 
      ' the full design manually and we do not want automatic autoAdjustmnet to happen
      sgrdFormat.Model.Options.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.None

      sgrdFormat.ColCount = 4
      ' One row per merged entry plus two header rows; default entries are also in the merged
      ' list, so this fits both sections expanded. For example, 3 defaults and 2 specific formats
      ' give 7 rows: header, 3 defaults, header, 2 specific.
      sgrdFormat.RowCount = mHashtableForMergedFormats.Count + CInt(2)

      Dim lRowCount As Integer = sgrdFormat.RowCount
      Dim lRowHeightBttn As Integer
      lRowHeightBttn = CInt(32)

      '
      ' determine Row Heights
      '
      ' the first two rows for the section headers are optimized in height
      sgrdFormat.SetRowHeight(lBttnRowStart, 1, 18)

      ' The fixed offsets assume three default rows, the number UpdateFormats builds when their
      ' strings differ. Expanded: row 1 is 18 high, rows 2-4 are 32, row 5 (Specific header) is
      ' 18, the rest 32. Collapsed: rows 1 and 2 are headers of 18 and the rest 32.
      If pFormatDefaultsExpand Then
        sgrdFormat.SetRowHeight(lBttnRowStart + 1, lBttnRowStart + 3, lRowHeightBttn)
        sgrdFormat.SetRowHeight(lBttnRowStart + 4, lBttnRowStart + 4, 18)
        sgrdFormat.SetRowHeight(lBttnRowStart + 5, lRowCount, lRowHeightBttn)
      Else
        sgrdFormat.SetRowHeight(lBttnRowStart + 1, lBttnRowStart + 1, 18)
        sgrdFormat.SetRowHeight(lBttnRowStart + 2, lRowCount, lRowHeightBttn)
      End If

      ' Columns 1 to 3 are narrow spacer and button columns; column 4 holds the preview control
      ' and takes the remaining width. For example, GridBounds width 200 gives 200 - (2 + 18 + 7)
      ' = 173.
      sgrdFormat.ColWidths(1) = 2
      sgrdFormat.ColWidths(2) = 18

      sgrdFormat.ColWidths(3) = 7

      '
      ' Leerspalte entsprechend wählen
      '
      sgrdFormat.ColWidths(4) = sgrdFormat.GridBounds.Width - (sgrdFormat.ColWidths(1) + sgrdFormat.ColWidths(2) + sgrdFormat.ColWidths(3))

      Dim lRow As Integer = lBttnRowStart

      'Down/Right Button for Default Formats
      'Empty
      sgrdFormat.Item(lRow, 1).CellType = "Static"
      ' Header cells other than the button are disabled so only the button reacts to clicks.
      sgrdFormat.Item(lRow, 1).Enabled = False

      'Button
      sgrdFormat.Item(lRow, 2).CellType = "PushButton"
      Dim lGridMargins As GridMarginsInfo
      lGridMargins = sgrdFormat.Item(lRow, 2).BorderMargins
      ' Insets the push button by lFormatIndent on every side.
      lGridMargins.Top = lFormatIndent
      lGridMargins.Bottom = lFormatIndent
      lGridMargins.Right = lFormatIndent
      lGridMargins.Left = lFormatIndent
      lGridMargins = Nothing

      If pFormatDefaultsExpand Then
        ' The button shows "-" while the section is expanded and "+" while it is collapsed.
        lDisplayFormatDefaults = "-"
      Else
        lDisplayFormatDefaults = "+"
      End If
      sgrdFormat.Item(lRow, 2).Description = lDisplayFormatDefaults
      sgrdFormat.Item(lRow, 2).Font.Facename = "Symbol"
      sgrdFormat.Item(lRow, 2).Font.Size = 6
      ' sgrdFormat_CellButtonClicked matches this exact tag to toggle the defaults section.
      sgrdFormat.Item(lRow, 2).Tag = "Default"

      'Text
      sgrdFormat.Item(lRow, 3).CellType = "Static"
      sgrdFormat.Item(lRow, 3).Text = RDCommon.GetTextFromBW("030", "Defaults", "", "", "", "")
      sgrdFormat.Item(lRow, 3).Font.Bold = True

      ' The section title spans columns 3 and 4 so it is not cut off at the narrow column 3.
      sgrdFormat.CoveredRanges.Add(GridRangeInfo.Cells(lRow, 3, lRow, 4))

      sgrdFormat.Item(lRow, 3).Enabled = False

      If pFormatDefaultsExpand Then

        '
        ' Section Default Node
        '

        For Each lDefaultFormat As RDFormat In mHashtableForDefaultFormats.Values
          ' Each default format takes the next row; a failure is logged per row so one bad format
          ' does not stop the rest.
          lRow += +1

          Try
            Log.Debug.Assert(Not sgrdFormat.Item(lRow, 1) Is Nothing, "index out of rnage?!", "")
            ' Format itself is no coveredRangeInfo
            ' handle color of cell in formatcatalog
            sgrdFormat.Item(lRow, 1).CellType = "Static"
            sgrdFormat.Item(lRow, 1).Enabled = False

            sgrdFormat.Item(lRow, 2).CellType = "Static"
            sgrdFormat.Item(lRow, 2).Enabled = False

            sgrdFormat.Item(lRow, 3).CellType = "Static"
            sgrdFormat.Item(lRow, 3).Enabled = False

            ' save the format within the cell
            sgrdFormat.Item(lRow, 4).Tag = lDefaultFormat

            ' The format is kept in the cell's Tag, which the mouse handlers read to start drags
            ' and build menus, and is rendered as a hosted preview control.
            RenderFormatInGrid(lDefaultFormat, lRow, 4)
          Catch lExc As Exception
            Log.Debug.Exception(lExc, Nothing)
          End Try

        Next

      End If


      'Down/Right Button for Specific Formats...
      lRow += +1

      'Empty
      sgrdFormat.Item(lRow, 1).CellType = "Static"
      ' The Specific header follows directly after the last default row, or after row 1 when
      ' defaults are collapsed.
      sgrdFormat.Item(lRow, 1).Enabled = False

      'Button
      sgrdFormat.Item(lRow, 2).CellType = "PushButton"
      lGridMargins = sgrdFormat.Item(lRow, 2).BorderMargins
      lGridMargins.Top = lFormatIndent
      lGridMargins.Bottom = lFormatIndent
      lGridMargins.Right = lFormatIndent
      lGridMargins.Left = lFormatIndent
      lGridMargins = Nothing

      If pFormatSpecificExpand Then
        lDisplayFormatDefaults = "-"
      Else
        lDisplayFormatDefaults = "+"
      End If
      sgrdFormat.Item(lRow, 2).Description = lDisplayFormatDefaults
      sgrdFormat.Item(lRow, 2).Font.Facename = "Symbol"
      sgrdFormat.Item(lRow, 2).Font.Size = 6
      ' sgrdFormat_CellButtonClicked matches this exact tag to toggle the specific section.
      sgrdFormat.Item(lRow, 2).Tag = "Specific"

      'Text
      sgrdFormat.Item(lRow, 3).CellType = "Static"
      sgrdFormat.Item(lRow, 3).Text = RDCommon.GetTextFromBW("080", "Specific", "", "", "", "")
      sgrdFormat.Item(lRow, 3).Font.Bold = True

      sgrdFormat.CoveredRanges.Add(GridRangeInfo.Cells(lRow, 3, lRow, 4))

      sgrdFormat.Item(lRow, 3).Enabled = False

      If pFormatSpecificExpand Then
        '
        ' Section Specific Node
        '
        Dim lFormat As RDFormat
        For Each lFormat In mHashtableForMergedFormats.Values
          ' all default formats are not displayed here!
          If Not mHashtableForDefaultFormats.ContainsValue(lFormat) Then

            ' Only merged entries that are not default objects get a row here, one row each.
            lRow += 1
            Try
              ' Format itself is no coveredRangeInfo
              ' handle color of cell in formatcatalog

              sgrdFormat.Item(lRow, 1).CellType = "Static"
              sgrdFormat.Item(lRow, 1).Enabled = False


              sgrdFormat.Item(lRow, 2).CellType = "Static"
              sgrdFormat.Item(lRow, 2).Enabled = False


              sgrdFormat.Item(lRow, 3).CellType = "Static"
              sgrdFormat.Item(lRow, 3).Enabled = False

              sgrdFormat.Item(lRow, 4).Tag = lFormat

              RenderFormatInGrid(lFormat, lRow, 4)
            Catch lExc As Exception
              Log.Debug.Exception(lExc, Nothing)
            End Try


          End If
        Next

      End If
      sgrdFormat.EndUpdate()

      sgrdFormat.ResumeLayout()

    Catch lExc As Exception
      ' Exceptions raised while the control is being torn down are dropped. In unit-test mode the
      ' first exception is not reported and later ones are; the counter is never reset, so only
      ' one exception per run goes unreported.
      If Controller.RDControl.Disposing Then
        Exit Sub
      End If
      If Not Log.Trace.UnitTestsMode Then
        Log.Trace.Exception(lExc, Nothing)
      Else
        If mNumberOfExceptionsInUnitTestMode >= 1 Then
          Log.Trace.Exception(lExc, Nothing)
        End If
        mNumberOfExceptionsInUnitTestMode += 1
      End If
    End Try
  End Sub


  ''' <summary>
  ''' Puts a preview control for iFormat into a grid cell, reusing a cached control when the format
  ''' string and cell size match. The cache key is the format string plus "#" and the size, for
  ''' example a 173 by 32 cell gives "...#173x32". The cache is shared by all instances.
  ''' </summary>
  Private Sub RenderFormatInGrid(ByVal iFormat As RDFormat, ByVal iRow As Integer, ByVal iCol As Integer)
    Try
      Dim lWidth As Integer = sgrdFormat.ColWidths(iCol)
      Dim lHeight As Integer = sgrdFormat.RowHeights(iRow)
      Dim lKey As String = iFormat.ToString & "#" & CStr(lWidth) & "x" & CStr(lHeight)
      Dim lCell As RDFormatCatalogCell
      If pCatalogCellCache.ContainsKey(lKey) Then
        lCell = CType(pCatalogCellCache.Item(lKey), RDFormatCatalogCell)
        ' On a cache hit the control is resized to the cell; only the new-cell branch calls
        ' RenderContent, so the hit reuses what the cell drew for the same key.
        lCell.Width = lWidth
        lCell.Height = lHeight


        ' As in sgrdFormat_MouseDown, the format gets a temporary RDCell owner whose Guid is
        ' removed from RDReportCommon's element registry.
        Dim lDefaultElement As New RDCell
        RDReportCommon.Elements_Remove(lDefaultElement.Guid)
        iFormat.IsTemporary = True
        lDefaultElement.OwnFormat = iFormat
        iFormat.OwnerElement = lDefaultElement
        iFormat.OwnerElementCreatedManually = True

        ' The cached cell leaves its old format's events and takes the new format's, with its
        ' menu set on this window (as a new cell does below).
        lCell.RemoveEventsFromFormat(lCell.Format)
        lCell.Format = iFormat
        lCell.setContextMenu(True)
      Else
        Dim lDefaultElement As New RDCell
        RDReportCommon.Elements_Remove(lDefaultElement.Guid)
        iFormat.IsTemporary = True

        lDefaultElement.OwnFormat = iFormat
        iFormat.OwnerElement = lDefaultElement
        iFormat.OwnerElementCreatedManually = True

        ' A new preview control is set up for the catalog: draggable, highlighted on mouse over,
        ' with tooltip, restricted borders and padding, and text formatting allowed only when the
        ' format allows text style edits.
        lCell = New RDFormatCatalogCell
        lCell.DisplayString = ""


        lCell.DragAndDropEnabled = True
        lCell.Format = iFormat
        lCell.HighlightBreakLine = False
        lCell.HighlightOnMouseOver = True
        lCell.ShowFormatTypeArea = False
        lCell.ShowToolTip = True
        lCell.Name = "pnlPreview"
        lCell.Size = New System.Drawing.Size(lWidth, lHeight)
        lCell.TextFormatAllowed = iFormat.CanEditTextStyle
        lCell.RestrictBordersAndPadding = True
        lCell.RenderContent()
        lCell.setContextMenu(True)

        pCatalogCellCache.Add(lKey, lCell)
      End If

      ' Past 3000 entries the whole cache is cleared after a debug message; the control for this
      ' call is already held in lCell and is still placed in the grid.
      If pCatalogCellCache.Count > 3000 Then
        Log.Debug.Fail("Clearing Format Catalog Cache", "")
        pCatalogCellCache.Clear()
      End If
      ' The cell hosts the preview as a child control; CellType "Control" makes the grid show it
      ' instead of text.
      sgrdFormat.Item(iRow, iCol).Control = CType(lCell, System.Windows.Forms.Control)
      sgrdFormat.Item(iRow, iCol).CellType = "Control"

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try

  End Sub

#End Region

#Region "Properties Dialog"

  Public Sub UpdatePropertiesThreaded(ByVal lDeleg As RDThreadController.DelegUpdateProperties)
    ' Control.Invoke runs UpdateProperties on the UI thread and blocks the worker until it
    ' returns.
    Me.Invoke(lDeleg)

  End Sub

  Private Sub UpdateProperties()
    ' Threaded calls can arrive after disposal, and the property container must not be touched
    ' then.
    If Me.IsDisposed Then
      Exit Sub
    End If


    If mDoNotRenderProperties Then
      Exit Sub
    End If


    Log.Push(Log.Level.Debug, "Update Properties", Nothing)

    If Not mMainDocument.CurrentSelection Is Nothing Then

      RdPropertyContainer.SuspendLayout()
      Try
        ' A range clears the property container but still reports the range to the status bar; a
        ' multi-selection (RDSelection) only updates the status bar and leaves the container as it
        ' was; any other element is shown in the container.
        If Not TypeOf mMainDocument.CurrentSelection.RDElement Is RDRange Then
          If Not TypeOf mMainDocument.CurrentSelection.RDElement Is RDSelection Then
            RdPropertyContainer.Initialize(mMainDocument.CurrentSelection.RDElement)
            RaiseEvent StatusBarUpdateElement(mMainDocument.CurrentSelection.RDElement)
          Else
            RaiseEvent StatusBarUpdateElement(mMainDocument.CurrentSelection.RDElement)
          End If
        Else
          RdPropertyContainer.Initialize(Nothing)
          RaiseEvent StatusBarUpdateElement(mMainDocument.CurrentSelection.RDElement)
        End If

      Catch lExc As Exception
        ' If showing the element fails, the container is cleared instead, with a second catch in
        ' case clearing fails too.
        Log.Debug.Exception(lExc, "Update Failed -> Proceed Clear")
        Try
          RdPropertyContainer.Initialize(Nothing)
          RaiseEvent StatusBarUpdateElement(Nothing)
        Catch lExc2 As Exception
          Log.Debug.Exception(lExc2, "Clear Failed (2).")
        End Try
      End Try
    Else
      Try
        RdPropertyContainer.Initialize(Nothing)
        RaiseEvent StatusBarUpdateElement(Nothing)
      Catch lExc2 As Exception
        Log.Debug.Exception(lExc2, "Clear Failed (1).")
      End Try
    End If

    ' Resumed and refreshed on every path, after whichever branch ran above.
    RdPropertyContainer.ResumeLayout()
    RdPropertyContainer.Refresh()

  End Sub


#End Region

#Region "Update Functions for the Trees"
  Private Sub UpdateTrees()
    ' Only the field catalog is rebuilt; the report tree is rebuilt separately by
    ' UpdateReportModelTree.
    UpdateComponentsTree()
  End Sub

  ''' <summary>
  ''' Rebuilds the field catalog from RDReportCommon's query collection and common components. The
  ''' previously selected node is remembered and reselected afterwards, and the update is wrapped in
  ''' BeginUpdate and EndUpdate to avoid drawing each change.
  ''' </summary>
  Private Sub UpdateComponentsTree()
    Try

      Dim lComponent As RDCellComponent
      Dim lQuery As RDQuery
      Dim lNode, lFieldCatalogSelectedNode As TreeNodeAdv

      trvwFieldCatalog.BeginUpdate()

      lFieldCatalogSelectedNode = trvwFieldCatalog.SelectedNode

      ' Creates the root nodes on first use and empties the five refilled roots, leaving Report
      ' Fields as it was.
      FieldCatalogInit()


      '++++++++++++++++++++
      ' Add Query Fields
      '++++++++++++++++++++

      Dim lQueryCtr As Integer
      ' The query collection is 1-based; each query supplies four subtrees (fields, text elements,
      ' filters, variables) that go under the matching roots.
      For lQueryCtr = 1 To RDReportCommon.QueryCollection.Count
        lQuery = CType(RDReportCommon.QueryCollection.Item(lQueryCtr), RDQuery)

        lNode = lQuery.TreeNodeForBWFields
        mQueryFields.Nodes.Add(lNode)

        lNode = lQuery.TreeNodeForTextFields
        mTextElements.Nodes.Add(lNode)

        lNode = lQuery.TreeNodeForFilterElements
        mFilterElements.Nodes.Add(lNode)

        lNode = lQuery.TreeNodeForVariableElements
        mVariableElements.Nodes.Add(lNode)
      Next

      '++++++++++++++++++++
      ' Add Custom Fields
      '++++++++++++++++++++
      Dim lComponentNode As TreeNodeAdv
      For Each lComponent In RDReportCommon.CommonComponents.Values
        ' Create new node in every case
        lComponentNode = lComponent.GetTreenode.Clone
        ' Custom components get a clone of their node, so the node the component owns is not moved
        ' into this tree.
        RDReportCommon.SetNodeImage(lComponentNode, -1, 0, 0)
        Select Case lComponent.Type
          Case RDCellComponent.eComponentType.CustomText, _
            RDCellComponent.eComponentType.Image, _
            RDCellComponent.eComponentType.ExpanderImage, _
            RDCellComponent.eComponentType.BWChart
            mCustomFields.Nodes.Add(lComponentNode)
          ' Text elements are not expected among common components; one found there is logged as a
          ' warning and left out of the tree.
          Case RDCellComponent.eComponentType.TextElement
            ' TextElements are already in the report collection (execpt formulas)
            Log.Push(Log.Level.Warning, "Text Element in CustomComponents", Nothing)
          Case Else
            Log.Debug.Fail("Case Else", "")
        End Select

      Next

      ' Custom fields are sorted ascending by node text; query subtrees keep the order they were
      ' added in.
      mCustomFields.SortOrder = SortOrder.Ascending
      mCustomFields.SortType = TreeNodeAdvSortType.Text
      mCustomFields.Nodes.Sort()

      Try
        ' The remembered node may no longer be in the tree after the refill, so a failing
        ' assignment is swallowed.
        trvwFieldCatalog.SelectedNode = lFieldCatalogSelectedNode
      Catch lExc As Exception

      End Try
      trvwFieldCatalog.EndUpdate()

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  Private Sub FieldCatalogInit()
    ' The six roots are created expanded, in display order, and Report Fields is filled once with
    ' its two fixed entries.
    If Not mInitialized Then
      trvwFieldCatalog.Nodes.Clear()

      mCustomFields = New TreeNodeAdv(RDCommon.GetTextFromBW("096", "Custom Fields", "", "", "", ""))
      mCustomFields.Expanded = True
      RDReportCommon.SetNodeImage(mCustomFields, 429, 0, 0)
      trvwFieldCatalog.Nodes.Add(mCustomFields)

      mQueryFields = New TreeNodeAdv(RDCommon.GetTextFromBW("097", "Query Fields", "", "", "", ""))
      mQueryFields.Expanded = True
      RDReportCommon.SetNodeImage(mQueryFields, 436, 0, 0)
      trvwFieldCatalog.Nodes.Add(mQueryFields)

      mTextElements = New TreeNodeAdv(RDCommon.GetTextFromBW("098", "Text Elements", "", "", "", ""))
      mTextElements.Expanded = True
      RDReportCommon.SetNodeImage(mTextElements, 404, 0, 0)
      trvwFieldCatalog.Nodes.Add(mTextElements)

      mFilterElements = New TreeNodeAdv(RDCommon.GetTextFromBW("102", "Filters", "", "", "", ""))
      mFilterElements.Expanded = True
      RDReportCommon.SetNodeImage(mFilterElements, 188, 0, 0)
      trvwFieldCatalog.Nodes.Add(mFilterElements)

      mVariableElements = New TreeNodeAdv(RDCommon.GetTextFromBW("103", "Variables", "", "", "", ""))
      mVariableElements.Expanded = True
      RDReportCommon.SetNodeImage(mVariableElements, 317, 0, 0)
      trvwFieldCatalog.Nodes.Add(mVariableElements)

      mReportFields = New TreeNodeAdv(RDCommon.GetTextFromBW("104", "Report Fields", "", "", "", ""))
      mReportFields.Expanded = True
      RDReportCommon.SetNodeImage(mReportFields, 444, 0, 0)
      trvwFieldCatalog.Nodes.Add(mReportFields)
      AddReportFields(mReportFields)

      mInitialized = True
    End If

    ' Emptied on every call; mReportFields is left untouched, so its two entries persist.
    mCustomFields.Nodes.Clear()
    mQueryFields.Nodes.Clear()
    mTextElements.Nodes.Clear()
    mFilterElements.Nodes.Clear()
    mVariableElements.Nodes.Clear()


  End Sub

  ''' <summary>
  ''' Adds two report-field components, page number and total page count, as nodes under the given
  ''' parent.
  ''' </summary>
  Private Sub AddReportFields(ByVal iReportFieldsNode As TreeNodeAdv)
    Dim lNode As RDCellComponent = New RDCellComponent
    lNode.CreateReportField(RDCellComponent.eReportFieldType.PageNumber)
    iReportFieldsNode.Nodes.Add(lNode.GetTreenode)

    lNode = New RDCellComponent
    lNode.CreateReportField(RDCellComponent.eReportFieldType.TotalPageCount)
    iReportFieldsNode.Nodes.Add(lNode.GetTreenode)
  End Sub

  ''' <summary>
  ''' Rebuilds the report structure tree: page header first, then the report's blocks in collection
  ''' order, then the page footer.
  ''' </summary>
  Public Sub UpdateReportModelTree()
    If mController.Report Is Nothing Then
      Exit Sub
    End If

    ' node for Row-Patterns
    trvwReport.BeginUpdate()
    trvwReport.Nodes.Clear()

    ' The old tree menu and the page's context menu are rebuilt, since they may refer to elements
    ' of the previous structure.
    SetXPContextMenu(trvwReport, Nothing)
    MainDocument.mMainPage.CreateContextMenu()

    If Not RDReportCommon.PageHeader Is Nothing Then
      trvwReport.Nodes.Add(RDReportCommon.PageHeader.GetCorrespondingBlock.GetTreenode)
    End If
    Dim lBlock As RDBlock
    For Each lBlock In mController.Report.Blocks.Values
      Dim lDummy As String = lBlock.BlockType
      Select Case lDummy
        Case "dynamic"
          trvwReport.Nodes.Add(lBlock.GetTreenode)
        Case "static"
          ' Static blocks appear only when their section type is empty; HeaderFooter blocks are
          ' skipped because the page header and footer are added separately at the start and end.
          If lBlock.StaticBlockSection.Type = "" Then
            trvwReport.Nodes.Add(lBlock.GetTreenode)
          End If
        Case "HeaderFooter"
        Case Else
          Log.Debug.Fail("Case Else", "")
      End Select
    Next

    If Not RDReportCommon.PageFooter Is Nothing Then
      trvwReport.Nodes.Add(RDReportCommon.PageFooter.GetCorrespondingBlock.GetTreenode)
    End If

    trvwReport.EndUpdate()

    Dim lNode As TreeNodeAdv
    ' Node sizes are recalculated after EndUpdate, so they are measured in their final tree.
    For Each lNode In trvwReport.Nodes
      lNode.RecalculateAllDimensions()
    Next

  End Sub

  ''' <summary>
  ''' Selects the tree node for an element and sets the tree's context menu to that element's menu.
  ''' Nothing clears the tree's selection and menu.
  ''' </summary>
  Public Sub SelectNodeInReportTree(ByVal iInputElementNotCasted As IRD_Element)
    Try

      If iInputElementNotCasted Is Nothing Then
        trvwReport.SelectedNode = Nothing
        trvwReport.ContextMenu = Nothing
        Log.Push(Log.Level.Debug, "Selecting Element Nothing", Nothing)
        Exit Sub
      End If
      ' Routine selects a node in the tree by IRD_Element of
      ' type RDTask or RDOperation

      Dim lElement As IRD_Element = Nothing


      If TypeOf iInputElementNotCasted Is RDSelection Then
        Dim lSel As RDSelection = RDReportCommon.cRDSelection(iInputElementNotCasted)
        ' Single and range selections select the node of the element they wrap; a non-contiguous
        ' selection selects the block of its first child.
        Select Case lSel.Type
          Case RDSelection.myType.Singleonly
            SelectNodeInReportTree(lSel.RDElement)
            Exit Sub
          Case RDSelection.myType.Range
            SelectNodeInReportTree(lSel.RDElement)
            Exit Sub
          Case RDSelection.myType.NonContiguous
            If Not lSel.GetChildCollection.Item(1) Is Nothing Then
              lElement = lSel.GetChildCollection.Item(1).GetCorrespondingBlock
            Else
              Log.Debug.Fail("When is nothing?", "")
              SelectNodeInReportTree(Nothing)
              Exit Sub
            End If
          Case Else
            Log.Debug.Fail("not possible", "")
        End Select
      Else
        lElement = iInputElementNotCasted
      End If

      If lElement Is Nothing Then
        Log.Debug.Fail("how possible?", "")
        SelectNodeInReportTree(Nothing)
        Exit Sub
      End If

      ' Columns and ranges are shown through their block.
      If TypeOf lElement Is RDColumn Then
        lElement = lElement.GetCorrespondingBlock
      ElseIf TypeOf lElement Is RDRange Then
        lElement = lElement.GetCorrespondingBlock
      End If

      Log.Push(Log.Level.Debug, "Selecting Element " & RDReportCommon.cRDbElement(lElement).ToString, Nothing)

      Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
      ' SuppressEvents is set while SelectedNode is assigned in code, so the AfterSelect handler's
      ' NodeClickActionReportTree returns at once instead of starting another selection round.
      RDCommon.SuppressEvents = True

      trvwReport.SelectedNode = lElement.GetTreenode

      RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwReport, lElement.getContextMenu)

      ' Restore RDCommon.SuppressEvents
      RDCommon.SuppressEvents = lSuppressEvents

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

#End Region


  Public Sub EnableDockingOnControl(ByVal iControl As Control)
    ' Makes the control dockable and docks it on the right side of this control with size 200.
    DockingManager1.SetEnableDocking(iControl, True)


    DockingManager1.DockControl(iControl, Me, DockingStyle.Right, 200)
  End Sub

  ''' <summary>
  ''' ByRef lets this method set the caller's variable to Nothing after disposal. The control is
  ''' removed, undocked and hidden before it is disposed.
  ''' </summary>
  Public Sub RemoveControl(ByRef iControl As Control)
    Me.Controls.Remove(iControl)
    DockingManager1.SetEnableDocking(iControl, False)
    DockingManager1.SetDockVisibility(iControl, False)
    iControl.Hide()

    iControl.Dispose()
    iControl = Nothing
  End Sub

  ''' <summary>
  ''' Replacing the controller moves the Handles clauses to the new object but does not update
  ''' RDReportCommon.Controller or the new controller's RDControl link.
  ''' </summary>
  Public Property Controller() As RDController
    Get
      Return mController
    End Get
    Set(ByVal Value As RDController)
      mController = Value
    End Set
  End Property


#Region "Texts and Icons"

  Public Sub InitTextsAndIcons()
    ' Both trees draw their left and state images from RDCommon.GlobalImageList.
    trvwReport.LeftImageList = RDCommon.GlobalImageList
    trvwReport.StateImageList = RDCommon.GlobalImageList

    trvwFieldCatalog.LeftImageList = RDCommon.GlobalImageList
    trvwFieldCatalog.StateImageList = RDCommon.GlobalImageList
  End Sub
  Private Sub InitDockLabels()
    ' Captions of the four docked panels, fetched through RDCommon.GetTextFromBW.
    DockingManager1.SetDockLabel(Me.trvwReport, RDCommon.GetTextFromBW("281", "Report Structure", "", "", "", ""))
    DockingManager1.SetDockLabel(Me.trvwFieldCatalog, RDCommon.GetTextFromBW("282", "Field Catalog", "", "", "", ""))
    DockingManager1.SetDockLabel(Me.sgrdFormat, RDCommon.GetTextFromBW("284", "Format Catalog", "", "", "", ""))
    DockingManager1.SetDockLabel(Me.RdPropertyContainer, RDCommon.GetTextFromBW("283", "Properties", "", "", "", ""))
  End Sub

#End Region

#Region "Command Interface"

  Public Sub Init()
    ' Each delegate is assigned before its thread is initialised. Formats stay empty until
    ' initStyles has run, because UpdateFormats exits while StylesNotInitialized is set.
    ' The threads stay suspended until the main window has loaded (RDfMain_Load): before it has
    ' a handle, Invoke would run their updates on the worker threads beside the start's own work.
    RDThreadController.Instance.Suspend()
    RDThreadController.Instance.DelegForUpdateFormats = New RDThreadController.DelegUpdateFormats(AddressOf UpdateFormats)
    RDThreadController.Instance.InitFormatsThread()

    RDThreadController.Instance.DelegForUpdateProperties = New RDThreadController.DelegUpdateProperties(AddressOf UpdateProperties)
    RDThreadController.Instance.InitPropertiesThread()

    RDThreadController.Instance.DelegForOnElementChanged = New RDThreadController.DelegOnElementChanged(AddressOf OnElementChanged)
    RDThreadController.Instance.InitOnElementChangedThread()

    Controller.initThemes()
    Controller.initStyles()
    ' Needed for Selectors
    mMainDocument.MainPage.CreateContextMenu()
  End Sub


#Region "Invoked from Excel Add-In"

#Region "bexTool launched from Excel for insert into Report"


  Public Function InsertDPFromBExTool(ByVal iQueryName As String, ByVal iIsQueryView As Boolean) As Boolean
    ' Events are suppressed only while the query object is constructed; the section is then
    ' inserted with events on, and the controller's result is returned.
    RDCommon.SuppressEvents = True
    Dim iQuery As New RDQuery(iQueryName, "", iIsQueryView)
    RDCommon.SuppressEvents = False
    If iQuery Is Nothing Then
      Return False
    End If

    Return Controller.InsertSectionWithDataProvider(iQuery)
  End Function


#End Region
#End Region

  Public Sub startNewReport()
    ' After creating the report the host is told the current ruler unit, read from the vertical
    ' ruler.
    Controller.CreateReport(Nothing, True)
    RaiseEvent StatusBarUpdateUnit(Me.mMainDocument.ctlRulerVertical.ScaleMode)
  End Sub

  Public Sub loadReport(ByVal iReportName As String)
    Controller.LoadReport(iReportName)
  End Sub

  Public Sub loadReport()
    Controller.LoadReport()
  End Sub

  Public Sub loadReportFromFile(ByVal iFileName As String)
    ' The same name is passed as both arguments, once as the file path and once as the second
    ' name.
    Controller.Deserialize_Report(iFileName, iFileName)
  End Sub

  Public Sub UpdateQueryFields()
    ' Delegates to the controller with Nothing as its argument.
    Controller.UpdateStaticQueryFields(Nothing)
  End Sub


#Region "Save"


  Public Sub SaveToBackend(ByVal iSaveAs As Boolean)
    ' Report properties are shown first. The backend save is skipped offline, and in debug mode an
    ' offline copy is also written, so both saves can happen in one call.
    RDReportCommon.DisplayReportProperties()
    If Not RDCommon.Offline Then
      Controller.SaveToBackend(iSaveAs)
    End If
    If RDCommon.DebugMode Then
      Controller.SaveReportOffline()
    End If


  End Sub

  Public Sub SaveToFile()
    RDReportCommon.DisplayReportProperties()
    ' Report properties are shown first, as in SaveToBackend, before the controller writes the
    ' file.
    Controller.SaveToFile()
  End Sub

#End Region


  Public Sub StartTrace()
    Controller.StartTrace()
  End Sub

  Public Sub StopTrace()
    Controller.StopTrace()
  End Sub

  Public Sub RunTrace()
    Controller.RunTrace()
  End Sub

  Public Sub DeleteReport()
    Controller.DeleteReport()
  End Sub

  ''' <summary>
  ''' Counter appended to the execute URL as DUMMY, so two executions send different query strings
  ''' until it wraps back to 0 after exceeding 100000000. Shared by all instances.
  ''' </summary>
  Private Shared mSharedDummyValue As Integer = 0
  ''' <summary>
  ''' Saves and then opens the report in a browser. Cancel aborts. No opens the last saved version,
  ''' unless the report has never been saved, which shows an error. Yes opens it after saving. The
  ''' counter advances only when the method reaches its end.
  ''' </summary>
  Public Sub Execute()
    Dim lValue As MsgBoxResult = Controller.SaveReport()
    If lValue = MsgBoxResult.Cancel Then
      Exit Sub
    End If

    If lValue = MsgBoxResult.No Then
      If Controller.Report.IsNew Then
        Message.Error(RDCommon.GetTextFromBW("209", "Execute", "", "", "", ""), RDCommon.GetTextFromBW("934", "Report cannot be executed because it has not yet been saved.", "", "", "", ""))
        Exit Sub
      Else
        Dim lInt As Integer = 0
        Dim lStr As String = ""
        Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
        BExURLServices.LaunchObjectInBrowser(BExObjectType.ReportDesigner, Controller.Report.TechName, "VARIABLE_SCREEN=X&DUMMY=" & mSharedDummyValue, lInt, lStr, lMsg)
      End If
    ElseIf lValue = MsgBoxResult.Yes Then
      Dim lInt As Integer = 0
      Dim lStr As String = ""
      Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
      BExURLServices.LaunchObjectInBrowser(BExObjectType.ReportDesigner, Controller.Report.TechName, "VARIABLE_SCREEN=X&DUMMY=" & mSharedDummyValue, lInt, lStr, lMsg)
    Else
      Log.Debug.Fail("not possible", "")
    End If

    mSharedDummyValue += 1
    If mSharedDummyValue > 100000000 Then
      mSharedDummyValue = 0
    End If

  End Sub


  Public Sub DeSerialize(ByVal iFilename As String, Optional ByVal iFromBackend As Boolean = False)
    ' Files from the temp folder are read from RDCommon.TempPath plus the name, with failures
    ' logged; backend files are read by their given path and failures propagate to the caller.
    If iFromBackend = False Then
      Try
        Controller.Deserialize_Report(RDCommon.TempPath & iFilename, iFilename)
      Catch lExc As Exception
        Log.Debug.Exception(lExc, Nothing)
      End Try
    Else
      Controller.Deserialize_Report(iFilename, iFilename)
    End If

  End Sub


#Region "ReusableElements"

  Public Sub SaveReusableElementToBackend(ByVal iElement As RDbElement)
  End Sub

  Public Sub OpenReusableElementFromBackend(ByVal iElement As RDbElement)
  End Sub

#End Region

  ''' <summary>
  ''' Shows the page setup dialog with the report's current unit. On OK the chosen unit is stored on
  ''' the report and applied to the ruler, with points shown as twips; on Cancel nothing changes.
  ''' The dialog is disposed on both paths.
  ''' </summary>
  Public Sub ShowPageSetup()
    Dim lForm As New RDfPageSetup
    lForm.InitDlg(RDReportCommon.Report.PageSetup)
    Select Case RDReportCommon.Report.DesignUnit
      Case RDReportCommon.eUnit.inch
        lForm.CurrentUnit = RDReportCommon.eUnit.inch
      Case RDReportCommon.eUnit.cm
        lForm.CurrentUnit = RDReportCommon.eUnit.cm
      Case RDReportCommon.eUnit.pixel
        lForm.CurrentUnit = RDReportCommon.eUnit.pixel
      Case RDReportCommon.eUnit.points
        lForm.CurrentUnit = RDReportCommon.eUnit.points
      Case Else
        Log.Trace.Fail("not supported", "")
    End Select

    Dim lResult As System.Windows.Forms.DialogResult = lForm.ShowDialog(Me)

    If lResult = System.Windows.Forms.DialogResult.OK Then
      Dim lUnit As RDRulerControl.enumScaleMode
      Select Case lForm.CurrentUnit
        Case RDReportCommon.eUnit.inch
          lUnit = RDRulerControl.enumScaleMode.inch
          RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.inch
        Case RDReportCommon.eUnit.cm
          lUnit = RDRulerControl.enumScaleMode.cm
          RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.cm
        Case RDReportCommon.eUnit.pixel
          lUnit = RDRulerControl.enumScaleMode.pixel
          RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.pixel
        Case RDReportCommon.eUnit.points
          lUnit = RDRulerControl.enumScaleMode.twips
          RDReportCommon.Report.DesignUnit = RDReportCommon.eUnit.points
        Case Else
          Log.Trace.Fail("not supported", "")
      End Select
      mMainDocument.RulerUnit = lUnit

    End If

    lForm.Dispose()
  End Sub

  Public Sub EditDescription()
    ' The selection is cleared and the property container is initialised with Nothing before being
    ' made visible and focused in its dock.
    RDReportCommon_ClearSelection()
    RdPropertyContainer.Initialize(Nothing)
    SetWindowVisibility(RDCommon.eToggleVisibility.PropertyDlg, True)
    DockingManager1.ActivateControl(RdPropertyContainer)
  End Sub
#Region "Menu Objects Report"
#Region "Edit_Objects"

  Public Sub Cut()
    If Me.mMainDocument.CurrentSelection Is Nothing Then Exit Sub

    ' A selection already wrapping an RDSelection is stored as it is; a single element is wrapped
    ' in a new RDSelection. True marks the entry as cut mode.
    If TypeOf Me.mMainDocument.CurrentSelection.RDElement Is RDSelection Then
      RDClipBoard.SetClipBoardEntry(CType(mMainDocument.CurrentSelection.RDElement, RDbElement), True)
    Else
      RDClipBoard.SetClipBoardEntry(New RDSelection(mMainDocument.CurrentSelection.RDElement), True)
    End If
  End Sub

  Public Sub Copy()
    If Me.mMainDocument.CurrentSelection Is Nothing Then Exit Sub

    If TypeOf Me.mMainDocument.CurrentSelection.RDElement Is RDSelection Then
      ' Same as Cut, but False stores the entry in copy mode.
      RDClipBoard.SetClipBoardEntry(CType(mMainDocument.CurrentSelection.RDElement, RDbElement), False)
    Else
      RDClipBoard.SetClipBoardEntry(New RDSelection(mMainDocument.CurrentSelection.RDElement), False)
    End If

  End Sub

  Public Sub Paste()
    If mMainDocument.CurrentSelection Is Nothing Then
      Exit Sub
    End If

    ' Pastes the clipboard entry into the current selection in its stored cut or copy mode; the
    ' final False is the only difference from PasteContents.
    mMainDocument.CurrentSelection.Paste(RDClipBoard.StoredSelection, RDClipBoard.IsCutMode, False)
  End Sub

  Public Sub PasteContents()
    If mMainDocument.CurrentSelection Is Nothing Then
      Exit Sub
    End If

    ' Same as Paste, with True as the final argument.
    mMainDocument.CurrentSelection.Paste(RDClipBoard.StoredSelection, RDClipBoard.IsCutMode, True)
  End Sub


  ''' <summary>
  ''' Deletes the selected element through its parent. An element without a parent is either a
  ''' range, deleted as rows or columns, or reported as not deletable in the status line.
  ''' </summary>
  Public Sub DeleteElement()

    If Me.mMainDocument.CurrentSelection Is Nothing Then Exit Sub

    Dim lElement As IRD_Element = CType(mMainDocument.CurrentSelection.RDElement, RDbElement)
    If lElement Is Nothing Then
      Exit Sub
    End If

    ' The name is read before deletion so the status message can still show it afterwards; "&1" in
    ' the message text is replaced with it.
    Dim lName As String = lElement.DisplayString
    Dim lParent As IRD_Element = lElement.Parent

    If lParent Is Nothing Then
      If TypeOf (lElement) Is RDRange Then

        MainDocument.CurrentSelection.ContextMenuDeleteSelectedRowsOrColumns_Event(lElement, Nothing)
      Else
        RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("659", "Element '&1' could not be deleted.", lName, "", "", ""), 1)
      End If
    Else

      CType(lParent, RDbElement).DeleteChild(lElement)

      ' After a successful delete, selection and property container are cleared so nothing refers
      ' to the removed element.
      mMainDocument.CurrentSelection = Nothing
      RDReportCommon.OnClearSelection()
      RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("656", "Element '&1' has been deleted.", lName, "", "", ""), 1)

    End If
  End Sub

  ''' <summary>
  ''' Deletes the block of the current selection and, when it has one, the block's query. The block
  ''' is selected in the grid and the tree first, so the user sees what the question refers to.
  ''' </summary>
  Public Sub DeleteSection(ByVal iAskForDelete As Boolean)

    If mMainDocument.CurrentSelection Is Nothing Then Return

    Try

      Dim lCorrespondingBlock As RDBlock = mMainDocument.CurrentSelection.GetCorrespondingBlock

      If lCorrespondingBlock Is Nothing Then
        Exit Sub
      End If


      mMainDocument.MainPage.SelectElement(lCorrespondingBlock)
      Try
        trvwReport.SelectedNode = lCorrespondingBlock.GetTreenode
        RDReportCommon.Controller.RDControl.SetXPContextMenu(trvwReport, lCorrespondingBlock.getContextMenu)
      Catch lExc As Exception
        Log.Debug.Exception(lExc, Nothing)
      End Try

      Dim lQuery As RDQuery
      lQuery = Nothing

      lQuery = lCorrespondingBlock.Query

      Dim lMsgResult As MsgBoxResult = MsgBoxResult.No
      Dim lInfoCommentString As String = ""
      Dim lMainCommentString As String = RDCommon.GetTextFromBW("605", "Do you want to delete current section?", "", "", "", "")


      ' The query warning is appended to the question, or shown on its own when no question is
      ' asked.
      If Not lQuery Is Nothing Then
        lInfoCommentString = RDCommon.GetTextFromBW("606", "The Query '&1' will be also deleted if not in use in other sections.", lQuery.QueryName, "", "", "")
        lMainCommentString += " " & lInfoCommentString
      End If
      ' Without asking, the method proceeds as if the user had answered Yes.
      If iAskForDelete Then
        lMsgResult = Message.QuestionYesNo(RDCommon.GetTextFromBW("090", "Delete Report Section", "", "", "", ""), lMainCommentString)
      Else
        If Not lQuery Is Nothing Then
          Message.Info("", lInfoCommentString)
        End If
        lMsgResult = MsgBoxResult.Yes
      End If

      If lMsgResult = MsgBoxResult.Yes Then
        Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
        ' Events are suppressed during the deletion; after the flag is restored, one
        ' UpdateEverything request redraws everything once.
        RDCommon.SuppressEvents = True
        Controller.Report.DeleteBlock(lCorrespondingBlock)
        If Not lQuery Is Nothing Then
          lQuery.DeleteFromCollection(1)
        End If

        RDCommon.SuppressEvents = lSuppressEvents

        mMainDocument.CurrentSelection = Nothing
        RDReportCommon.OnClearSelection()
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.UpdateEverything, Nothing, Nothing)
        ' The block's name is passed as the message parameter.
        RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("657", "Section has been deleted", lCorrespondingBlock.Name, "", "", ""), 1)
      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Gives every cell in every block the width of the cell at the same position in the reference
  ''' row: the first row of the selection's block, or of the first block when nothing is selected.
  ''' For example, a reference row with widths 40 and 60 sets every first cell to 40 and every
  ''' second cell to 60; third cells are unchanged.
  ''' </summary>
  Public Sub AlignColumns()

    Dim lCorrBlock As RDBlock
    If mMainDocument.CurrentSelection Is Nothing Then
      lCorrBlock = RDReportCommon.cRDBlock(mController.Report.Blocks(1))
    Else
      lCorrBlock = mMainDocument.CurrentSelection.GetCorrespondingBlock
    End If


    For Each lCell1 As RDCell In RDReportCommon.cRDRow(lCorrBlock.GetRows(1)).getCells.Values
      For Each lBlock As RDBlock In mController.Report.Blocks.Values
        For Each lRow As RDRow In lBlock.GetRows.Values
          For Each lCell2 As RDCell In lRow.getCells.Values
            If lCell2.PositionInCollection = lCell1.PositionInCollection Then
              lCell2.Width = lCell1.Width
            End If
          Next
        Next
      Next
    Next
    ' Only the grid is redrawn; formats and trees are not refreshed by this request.
    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, Nothing, Nothing)
  End Sub
  Public Sub InsertIntoCell(ByVal iComponent As RDCellComponent.eComponentType)
    If Not mMainDocument.CurrentSelection Is Nothing Then
      ' Inserts only when the selection allows inserting and is a single cell; other selections
      ' are ignored.
      If mMainDocument.CurrentSelection.CanInsert Then
        If TypeOf mMainDocument.CurrentSelection.RDElement Is RDCell Then
          Dim lCell As RDCell = RDReportCommon.cRDCell(mMainDocument.CurrentSelection.RDElement)

          Select Case iComponent
            Case RDCellComponent.eComponentType.CustomText
              lCell.InsertTextField()
            Case RDCellComponent.eComponentType.BWChart
              lCell.InsertChart()
            Case RDCellComponent.eComponentType.Image
              lCell.InsertImageField()
            Case RDCellComponent.eComponentType.ExpanderImage
              Log.Debug.Fail("supported?", "")
            Case Else
              Log.Debug.Fail("Case Else", "")
          End Select

        End If

      End If
    End If
  End Sub
#End Region

  Public Sub InsertSection(ByVal iSection As String)
    ' The selection is cleared first so the new section starts without a stale selection.
    mMainDocument.CurrentSelection = Nothing

    Dim lInserted As Boolean = False

    Select Case iSection
      Case "dynamic"           ' Insert Section with DataProvider
        ' The controller's result decides whether the success message is shown; the static, header
        ' and footer cases always count as inserted.
        lInserted = Controller.InsertSectionWithDataProvider(Nothing)

      Case "static"            ' Insert Section without DataProvider
        Controller.Report.InsertStaticBlock(Nothing, Nothing)
        lInserted = True

      Case "PageHeader"            ' Insert Section without DataProvider
        Controller.Report.InsertHeaderFooter(RDCommon.eHeaderFooterType.PageHeader)
        lInserted = True
      Case "PageFooter"            ' Insert Section without DataProvider
        Controller.Report.InsertHeaderFooter(RDCommon.eHeaderFooterType.PageFooter)
        lInserted = True
      Case Else
        Log.Debug.Fail("Case Else", "")
    End Select

    If lInserted Then
      RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("658", "New section has been inserted", "", "", "", ""), 1)
    End If
  End Sub


  Public Function InsertDataProviderForChart() As RDQuery
    Dim lQuery As RDQuery

    ' Insert Data Provider for chart into an appropriate new block
    lQuery = Controller.InsertDataProviderWithoutSection(Nothing)

    If Not lQuery Is Nothing Then
      RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("935", "New Data Provider has been inserted", "", "", "", ""), 1)
    End If

    Return lQuery
  End Function

  ''' <summary>
  ''' Shows or hides a docked panel or a design-surface feature; for the ruler the flag is also
  ''' stored in RDCommon.RulerVisible and the rulers are resized.
  ''' </summary>
  Public Sub SetWindowVisibility(ByVal iWindow As RDCommon.eToggleVisibility, ByVal iState As Boolean)
    Select Case iWindow
      Case RDCommon.eToggleVisibility.ReportStructure
        DockingManager1.SetDockVisibility(trvwReport, iState)
      Case RDCommon.eToggleVisibility.FieldCatalog
        DockingManager1.SetDockVisibility(trvwFieldCatalog, iState)
      Case RDCommon.eToggleVisibility.PropertyDlg
        DockingManager1.SetDockVisibility(RdPropertyContainer, iState)
      Case RDCommon.eToggleVisibility.FormatCatalog
        DockingManager1.SetDockVisibility(sgrdFormat, iState)
      Case RDCommon.eToggleVisibility.GroupLevel
        mMainDocument.ShowGroupLevel(iState)
      Case RDCommon.eToggleVisibility.Ruler
        RDCommon.RulerVisible = iState
        mMainDocument.pnlHorizRuler.Visible = iState
        mMainDocument.pnlVertRuler.Visible = iState
        'certain method for redimensioning ruler control
        mMainDocument.AdjustRulers()

      Case Else
        Log.Debug.Fail("Case Else", "")
    End Select
  End Sub

  Private Sub StartQueryDesigner(ByVal iQueryName As String, Optional ByVal iGenUniId As String = "")
    ' The tool is looked up relative to the folder of the executing assembly; when none is found
    ' an error is shown and nothing else happens.
    Dim lFolder As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)

    Dim lBExQueryDesigner As BExTools.IQueryDesigner = BExTools.QueryDesigner(lFolder)
    If lBExQueryDesigner Is Nothing Then
      Message.Error("", RDCommon.GetTextFromBW("602", "BEX Query Designer is not installed.", "", "", "", ""))
      Exit Sub
    End If

    Try
      ' The tool name for assertion popups is changed while the other tool runs and changed back
      ' afterwards; the reset follows the try block, so it runs after a failed run too.
      BExMsg.BExAssertMessagePopup.ChangeToolName("BEx Query Designer")
      lBExQueryDesigner.QueryName = iQueryName
      lBExQueryDesigner.Run()
    Catch lExc As System.Exception
      Log.Trace.Exception(lExc, "Exception occured in Bex Query Designer")
    End Try

    BExMsg.BExAssertMessagePopup.ChangeToolName("BEx Report Designer")

  End Sub

  ''' <summary>
  ''' Launches an external tool for the report. The query comes from the selection's block, or
  ''' failing that from the first dynamic block that has one. Broadcaster, OpenSave and ExportPDF
  ''' first ask to save, following the same Cancel, No and Yes rules as Execute.
  ''' </summary>
  Public Sub LaunchTool(ByVal iTool As RDCommon.eBExTool, Optional ByVal iFlag As Boolean = False)
    Dim lQueryName As String = ""
    Dim lQueryIsView As Boolean = False

    Dim lInt1 As Integer = 0
    Dim lStr1 As String = ""
    Dim lMsg1 As BICS_PROV_T_MESSAGE = Nothing
    Dim lMsgs1 As BExMsg.BExMessages = Nothing
    Dim lEx As Exception = Nothing

    If Not mMainDocument.CurrentSelection Is Nothing Then
      If Not mMainDocument.CurrentSelection.GetCorrespondingBlock Is Nothing Then
        If Not mMainDocument.CurrentSelection.GetCorrespondingBlock.Query Is Nothing Then
          lQueryName = mMainDocument.CurrentSelection.GetCorrespondingBlock.Query.QueryName
          lQueryIsView = mMainDocument.CurrentSelection.GetCorrespondingBlock.Query.IsQueryView
        End If
      End If
    End If

    ' To prepare the QueryDesigner command, query needs to be present (vielleicht in Zukunft aendern)
    If lQueryName = "" Then
      ' Fallback when the selection gives no query: dynamic blocks are scanned in 1-based order
      ' and the first query found is used.
      Dim lBlocks As RDBlocks = RDReportCommon.Report.getDynamicBlocks
      If lBlocks.Count > 0 Then
        For lIdx As Integer = 1 To lBlocks.Count
          If Not (RDReportCommon.cRDBlock(lBlocks(lIdx)).Query Is Nothing) Then
            lQueryName = RDReportCommon.cRDBlock(lBlocks.Item(lIdx)).Query.QueryName
            lQueryIsView = RDReportCommon.cRDBlock(lBlocks(lIdx)).Query.IsQueryView
            Exit For
          End If
        Next
      End If
    End If

    ' ============================================================================
    ' POSSIBLE OUTSIDE CALLS !!!!
    ' ============================================================================
    Select Case iTool
      Case RDCommon.eBExTool.QueryDesigner
        ' A query view, or no query at all, starts the QueryDesigner tool with an empty query
        ' name.
        If Not lQueryName = "" Then
          If lQueryIsView = False Then
            StartQueryDesigner(lQueryName, "")
          Else
            ' Insert command without query name (empty InfoObject selection dialog)
            StartQueryDesigner("", "")
          End If
        Else
          ' Insert command without query name (empty InfoObject selection dialog)
          StartQueryDesigner("", "")
        End If


      Case RDCommon.eBExTool.WebAnalyzer

        ' Query views are opened with BExObjectType.View and plain queries with
        ' BExObjectType.Query; with no query name an empty Query object is opened.
        If Not lQueryName = "" Then
          If lQueryIsView = False Then
            Dim lInt As Integer = 0
            Dim lStr As String = ""
            Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
            BExURLServices.LaunchObjectInBrowser(BExObjectType.Query, lQueryName, "", lInt, lStr, lMsg)
          Else
            Dim lInt As Integer = 0
            Dim lStr As String = ""
            Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
            BExURLServices.LaunchObjectInBrowser(BExObjectType.View, lQueryName, "", lInt, lStr, lMsg)
          End If
        Else
          Dim lInt As Integer = 0
          Dim lStr As String = ""
          Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
          BExURLServices.LaunchObjectInBrowser(BExObjectType.Query, "", "", lInt, lStr, lMsg)
        End If

      Case RDCommon.eBExTool.Broadcaster
        Dim lValue As MsgBoxResult = Controller.SaveReport()
        If lValue = MsgBoxResult.Cancel Then
          Exit Sub
        End If

        If lValue = MsgBoxResult.No Then
          If Controller.Report.IsNew Then
            Message.Error(RDCommon.GetTextFromBW("212", "Publish", "", "", "", ""), RDCommon.GetTextFromBW("772", "Report cannot be published because it has not yet been saved.", "", "", "", ""))
            Exit Sub
          Else
            ' iFlag True adds the wizard start and PCD_EXPORT distribution parameters to the
            ' launch; False launches with no extra parameters.
            If iFlag = True Then
              BExURLServices.LaunchBroadcasterForObjectInBrowser(BExObjectType.ReportDesigner, _
                                  Controller.Report.TechName, "START_WIZARD=X&DISTRIBUTION_TYPE=PCD_EXPORT", lInt1, lStr1, lMsg1, lEx)
            Else
              BExURLServices.LaunchBroadcasterForObjectInBrowser(BExObjectType.ReportDesigner, _
                                    Controller.Report.TechName, "", lInt1, lStr1, lMsg1, lEx)
            End If
          End If
        ElseIf lValue = MsgBoxResult.Yes Then
          If iFlag = True Then
            BExURLServices.LaunchBroadcasterForObjectInBrowser(BExObjectType.ReportDesigner, _
                                Controller.Report.TechName, "START_WIZARD=X&DISTRIBUTION_TYPE=PCD_EXPORT", lInt1, lStr1, lMsg1, lEx)
          Else
            BExURLServices.LaunchBroadcasterForObjectInBrowser(BExObjectType.ReportDesigner, _
                                  Controller.Report.TechName, "", lInt1, lStr1, lMsg1, lEx)
          End If
        Else
          Log.Debug.Fail("not possible", "")
        End If

      Case RDCommon.eBExTool.OpenSave
        Dim lValue As MsgBoxResult = Controller.SaveReport()
        If lValue = MsgBoxResult.Cancel Then
          Exit Sub
        End If

        If lValue = MsgBoxResult.No Then
          If Controller.Report.IsNew Then
            Message.Error(RDCommon.GetTextFromBW("212", "Publish", "", "", "", ""), RDCommon.GetTextFromBW("772", "Report cannot be published because it has not yet been saved.", "", "", "", ""))
            Exit Sub
          Else
            Dim lServicesAPI As com.sap.bi.et.BExOpenSaveServices.IOSServicesProvider
            lServicesAPI = com.sap.bi.et.BExOpenSaveServices.OSServicesFactory.GetOpenSaveServicesProvider(OSDataProvType.BER_ADAPTER)
            ' Creates a reference to the saved report in the personal folder view, with no owner
            ' form.
            lServicesAPI.CreateObjectRefInFolder(BExObjectType.ReportDesigner, Controller.Report.TechName, Controller.Report.Description, OSFolderView.PERSONAL, CType(Nothing, System.Windows.Forms.Form), RDReportCommon.BExRD, lMsgs1)
          End If
        ElseIf lValue = MsgBoxResult.Yes Then
          Dim lServicesAPI As com.sap.bi.et.BExOpenSaveServices.IOSServicesProvider
          lServicesAPI = com.sap.bi.et.BExOpenSaveServices.OSServicesFactory.GetOpenSaveServicesProvider(OSDataProvType.BER_ADAPTER)
          lServicesAPI.CreateObjectRefInFolder(BExObjectType.ReportDesigner, Controller.Report.TechName, Controller.Report.Description, OSFolderView.PERSONAL, CType(Nothing, System.Windows.Forms.Form), RDReportCommon.BExRD, lMsgs1)
        Else
          Log.Debug.Fail("not possible", "")
        End If

      Case RDCommon.eBExTool.ExportPDF
        Dim lTemplateName As String = "BI_COMMAND_1-BI_COMMAND_TYPE=EXPORT&BI_COMMAND_1-SHOW_EXPORT_DIALOG=&BI_COMMAND_1-SHOW_INLINE=X&BI_COMMAND_1-ITEM_REF_LIST-ITEM_REF_1=REPORT_ITEM_1"

        ' The export command string gets a landscape orientation parameter only when the page is
        ' landscape; portrait sends none.
        If Controller.Report.PageSetup.PageOrientation = RDReportCommon.eOrientation.Landscape Then
          lTemplateName = lTemplateName & "&BI_COMMAND_1-PAPER_ORIENTATION=LANDSCAPE"
        End If

        Dim lValue As MsgBoxResult = Controller.SaveReport()
        If lValue = MsgBoxResult.Cancel Then
          Exit Sub
        ElseIf lValue = MsgBoxResult.No Then
          If Controller.Report.IsNew Then
            Message.Error(RDCommon.GetTextFromBW("212", "Publish", "", "", "", ""), RDCommon.GetTextFromBW("772", "Report cannot be published because it has not yet been saved.", "", "", "", ""))
            Exit Sub
          Else
            Dim lInt As Integer = 0
            Dim lStr As String = ""
            Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
            BExURLServices.LaunchObjectInBrowser(BExObjectType.ReportDesigner, Controller.Report.TechName, lTemplateName, lInt, lStr, lMsg)
          End If
        ElseIf lValue = MsgBoxResult.Yes Then
          Dim lInt As Integer = 0
          Dim lStr As String = ""
          Dim lMsg As BICS_PROV_T_MESSAGE = Nothing
          BExURLServices.LaunchObjectInBrowser(BExObjectType.ReportDesigner, Controller.Report.TechName, lTemplateName, lInt, lStr, lMsg)
        Else
          Log.Debug.Fail("not possible", "")
        End If

      Case Else
        Log.Debug.Fail("Case Else", "")
    End Select
    ' ============================================================================
    ' END of POSSIBLE OUTSIDE CALLS !!!!
    ' ============================================================================
  End Sub
#End Region

  Public Sub ShowOptions()
    Dim lDialog As RDfrmOptions = New RDfrmOptions
    lDialog.initDialog()
    lDialog.ShowDialog(Me)
  End Sub

  Public Sub ShowAboutBox()

    ' Version information is read from the file of the assembly containing RDbReportDesigner; it
    ' stays Nothing if that assembly is not found.
    Dim lExecAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(RDbReportDesigner))
    Dim lFileVersionInfo As System.Diagnostics.FileVersionInfo = Nothing

    If Not lExecAssembly Is Nothing Then
      lFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(lExecAssembly.Location)
    End If

    common.BExControls.BExSplashScreen.ShowAboutBox(common.BExControls.BExApps.ReportDesigner, lFileVersionInfo, "", Nothing, Nothing)

    ' After the box closes, events are switched on unconditionally and everything is redrawn.
    RDCommon.SuppressEvents = False

    mController_ElementChanged(RDCommon.RedrawMode.UpdateEverything, Nothing)
  End Sub


#Region "Edit Formating"


  ''' <summary>
  ''' Calls the Format Editor dialog for the current selection.
  ''' </summary>
  Public Sub EditFormat()
    Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
    If lSelection Is Nothing Then Exit Sub

    ' The toolbar format of the selection is edited in the format editor; no selection or no
    ' format does nothing.
    Dim lCurrentFormat As RDFormat = lSelection.ToolbarFormat(True)
    If lCurrentFormat Is Nothing Then Exit Sub

    Log.Debug.Assert(Not lCurrentFormat.OwnerElement Is Nothing, "Must have Owner Element", "")
    lCurrentFormat.EditWithEditor()

  End Sub


#End Region


#End Region

#Region "Theme"

  ''' <summary>
  ''' The old theme is kept before the new one is stored, because ApplyTheme maps styles from old to
  ''' new and reads the new one from RDReportCommon.userSelectedTheme. A full redraw follows so the
  ''' property sheets show the new theme.
  ''' </summary>
  Public Sub SwitchTheme(ByVal iTheme As String)
    Dim lOldTheme As BExTheme = RDReportCommon.userSelectedTheme
    RDReportCommon.userSelectedTheme = BExThemes.Theme(iTheme)
    ApplyTheme(lOldTheme)

    ' Update Property Lists for result to be displayed
    ' during theme change there is a scenario, with the result that the layout prpoerty sheet is not updated which needs to be corrected
    mController_ElementChanged(RDCommon.RedrawMode.UpdateEverything, Nothing)
  End Sub

#End Region

#Region "Format"

#Region "ToolBar and Menu to format report"

  ''' <summary>
  ''' method to format elements with fonts
  ''' </summary>
  ''' <param name="iFontCmd">"cmdFont" or "cmdFontSize"</param>
  ''' <param name="iFontValue">"Font names (e.g "Arial") or "Font sizes (e.g. "14") "</param>
  ''' <remarks></remarks>
  Public Sub FormatFont(ByVal iFontCmd As String, ByVal iFontValue As String)

    Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
    If lSelection Is Nothing Then Exit Sub

    Dim lCurrentFormat As RDFormat = lSelection.FormatForToolbarCommands
    ' cmdFont sets the font family; cmdFontSize applies only numeric text, converted to Short. For
    ' example "11.5" becomes 12 and "10.5" becomes 10, since the conversion rounds halves to even;
    ' non-numeric text changes nothing.
    If iFontCmd = "cmdFont" Then
      lCurrentFormat.FontFamily = iFontValue
    ElseIf iFontCmd = "cmdFontSize" Then
      If IsNumeric(iFontValue) Then
        lCurrentFormat.FontSize = CType(iFontValue, Short)
      End If
    End If

    ' The format checks whether the change is allowed and informs the user before formats and grid
    ' are redrawn for the selection.
    lCurrentFormat.CheckIfAllowedAndInform()

    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Grid, lSelection, Nothing)

  End Sub


#Region "BIU"
  ''' <summary>
  ''' Command strings matched by FormatBIU; any other value is a debug failure and changes nothing.
  ''' </summary>
  Const cBold As String = "bold"
  Const cItalic As String = "italic"


  ''' <summary>
  ''' Toggles bold or italic on the selection's toolbar format, setting an undo text before each
  ''' change. Formats without a text style are left alone.
  ''' </summary>
  Public Sub FormatBIU(ByVal iTextFormat As String)

    Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
    If lSelection Is Nothing Then Exit Sub

    Dim lFormat As RDFormat = lSelection.FormatForToolbarCommands

    If Not lFormat.HasTextStyle Then
      ' this must be tesed indirectly
      Log.Debug.Fail("current does not have text format", "")
      Exit Sub
    End If

    Select Case iTextFormat
      Case cBold
        If lFormat.FontWeight = RDTextStyle.eFontWeight.Bold Then
          lFormat.UndoString = "Bold"
          lFormat.FontWeight = RDTextStyle.eFontWeight.Normal
        Else
          lFormat.UndoString = "not bold"
          lFormat.FontWeight = RDTextStyle.eFontWeight.Bold
        End If
      Case cItalic
        If lFormat.FontStyle = RDTextStyle.eFontStyle.Italic Then
          lFormat.UndoString = "Italic"
          lFormat.FontStyle = RDTextStyle.eFontStyle.Normal
        Else
          lFormat.UndoString = "not italic"
          lFormat.FontStyle = RDTextStyle.eFontStyle.Italic
        End If
      Case Else
        Log.Debug.Fail("Case Else", "")

    End Select

    lFormat.CheckIfAllowedAndInform()

    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Grid, lSelection, Nothing)
  End Sub


#End Region

#Region "Color"


  ''' <summary>
  ''' Opens a color dialog prefilled with the selection's visible background or text color;
  ''' cancelling leaves the format unchanged. An unknown command changes nothing but still requests
  ''' a redraw.
  ''' </summary>
  Public Sub FormatColor(ByVal iCmdId As String)
    Try

      Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection

      If lSelection Is Nothing Then Exit Sub
      Dim lNewColor As System.Drawing.Color

      Dim lOk As Boolean
      If iCmdId = "cmdFillColor" Then
        Dim lColor As System.Drawing.Color = lSelection.VisibleFormat.BackgroundColor
        lOk = RDCommon.StartColorDialogCellBackground(lColor)
        If lOk Then
          lNewColor = lColor
        Else
          Exit Sub
        End If
        Dim lCurrentFormat As RDFormat = lSelection.FormatForToolbarCommands
        lCurrentFormat.UndoString = "Background Color"
        lCurrentFormat.BackgroundColor = lNewColor
      ElseIf iCmdId = "cmdFontColor" Then
        Dim lColor As System.Drawing.Color = lSelection.VisibleFormat.TextColor
        lOk = RDCommon.StartColorDialogTextColor(lColor)
        If lOk Then
          lNewColor = lColor
        Else
          Exit Sub
        End If
        Dim lCurrentFormat As RDFormat = lSelection.FormatForToolbarCommands
        lCurrentFormat.UndoString = "Background Color"
        lCurrentFormat.TextColor = lNewColor
      End If

      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Grid, lSelection, Nothing)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

#End Region

#Region "Alignment"

  ''' <summary>
  ''' Two overloads, chosen by the enum type of the argument: horizontal here, vertical below; both
  ''' set an undo text and redraw formats and grid.
  ''' </summary>
  Public Sub FormatSetAlignment(ByVal iHorizontalAlignment As RDCellStyle.eHAlignVal)
    Try
      Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
      If lSelection Is Nothing Then Exit Sub

      Dim lCurrentFormat As RDFormat = lSelection.FormatForToolbarCommands
      lCurrentFormat.UndoString = "Horizontal Alignment"
      lCurrentFormat.HorizontalAlign = iHorizontalAlignment

      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Grid, lSelection, Nothing)
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  Public Sub FormatSetAlignment(ByVal iVerticalAlignment As RDCellStyle.eVAlignVal)
    Try
      Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
      If lSelection Is Nothing Then Exit Sub

      Dim lCurrentFormat As RDFormat = lSelection.FormatForToolbarCommands
      lCurrentFormat.UndoString = "Vertical Alignment"
      lCurrentFormat.VerticalAlign = iVerticalAlignment

      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Grid, lSelection, Nothing)

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub
#End Region

#Region "Border"


  ''' <summary>
  ''' None removes the outer borders (style None, width 0); any other orientation applies a solid
  ''' black border of width 1.
  ''' </summary>
  Public Sub FormatSetBorder(ByVal iBorderOrientation As RDReportCommon.eBorderOrientation)
    Try
      Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
      If lSelection Is Nothing Then Exit Sub

      If Not iBorderOrientation = RDReportCommon.eBorderOrientation.None Then

        lSelection.ApplyOuterBorders(iBorderOrientation, _
          RDCellStyle.eBorderStyle.Solid, 1, Drawing.Color.Black, 0, True, True, True, True)
      Else
        lSelection.ApplyOuterBorders(iBorderOrientation, RDCellStyle.eBorderStyle.None, _
          0, Drawing.Color.Black, 0, True, True, True, True)
      End If

      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Formats Or RDCommon.RedrawMode.Grid, lSelection, Nothing)

    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

#End Region

#End Region

  Public Sub InsertRule()
    ' Rule and hierarchy actions run the section's context menu handlers with Nothing as sender
    ' and event arguments; no section found means nothing happens.
    Dim lSection As RDSection = GetRuleSection()
    Try
      If Not lSection Is Nothing Then
        lSection.ContextMenuCreateRule(Nothing, Nothing)
      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try
  End Sub

  Public Sub InsertHierRowpatterns(ByVal iCreateHierarchyLevels As Boolean)
    Dim lSection As RDSection = GetRuleSection()

    Try
      If Not lSection Is Nothing Then
        If iCreateHierarchyLevels Then
          lSection.ContextMenuAddHierLevels(Nothing, Nothing)
        Else
          lSection.ContextMenuAddHierNodeTypes(Nothing, Nothing)
        End If
      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, Nothing)
    End Try

  End Sub

  ''' <summary>
  ''' Finds the section for rule actions from the selection: a single selection uses its element,
  ''' others use their first child. Row patterns, rows, cells and components are walked up to their
  ''' section; any other element, or a failed cast, gives Nothing.
  ''' </summary>
  Private Function GetRuleSection() As RDSection
    Dim lRuleSection As RDSection = Nothing

    Dim lCurrentSelection As RDSelection = Me.mMainDocument.CurrentSelection
    If lCurrentSelection Is Nothing Then Return Nothing
    Dim lRuleBaseElement As IRD_Element
    Try
      If lCurrentSelection.Type = RDSelection.myType.Singleonly Then
        lRuleBaseElement = lCurrentSelection.RDElement
      Else
        lRuleBaseElement = lCurrentSelection.GetChildCollection.Item(1)
      End If

      If TypeOf lRuleBaseElement Is RDSection Then
        lRuleSection = RDReportCommon.cRDSection(lCurrentSelection.RDElement)
      ElseIf TypeOf lRuleBaseElement Is RDRowpattern Then
        lRuleSection = RDReportCommon.cRDSection(lRuleBaseElement.Parent)
      ElseIf TypeOf lRuleBaseElement Is RDRow Then
        ' A row sits under a row pattern, so its section is two parents up.
        lRuleSection = RDReportCommon.cRDSection(lRuleBaseElement.Parent.Parent)
      ElseIf TypeOf lRuleBaseElement Is RDCell Then
        ' Cells and components reach their section through the cell's row pattern.
        lRuleSection = RDReportCommon.cRDSection(RDReportCommon.cRDCell(lRuleBaseElement).GetRowPattern.Parent)
      ElseIf TypeOf lRuleBaseElement Is RDCellComponent Then
        lRuleSection = RDReportCommon.cRDSection(RDReportCommon.cRDCell(lRuleBaseElement.Parent).GetRowPattern.Parent)
      End If
    Catch lExc As Exception
      Log.Debug.Exception(lExc, "Insert Cond. Rowpattern / Hier. RPs")
      lRuleSection = Nothing
    End Try
    Return lRuleSection

  End Function

  Public Sub MergeCells()
    Try
      Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
      If lSelection Is Nothing Then
        Exit Sub
      End If
      ' Merging is left entirely to the selection; failures are traced rather than thrown.
      lSelection.MergeCells()
    Catch lExc As Exception
      Log.Trace.Exception(lExc, Nothing)
    End Try

  End Sub

  Public Sub UnMergeCells()
    Try
      Dim lSelection As RDSelection = Me.mMainDocument.CurrentSelection
      If lSelection Is Nothing Then
        Exit Sub
      End If
      ' Unmerging is attempted only when the selection reports it can unmerge.
      If lSelection.CanUnmerge Then
        lSelection.UnmergeCells()
      End If
    Catch lExc As Exception
      Log.Trace.Exception(lExc, Nothing)
    End Try
  End Sub
#End Region

#Region "Verschiedene Event Handler für Scrollbar/Panels"

  Private Sub VertScrollbar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles VertScrollBar.Scroll
    ' The page sits below the horizontal ruler and moves up as the bar moves down. For example,
    ' Value 100 with a ruler height of 20 puts the page at Top -80.
    mMainDocument.MainPage.Top = 0 - VertScrollBar.Value + mMainDocument.ctlRulerHorizontal.Height
  End Sub

  Private Sub HorScrollbar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles HorScrollBar.Scroll
    ' Same as the vertical case, offset by the width of the vertical ruler.
    mMainDocument.MainPage.Left = 0 - HorScrollBar.Value + mMainDocument.ctlRulerVertical.Width
  End Sub

  Private Sub mMainDocument_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMainDocument.SizeChanged
    ValidateScrollBars()
  End Sub

  ''' <summary>
  ''' Sets scroll ranges from the document size (work area) and the visible view. For example, a 500
  ''' wide view with a visible vertical bar of 17 leaves 483; a document width of 800 gives Maximum
  ''' 317, LargeChange floor(317 * 500/800) = 198 and a final Maximum of 515.
  ''' </summary>
  Private Sub ValidateScrollBars()
    Dim lPageHeight As Integer
    Dim lPageWidth As Integer
    Dim lWorkAreaHeight As Integer
    Dim lWorkAreaWidth As Integer
    Dim lRatio As Double

    ' Visibility is decided first, because the viewport size below depends on which bars are
    ' shown.
    DisplayScrollBars()

    lWorkAreaHeight = mMainDocument.Height
    lWorkAreaWidth = mMainDocument.Width
    lPageHeight = MainDockingView.Height
    lPageWidth = MainDockingView.Width

    ' Abzug von Horiz-Scrollbar
    If HorScrollBar.Visible Then
      lPageHeight = lPageHeight - HorScrollBar.Height
    End If

    ' Abzug von Vertikal-Scrollbar
    If VertScrollBar.Visible Then
      lPageWidth = lPageWidth - VertScrollBar.Width
    End If

    '
    ' Validate Horiz-Scroll-Limits for current zoom
    '
    If lPageWidth < lWorkAreaWidth Then

      ' A scroll bar's Value can only reach Maximum - LargeChange + 1, so LargeChange is added
      ' back to let the bar reach the far edge.
      HorScrollBar.Maximum = lWorkAreaWidth - lPageWidth

      lRatio = MainDockingView.Width / lWorkAreaWidth
      HorScrollBar.LargeChange = CInt(System.Math.Floor(HorScrollBar.Maximum * lRatio))
      HorScrollBar.Maximum += HorScrollBar.LargeChange

    Else

      ' No scrolling required
      HorScrollBar.Maximum = lPageWidth


    End If

    '
    ' Validate Vert-Scroll-Limits for current zoom
    '
    If lPageHeight < lWorkAreaHeight Then
      VertScrollBar.Maximum = lWorkAreaHeight - lPageHeight

      lRatio = MainDockingView.Height / lWorkAreaHeight
      VertScrollBar.LargeChange = CInt(System.Math.Floor(VertScrollBar.Maximum * lRatio))
      VertScrollBar.Maximum += VertScrollBar.LargeChange

    Else

      ' No scrolling required
      VertScrollBar.Maximum = lPageHeight


    End If

    ' The top and left scroll panels are kept at the view's full width and height.
    pnlTopScroll.Width = MainDockingView.Width
    pnlTopScroll.Height = 28
    pnlLeftScroll.Height = MainDockingView.Height
    pnlLeftScroll.Width = 30

  End Sub

  ''' <summary>
  ''' Shows each scroll bar only when the document is larger than the view in that direction, resets
  ''' and repositions a hidden bar's scroll, and sizes the other bar to leave room for the corner
  ''' panel.
  ''' </summary>
  Public Sub DisplayScrollBars()
    ' Vertical       (m:mainDocument; v:visible)
    If MainDockingView.Width > mMainDocument.Width Then
      HorScrollBar.Visible = False
      HorScrollBar.Value = 0
      HorScrollbar_Scroll(Nothing, Nothing)
      ' Korrektur der punkte, weil Minimize der horscrollbar entfällt
      VertScrollBar.Height = MainDockingView.Height - pnlScrollbarEdgeTop.Height

    Else
      ' RECORD !!! Daß sieht ABsolut komisch aus, andererseits ist es sonst nie notwendig setze auf SPALTENBREITE lediglich noch eine monatsspalte ein, dann verschwindet scrollbar, gehe dann auf kalenderjahr dann kommt sie wieder
      HorScrollBar.Visible = True
      VertScrollBar.Height = MainDockingView.Height - pnlScrollbarEdge.Height - pnlScrollbarEdgeTop.Height
    End If

    ' Horizontal          (m:mainDocument; v:visible)
    If MainDockingView.Height > mMainDocument.Height Then
      VertScrollBar.Visible = False
      VertScrollBar.Value = 0
      VertScrollbar_Scroll(Nothing, Nothing)
      ' Korrektur der punkte, weil Minimize der vertscrollbar entfällt
      HorScrollBar.Width = MainDockingView.Width - pnlScrollbarEdgeLeft.Width

    Else
      VertScrollBar.Visible = True
      HorScrollBar.Width = MainDockingView.Width - pnlScrollbarEdge.Width - pnlScrollbarEdgeLeft.Width
    End If
    ' fill the bottom-right corner of the frame if both scrollbar are visible.
    If HorScrollBar.Visible And VertScrollBar.Visible Then
      ' The corner panel is shown only when both bars are visible, filling the square between
      ' them.
      pnlScrollbarEdge.Visible = True
    Else
      pnlScrollbarEdge.Visible = False
    End If

  End Sub

#End Region

#Region "Cut, Copy & Paste Event"
  Public Event DeActivateClipboard()

  Public Event ActivateClipboard()

#Region "RiseEvent Deactivate Cut Copy Paste Button "
  ''' <summary>
  ''' Let other classes raise the clipboard events, since an event can only be raised from inside
  ''' its own class.
  ''' </summary>
  Public Sub RaiseEventDeactivateCutCopyPaste()
    RaiseEvent DeActivateClipboard()
  End Sub

  Public Sub RaiseEventActivateCutCopyPaste()
    RaiseEvent ActivateClipboard()
  End Sub
#End Region

#End Region


#Region "RDControl Specific PopupMenu"

  ''' <summary>
  ''' Every context menu set in this class goes through the popup manager; callers here pass Nothing
  ''' for the ROOT node and when the report tree is rebuilt.
  ''' </summary>
  Public Sub SetXPContextMenu(ByVal lControl As Control, ByVal lMenu As PopupMenu)
    PopupMenusManager.SetXPContextMenu(lControl, lMenu)
  End Sub
  Public Function GetXPContextMenu(ByVal lControl As Control) As PopupMenu
    Return PopupMenusManager.GetXPContextMenu(lControl)
  End Function
#End Region

End Class
