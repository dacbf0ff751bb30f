Imports System.Configuration
Imports System.IO
Imports com.sap.bi.et.common.appl

''' <summary>
''' Shared state, texts, dialogs and the common types of the designer. It is never instantiated;
''' the project imports it, so its members are also reached unqualified.
''' </summary>
Public Class RDCommon

#Region "Types"

    ''' <summary>
    ''' A rectangle of grid cells: rows Top to Bottom, columns Left to Right, 1-based. A structure,
    ''' so assigning Nothing zeroes it and copies never share state.
    ''' </summary>
    Public Structure GridCordinates
        Public Top As Integer
        Public Left As Integer
        Public Bottom As Integer
        Public Right As Integer

        ''' <summary>
        ''' The four sides as "Top,Left-Bottom,Right", for logs.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Top & "," & Left & "-" & Bottom & "," & Right
        End Function
    End Structure

    ''' <summary>
    ''' What a change needs redrawn. Bits 0 to 12 are the ones the handlers test (RDControl,
    ''' RDReportCommon.OnElementChanged); the other names are those bits under the names the
    ''' callers use, unions of them, or bits of their own. Callers also add flags with "+", so
    ''' names added that way (Cell, ReportProperties; the four *_CHANGED) stay disjoint. The
    ''' numbers RDGrid passes fix the bits: 6, 12, 14 and 518 after a drop (Grid,
    ''' ReportStructureTree, Formats, ClearOtherGrids), 1028 and 1156 after a resize (Grid,
    ''' NoTreeSelection, RowHeightChanged with the block), 4672 after a selection
    ''' (OnlySelectionChanged, ClearOtherGrids, BlockingThread).
    ''' </summary>
    <Flags()> _
    Public Enum RedrawMode
        None = 0
        Page = 1
        ReportStructureTree = 2
        Grid = 4
        Formats = 8
        NoProperties = 16
        BackgroundThread = 32
        BlockingThread = 64
        RowHeightChanged = 128
        ComponentsTree = 256
        ClearOtherGrids = 512
        NoTreeSelection = 1024
        PasteEventDoNotClearClipboard = 2048
        OnlySelectionChanged = 4096
        Properties = 16384
        Selection = 32768
        SIZE_CHANGED = 65536
        BORDERS_CHANGED = 131072
        Toolbar = 262144
        RdRulers = 524288

        ' the same bits under other names
        NoRedraw = OnlySelectionChanged
        ' the cell of the element passed (RDGrid.UpdateGridElement)
        Cell = Grid
        Data = Grid
        Content = Grid
        ContentChanged = Grid
        ContentsOnly = Grid
        FormatOnly = Grid
        LayoutQadded = Grid
        OnlyArea = Grid
        YChanged = Grid
        GridLayout = Grid
        ComponentText = Grid
        RedrawElement = Grid
        RedrawBlockWithOutCalc = Grid
        VALUES_CHANGED = Grid
        DeterminNewCellStyles = Grid
        RedrawMode = Grid
        rdrmColumnWidth = Grid
        rdrmRowHeight = Grid
        rdrmElementChanged = Grid
        SELECTION_CHANGED = Selection
        AddToElementSet = Formats
        FieldCatalog = ComponentsTree
        ReloadReportStructure = ReportStructureTree
        ReportProperties = Properties
        PropertiesGrid = Properties
        PropertyGridLevel = Properties
        CellProperties = Properties
        cPROP = Properties

        ' unions
        ' a cell resized by its image: the block and the blocks below it, as after a row-height change
        RedrawCorrespondingComponentsInFormTable = Grid Or RowHeightChanged
        BLOCK_CONTENTS_AND_PARAMETERS = Grid Or RowHeightChanged Or ComponentsTree
        ' the data provider's fields: in the catalog and in the cells that show them
        DataProviderView = ComponentsTree Or Grid
        ' a section moved: its properties and its place in the report structure
        ListReportProperties = Properties Or ReportStructureTree
        Both = Grid Or ReportStructureTree
        ActualDataWithBlocks = Grid Or ReportStructureTree Or ComponentsTree
        RDBufferChangedFull = Grid Or ReportStructureTree
        All = Grid Or ReportStructureTree Or ComponentsTree
        TotalRedraw = All
        Complete = All
        opmRefreshAllViews = All
        RDBufferChangedAndContent = All
        UpdateEverything = All Or Page Or Formats
        RedrawAll = UpdateEverything
        TreeView = ReportStructureTree Or ComponentsTree
        InitProperties = Properties Or ReportStructureTree
        CELL_CONTENTS_AND_ITS_COMPONENTS = Grid Or ComponentsTree
        CELL_ITS_COMPONENTS_AND_LIST = All
        BORDERS_WORKED = Grid Or RowHeightChanged
        cRowHeight = Grid Or RowHeightChanged
        opmNoRefreshCache = Grid Or NoProperties
        ' no change of the report (NoRedraw too): the clipboard is kept and the report stays unmodified
        SelectionRectangle = Grid Or OnlySelectionChanged
        RedrawClipBoardRepeatItem = Grid Or OnlySelectionChanged
        ' a copy pasted: the clipboard is kept for the next paste
        RebuiltTableAdded = Grid Or PasteEventDoNotClearClipboard
    End Enum

    ''' <summary>
    ''' Kind of a header or footer row pattern; its name is saved and parsed back, None included.
    ''' </summary>
    Public Enum eHeaderFooterType
        None = 0
        PageHeader
        PageFooter
        ReportHeader
        ReportFooter
    End Enum

    ''' <summary>
    ''' Class of a trace message (RDController.Trace, RDReportCommon.TraceStep).
    ''' </summary>
    Public Enum eMessageClass
        Warning
    End Enum

    ''' <summary>
    ''' The other tools RDControl.LaunchTool starts.
    ''' </summary>
    Public Enum eBExTool
        QueryDesigner
        WebAnalyzer
        Broadcaster
        OpenSave
        ExportPDF
    End Enum

    ''' <summary>
    ''' The windows RDControl.SetWindowVisibility shows and hides.
    ''' </summary>
    Public Enum eToggleVisibility
        ReportStructure
        FieldCatalog
        PropertyDlg
        FormatCatalog
        GroupLevel
        Ruler
    End Enum

    ''' <summary>
    ''' Level of a status-bar operation text.
    ''' </summary>
    Public Enum eInfoLevel
        LowPermitted = 0
    End Enum

    ''' <summary>
    ''' Positions in GlobalImageList.
    ''' </summary>
    Public Enum ImageIndex
        EditFormat = 16
    End Enum

    ''' <summary>
    ''' Text ids passed to GetTextFromBW without a default text.
    ''' </summary>
    Public Class TextIDs
        Public Const ContextMenu_Block_FitWidthToPageMargins As String = "800"
    End Class

#End Region

#Region "Shared state"

    Private Shared mOffline As Boolean
    Private Shared mSuppressEvents As Boolean
    Private Shared mGlobalImageList As ImageList
    Private Shared mRulerVisible As Boolean = True
    Private Shared mDebugMode As Boolean
    Private Shared mDebugModeRead As Boolean

    ''' <summary>
    ''' True when the designer runs without a server; set by RDbReportDesigner.Run.
    ''' </summary>
    Public Shared Property Offline() As Boolean
        Get
            Return mOffline
        End Get
        Set(ByVal Value As Boolean)
            mOffline = Value
        End Set
    End Property

    ''' <summary>
    ''' Folder of the offline and debug files, ending in a backslash: the app setting RD_TEMPPATH,
    ''' else the folder Offline of the application (where the designer's offline data ships).
    ''' </summary>
    Public Shared ReadOnly Property TempPath() As String
        Get
            Dim lPath As String = ConfigurationManager.AppSettings("RD_TEMPPATH")
            If String.IsNullOrEmpty(lPath) Then
                lPath = AppDomain.CurrentDomain.BaseDirectory & "\Offline\"
            End If
            If Not lPath.EndsWith("\") AndAlso Not lPath.EndsWith("/") Then lPath &= "\"
            Return lPath
        End Get
    End Property

    ''' <summary>
    ''' Debug entries and dumps; the switch RD\DEBUG, read once like RD\TRACE.
    ''' </summary>
    Public Shared ReadOnly Property DebugMode() As Boolean
        Get
            If Not mDebugModeRead Then
                mDebugMode = com.sap.bi.et.common.BExRegistryServices.GetRegAppSettingBool("RD", "DEBUG", False)
                mDebugModeRead = True
            End If
            Return mDebugMode
        End Get
    End Property

    ''' <summary>
    ''' While True, change notifications and event handlers of the designer do nothing.
    ''' </summary>
    Public Shared Property SuppressEvents() As Boolean
        Get
            Return mSuppressEvents
        End Get
        Set(ByVal Value As Boolean)
            mSuppressEvents = Value
        End Set
    End Property

    ''' <summary>
    ''' The image list all menus, bars and trees of the designer index into.
    ''' </summary>
    Public Shared Property GlobalImageList() As ImageList
        Get
            Return mGlobalImageList
        End Get
        Set(ByVal Value As ImageList)
            mGlobalImageList = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether the rulers are shown.
    ''' </summary>
    Public Shared Property RulerVisible() As Boolean
        Get
            Return mRulerVisible
        End Get
        Set(ByVal Value As Boolean)
            mRulerVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' ", Revision " and the assembly version, appended to the generator comments of the XML.
    ''' </summary>
    Public Shared ReadOnly Property RDAssemblyVersion() As String
        Get
            Return ", Revision " & GetType(RDCommon).Assembly.GetName().Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Logs on when not connected; True when connected afterwards.
    ''' </summary>
    Public Shared Function Logon() As Boolean
        If Not com.sap.bi.et.Communication.CommunicationFactory.Connected Then
            com.sap.bi.et.Communication.CommunicationFactory.LogOn(Nothing, False, -1)
        End If
        Return com.sap.bi.et.Communication.CommunicationFactory.Connected
    End Function

#End Region

#Region "Texts"

    ''' <summary>
    ''' The text of an id from the server's text pool (the designer's texts, RDTEXTS) in the language
    ''' set up for it, else the default text the caller passes, else the id; &amp;1 to &amp;4 in it
    ''' replaced by the parameters.
    ''' </summary>
    Public Shared Function GetTextFromBW(ByVal iID As String, Optional ByVal iDefault As String = Nothing, _
                                         Optional ByVal iPar1 As String = "", Optional ByVal iPar2 As String = "", _
                                         Optional ByVal iPar3 As String = "", Optional ByVal iPar4 As String = "") As String
        If iDefault Is Nothing Then iDefault = iID
        Return com.sap.bi.et.Communication.BExTextPool.BWTextReport("RDTEXTS", iID, iDefault, New String() {iPar1, iPar2, iPar3, iPar4})
    End Function

    ''' <summary>
    ''' The text of a message id, as GetTextFromBW.
    ''' </summary>
    Public Shared Function GetMessageFromBW(ByVal iID As String, ByVal iDefault As String) As String
        Return GetTextFromBW(iID, iDefault)
    End Function

    ''' <summary>
    ''' Handles the error text of a remote call: True when there is one (it is logged), so the
    ''' caller shows the server's messages; False when the call gave none.
    ''' </summary>
    Public Shared Function ProcessRFCMessages(ByVal iErrorText As String) As Boolean
        If String.IsNullOrEmpty(iErrorText) OrElse iErrorText.Trim = "" Then Return False
        Log.Push(Log.Level.Warning, iErrorText)
        Return True
    End Function

    ''' <summary>
    ''' The status-bar text of a selection: the cell names of its corners, as "B3:D5", or "B3"
    ''' for a single cell.
    ''' </summary>
    Public Shared Function TranslateSelection(ByVal iCoordinates As GridCordinates) As String
        Dim lTopLeft As String = ColumnName(iCoordinates.Left) & iCoordinates.Top
        Dim lBottomRight As String = ColumnName(iCoordinates.Right) & iCoordinates.Bottom
        If lTopLeft = lBottomRight Then Return lTopLeft
        Return lTopLeft & ":" & lBottomRight
    End Function

    ''' <summary>
    ''' Letters of a 1-based column: 1 is A, 26 Z, 27 AA.
    ''' </summary>
    Private Shared Function ColumnName(ByVal iColumn As Integer) As String
        Dim lName As String = ""
        While iColumn > 0
            lName = Chr(65 + (iColumn - 1) Mod 26) & lName
            iColumn = (iColumn - 1) \ 26
        End While
        Return lName
    End Function

#End Region

#Region "Colour dialogs"

    ''' <summary>
    ''' Lets the user pick a cell background colour, starting at ioColor; True and ioColor set on OK.
    ''' </summary>
    Public Shared Function StartColorDialogCellBackground(ByRef ioColor As Color) As Boolean
        Return StartColorDialog(ioColor)
    End Function

    ''' <summary>
    ''' Lets the user pick a text colour, starting at ioColor; True and ioColor set on OK.
    ''' </summary>
    Public Shared Function StartColorDialogTextColor(ByRef ioColor As Color) As Boolean
        Return StartColorDialog(ioColor)
    End Function

    ''' <summary>
    ''' Lets the user pick a text background colour, starting at ioColor; True and ioColor set on OK.
    ''' </summary>
    Public Shared Function StartColorDialogTextBackgroundColor(ByRef ioColor As Color) As Boolean
        Return StartColorDialog(ioColor)
    End Function

    Private Shared Function StartColorDialog(ByRef ioColor As Color) As Boolean
        Using lDialog As New ColorDialog
            lDialog.Color = ioColor
            lDialog.FullOpen = True
            If lDialog.ShowDialog() <> DialogResult.OK Then Return False
            ioColor = lDialog.Color
            Return True
        End Using
    End Function

#End Region

#Region "Trace"

    ''' <summary>
    ''' Recording of the user's steps and their replay. A trace file holds one step a line, its
    ''' fields separated by tabs: "INFO answer", "MENU itemID value" (main menu and toolbars),
    ''' "SELECT block X top-left-bottom-right" (a selection in a block's grid) or
    ''' "kind p1 p2 p3 itemText" (context menus); then a line "REFERENCE" and the report's designer
    ''' XML at the end of the recording. The answers of a step stand before it.
    ''' </summary>
    Public Class Trace

        ''' <summary>
        ''' Folder of the trace files and of the query views loaded while recording.
        ''' </summary>
        Private Shared ReadOnly Property TraceFolder() As String
            Get
                Dim lFolder As String = Log.Trace.Unit.RD_QueryInpurOfflineFolder
                If lFolder = "" Then lFolder = TempPath & "Trace"
                Directory.CreateDirectory(lFolder)
                Return lFolder.TrimEnd("\"c, "/"c)
            End Get
        End Property

        ''' <summary>
        ''' The report's designer XML without the parts that change from run to run, indented.
        ''' </summary>
        Private Shared Function GetReportXML() As String
            Dim lController As RDController = RDReportCommon.Controller
            Dim lXMLDoc As System.Xml.XmlDocument = lController.SerializeReport
            lController.ZZZRemoveChildren(lXMLDoc, "")
            lController.ZZZRemoveGeneratedChildren(lXMLDoc, False)
            Dim lText As New StringWriter
            Dim lSettings As New System.Xml.XmlWriterSettings
            lSettings.Indent = True
            lSettings.OmitXmlDeclaration = True
            Using lWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(lText, lSettings)
                lXMLDoc.Save(lWriter)
            End Using
            Return lText.ToString
        End Function

        ''' <summary>
        ''' The main window, whose bar manager dispatches the main-menu and toolbar items.
        ''' </summary>
        Private Shared Function GetMainWindow() As RDfMain
            For Each lForm As Form In Application.OpenForms
                If TypeOf lForm Is RDfMain Then Return CType(lForm, RDfMain)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Records, while RecordTrace is on, the commands given, the selections and the inputs and answers.
        ''' </summary>
        Public Class Recorder
            Private Shared mRecordTrace As Boolean
            Private Shared ReadOnly mSteps As New ArrayList
            Private Shared mMainWindow As RDfMain
            ''' <summary>The latest context menu of each element (kind and descriptors).</summary>
            Friend Shared ReadOnly mMenus As New Hashtable
            ''' <summary>The step each context-menu item records (element and item text), by item.</summary>
            Private Shared ReadOnly mItemSteps As New Hashtable

            ''' <summary>
            ''' Recording on or off; off by default. On, the main window's commands are recorded too.
            ''' </summary>
            Public Shared Property RecordTrace() As Boolean
                Get
                    Return mRecordTrace
                End Get
                Set(ByVal Value As Boolean)
                    mRecordTrace = Value
                    If mMainWindow IsNot Nothing Then RemoveHandler mMainWindow.ctlMainFrameBarManager.ItemClicked, AddressOf MainItemClicked
                    mMainWindow = Nothing
                    If Value Then
                        ' the query views loaded while recording are kept beside the trace
                        If Log.Trace.Unit.RD_QueryInpurOfflineFolder = "" Then Log.Trace.Unit.RD_QueryInpurOfflineFolder = TraceFolder
                        mMainWindow = GetMainWindow()
                        If mMainWindow IsNot Nothing Then AddHandler mMainWindow.ctlMainFrameBarManager.ItemClicked, AddressOf MainItemClicked
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Records a main-menu or toolbar item after the main window ran it (a combo item with its value).
            ''' </summary>
            Private Shared Sub MainItemClicked(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Tools.XPMenus.BarItemClickedEventArgs)
                Dim lValue As String = ""
                If TypeOf args.ClickedBarItem Is Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem Then
                    lValue = CType(args.ClickedBarItem, Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem).TextBoxValue
                End If
                If mRecordTrace Then mSteps.Add("MENU" & vbTab & args.ClickedBarItem.ID & vbTab & lValue)
            End Sub

            ''' <summary>
            ''' Records an input or answer.
            ''' </summary>
            Public Shared Sub AddTraceInfo(ByVal iInfo As String)
                If mRecordTrace Then mSteps.Add("INFO" & vbTab & iInfo)
            End Sub

            ''' <summary>
            ''' Records a selection made in the grid of the block at iBlock (its position), e.g. "SELECT 2 X 1-1-1-1" for a click on its first cell.
            ''' </summary>
            Public Shared Sub AddTraceSelection(ByVal iBlock As Integer, ByVal iTop As Integer, ByVal iLeft As Integer, ByVal iBottom As Integer, ByVal iRight As Integer)
                If mRecordTrace Then mSteps.Add("SELECT" & vbTab & iBlock & vbTab & "X" & vbTab & iTop & "-" & iLeft & "-" & iBottom & "-" & iRight)
            End Sub

            ''' <summary>
            ''' Makes every item of the menu record, when clicked while recording, the element
            ''' (iKind and up to three descriptors) and the item's text; the replay finds the menu again by them.
            ''' </summary>
            Public Shared Sub AddTraceListener(ByVal iMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu, ByVal iKind As String, _
                                               ByVal iPar1 As String, Optional ByVal iPar2 As String = "", Optional ByVal iPar3 As String = "")
                Dim lElement As String = iKind & vbTab & iPar1 & vbTab & iPar2 & vbTab & iPar3
                mMenus(lElement) = iMenu
                AddListeners(iMenu.ParentBarItem, lElement)
            End Sub

            Private Shared Sub AddListeners(ByVal iParent As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem, ByVal iElement As String)
                For Each lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem In iParent.Items
                    If TypeOf lItem Is Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem Then
                        AddListeners(CType(lItem, Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem), iElement)
                    Else
                        ' an item moved into another element's menu records for the latest one only
                        mItemSteps(lItem) = iElement & vbTab & lItem.Text
                        RemoveHandler lItem.Click, AddressOf MenuItemClicked
                        AddHandler lItem.Click, AddressOf MenuItemClicked
                    End If
                Next
            End Sub

            Private Shared Sub MenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
                If mRecordTrace Then mSteps.Add(mItemSteps(sender))
            End Sub

            ''' <summary>
            ''' Writes the recorded steps and the report's designer XML as the reference to
            ''' Trace_&lt;time&gt;.trc in the trace folder and starts a new recording.
            ''' </summary>
            Public Shared Sub DumpToFile()
                Dim lFile As String = TraceFolder & "\Trace_" & Now.ToString("yyyyMMdd_HHmmss") & ".trc"
                mSteps.Add("REFERENCE")
                mSteps.Add(GetReportXML())
                File.WriteAllLines(lFile, CType(mSteps.ToArray(GetType(String)), String()))
                mSteps.Clear()
                Log.Push(Log.Level.Info, "Trace written to " & lFile)
            End Sub
        End Class

        ''' <summary>
        ''' Replays a recorded trace. While it runs, the designer shows no dialogs.
        ''' </summary>
        Public Class Runner
            Private Shared mTraceIsRunning As Boolean

            Public Shared ReadOnly Property TraceIsRunning() As Boolean
                Get
                    Return mTraceIsRunning
                End Get
            End Property

            ''' <summary>
            ''' Lets the user pick a trace file (in unit-test mode its name is the scripted input),
            ''' runs its steps against the open report, compares the report with the reference
            ''' (the differences go to OUTPUT\&lt;trace&gt;_diff.txt beside it) and shows the result.
            ''' </summary>
            Public Shared Sub LoadExecuteTrace()
                Dim lUnitTestsMode As Boolean = Log.Trace.UnitTestsMode
                Dim lQueryFolder As String = Log.Trace.Unit.RD_QueryInpurOfflineFolder
                Dim lFile As String
                If lUnitTestsMode Then
                    lFile = Log.Trace.Unit.InputString
                    Log.Trace.Unit.NextInput()
                Else
                    Using lDialog As New OpenFileDialog
                        lDialog.InitialDirectory = TraceFolder
                        lDialog.Filter = "Trace (*.trc)|*.trc|All Files (*.*)|*.*"
                        If lDialog.ShowDialog() <> DialogResult.OK Then Return
                        lFile = lDialog.FileName
                    End Using
                End If

                Dim lLines() As String = File.ReadAllLines(lFile)
                Dim lFolder As String = Path.GetDirectoryName(lFile)
                Dim lName As String = Path.GetFileNameWithoutExtension(lFile)
                Dim lReport As New frmTraceReport
                Dim lAnswers As New ArrayList
                Dim lResult As Boolean = True
                Dim lCount As Integer = 0
                Dim lLine As Integer

                mTraceIsRunning = True
                Log.Trace.UnitTestsMode = True
                Log.Trace.Unit.RD_QueryInpurOfflineFolder = lFolder
                Try
                    For lLine = 0 To lLines.Length - 1
                        Dim lStep() As String = lLines(lLine).Split(vbTab.ToCharArray)
                        If lStep(0) = "REFERENCE" Then Exit For
                        If lStep(0) = "INFO" Then
                            lAnswers.Add(lLines(lLine).Substring(5))
                            Continue For
                        End If
                        If lStep(0) = "" Then Continue For
                        lCount += 1
                        Log.Trace.Unit.ClearInput()
                        Log.Trace.Unit.InputString = String.Join("\", CType(lAnswers.ToArray(GetType(String)), String()))
                        lAnswers.Clear()
                        Dim lDone As Boolean = False
                        Try
                            lDone = ExecuteStep(lStep)
                        Catch ex As Exception
                            Log.Trace.Exception(ex, "Trace step " & lLines(lLine))
                        End Try
                        lResult = lResult And lDone
                        lReport.AddCall(lCount.ToString, lLines(lLine).Replace(vbTab, " "), lDone)
                    Next

                    ' The report now against the reference
                    Dim lReference As String = String.Join(vbCrLf, lLines, Math.Min(lLine + 1, lLines.Length), Math.Max(lLines.Length - lLine - 1, 0))
                    Dim lOutput As String = GetReportXML()
                    Directory.CreateDirectory(lFolder & "\OUTPUT")
                    Dim lDiffFile As String = lFolder & "\OUTPUT\" & lName & "_diff.txt"
                    File.WriteAllText(lFolder & "\OUTPUT\" & lName & ".xml", lOutput)
                    Dim lDiff As String = DiffLines(lReference, lOutput)
                    File.WriteAllText(lDiffFile, lDiff)
                    lResult = lResult And lDiff = ""
                    lReport.AddCall("XML", "Report compared with the reference", lDiff = "")
                    lReport.FinalizeTest(lFolder, lName, lDiffFile, lResult)
                Finally
                    mTraceIsRunning = False
                    Log.Trace.UnitTestsMode = lUnitTestsMode
                    Log.Trace.Unit.RD_QueryInpurOfflineFolder = lQueryFolder
                    Log.Trace.Unit.ClearInput()
                End Try

                If lUnitTestsMode Then
                    lReport.Show(GetMainWindow())
                Else
                    lReport.ShowDialog()
                End If
            End Sub

            ''' <summary>
            ''' Runs one recorded step: a main-menu item through the main window's dispatch, a
            ''' selection in its block's grid, a context-menu item on the element found again by its
            ''' kind and descriptors (a selection's menu on the selection made again).
            ''' </summary>
            Private Shared Function ExecuteStep(ByVal iStep() As String) As Boolean
                If iStep(0) = "MENU" Then
                    Dim lMain As RDfMain = GetMainWindow()
                    If lMain Is Nothing Then Return False
                    For Each lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem In lMain.ctlMainFrameBarManager.Items
                        If lItem.ID = iStep(1) Then
                            If TypeOf lItem Is Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem Then
                                CType(lItem, Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem).TextBoxValue = iStep(2)
                            End If
                            lItem.PerformClick()
                            Return True
                        End If
                    Next
                    Return False
                End If
                If iStep.Length < 4 Then Return False

                Dim lGrid As RDGrid = Nothing
                If iStep(0) = "SELECT" OrElse iStep(0) = "SELECTION" OrElse iStep(0) = "RANGE" Then
                    lGrid = FindGrid(GetMainWindow(), iStep(1))
                    If lGrid Is Nothing Then Return False
                    Dim lCorners() As String = iStep(3).Split("-"c)
                    lGrid.GridControl1.Selections.Clear()
                    lGrid.GridControl1.Selections.SelectRange(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(CInt(lCorners(0)), CInt(lCorners(1)), CInt(lCorners(2)), CInt(lCorners(3))), True)
                    If iStep(0) = "SELECT" Then Return True
                End If
                If iStep.Length < 5 Then Return False

                ' The grid's and the page's menus are made with their controls and kept; the
                ' elements' and the selection's menus are made again, so that each names its element as now
                Dim lKey As String = String.Join(vbTab, iStep, 0, 4)
                Dim lOldRecordTrace As Boolean = Recorder.RecordTrace
                If iStep(0) <> "GRID" AndAlso iStep(0) <> "PAGE" Then Recorder.mMenus.Remove(lKey)
                Try
                    Recorder.RecordTrace = True
                    For Each lEntry As DictionaryEntry In RDReportCommon.Controller.Report.Blocks
                        Dim lBlock As RDBlock = CType(lEntry.Value, RDBlock)
                        MakeMenus(lBlock)
                        MakeMenus(lBlock.StaticBlockSection)
                        MakeMenus(lBlock.GetColumns)
                        MakeMenus(lBlock.Groups)
                    Next
                    If lGrid IsNot Nothing Then MakeMenus(lGrid.CurrentSelection)
                Finally
                    Recorder.RecordTrace = lOldRecordTrace
                End Try
                If Not Recorder.mMenus.ContainsKey(lKey) Then Return False
                Dim lMenuItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = FindItem(CType(Recorder.mMenus(lKey), Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu).ParentBarItem, iStep(4))
                If lMenuItem Is Nothing Then Return False
                lMenuItem.PerformClick()
                Return True
            End Function

            ''' <summary>
            ''' The grid, in iControl or below it, of the block at position iBlock.
            ''' </summary>
            Private Shared Function FindGrid(ByVal iControl As Control, ByVal iBlock As String) As RDGrid
                If iControl Is Nothing Then Return Nothing
                If TypeOf iControl Is RDGrid Then
                    Dim lGrid As RDGrid = CType(iControl, RDGrid)
                    If lGrid.Block IsNot Nothing AndAlso lGrid.Block.PositionInCollection.ToString = iBlock Then Return lGrid
                End If
                For Each lChild As Control In iControl.Controls
                    Dim lFound As RDGrid = FindGrid(lChild, iBlock)
                    If lFound IsNot Nothing Then Return lFound
                Next
                Return Nothing
            End Function

            Private Shared Sub MakeMenus(ByVal iElement As IRD_Element)
                If iElement Is Nothing Then Return
                Try
                    Dim lMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = iElement.getContextMenu
                Catch ex As Exception
                    Log.Debug.Exception(ex)
                End Try
                MakeMenus(iElement.GetChildCollection)
            End Sub

            Private Shared Sub MakeMenus(ByVal iElements As IRD_Elements)
                If iElements Is Nothing Then Return
                For Each lEntry As DictionaryEntry In CType(iElements, IEnumerable)
                    MakeMenus(CType(lEntry.Value, IRD_Element))
                Next
            End Sub

            Private Shared Function FindItem(ByVal iParent As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem, ByVal iText As String) As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                For Each lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem In iParent.Items
                    If TypeOf lItem Is Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem Then
                        Dim lFound As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = FindItem(CType(lItem, Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem), iText)
                        If lFound IsNot Nothing Then Return lFound
                    ElseIf lItem.Text = iText Then
                        Return lItem
                    End If
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' The lines that differ between iReference and iOutput, aligned by their longest common
            ''' subsequence: "- n: line" of the reference, "+ n: line" of the output; empty when equal.
            ''' </summary>
            Private Shared Function DiffLines(ByVal iReference As String, ByVal iOutput As String) As String
                Dim lReference() As String = iReference.Replace(vbCr, "").Split(vbLf.ToCharArray)
                Dim lOutput() As String = iOutput.Replace(vbCr, "").Split(vbLf.ToCharArray)
                ' the equal lines at the start and at the end are left out of the comparison
                Dim lStart As Integer = 0
                Do While lStart < lReference.Length AndAlso lStart < lOutput.Length AndAlso lReference(lStart) = lOutput(lStart)
                    lStart += 1
                Loop
                Dim lRefEnd As Integer = lReference.Length
                Dim lOutEnd As Integer = lOutput.Length
                Do While lRefEnd > lStart AndAlso lOutEnd > lStart AndAlso lReference(lRefEnd - 1) = lOutput(lOutEnd - 1)
                    lRefEnd -= 1
                    lOutEnd -= 1
                Loop

                ' lCommon(i, j): the number of lines the two have in common from line lStart + i and line lStart + j on
                Dim lCommon(lRefEnd - lStart, lOutEnd - lStart) As Integer
                For lRef As Integer = lRefEnd - 1 To lStart Step -1
                    For lOut As Integer = lOutEnd - 1 To lStart Step -1
                        If lReference(lRef) = lOutput(lOut) Then
                            lCommon(lRef - lStart, lOut - lStart) = lCommon(lRef - lStart + 1, lOut - lStart + 1) + 1
                        Else
                            lCommon(lRef - lStart, lOut - lStart) = Math.Max(lCommon(lRef - lStart + 1, lOut - lStart), lCommon(lRef - lStart, lOut - lStart + 1))
                        End If
                    Next
                Next

                Dim lDiff As New System.Text.StringBuilder
                Dim lRefLine As Integer = lStart
                Dim lOutLine As Integer = lStart
                Do While lRefLine < lRefEnd OrElse lOutLine < lOutEnd
                    If lRefLine < lRefEnd AndAlso lOutLine < lOutEnd AndAlso lReference(lRefLine) = lOutput(lOutLine) Then
                        lRefLine += 1
                        lOutLine += 1
                    ElseIf lRefLine < lRefEnd AndAlso (lOutLine = lOutEnd OrElse lCommon(lRefLine - lStart + 1, lOutLine - lStart) >= lCommon(lRefLine - lStart, lOutLine - lStart + 1)) Then
                        lDiff.AppendLine("- " & (lRefLine + 1).ToString.PadLeft(6) & ": " & lReference(lRefLine))
                        lRefLine += 1
                    Else
                        lDiff.AppendLine("+ " & (lOutLine + 1).ToString.PadLeft(6) & ": " & lOutput(lOutLine))
                        lOutLine += 1
                    End If
                Loop
                Return lDiff.ToString
            End Function
        End Class
    End Class

#End Region

End Class
