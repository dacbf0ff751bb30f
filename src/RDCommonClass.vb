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
        RedrawCorrespondingComponentsInFormTable = Grid
        BLOCK_CONTENTS_AND_PARAMETERS = Grid
        VALUES_CHANGED = Grid
        DeterminNewCellStyles = Grid
        RedrawMode = Grid
        rdrmColumnWidth = Grid
        rdrmRowHeight = Grid
        rdrmElementChanged = Grid
        SELECTION_CHANGED = Selection
        AddToElementSet = Formats
        FieldCatalog = ComponentsTree
        DataProviderView = ComponentsTree
        ReloadReportStructure = ReportStructureTree
        ReportProperties = Properties
        PropertiesGrid = Properties
        ListReportProperties = Properties
        PropertyGridLevel = Properties
        CellProperties = Properties
        cPROP = Properties

        ' unions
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
    ''' fields separated by tabs: "INFO answer", "MENU itemID value" (main menu and toolbars) or
    ''' "kind p1 p2 p3 itemText" (context menus); then a line "REFERENCE" and the report's designer
    ''' XML at the end of the recording. The answers of a step stand before it.
    ''' </summary>
    Public Class Trace

        ''' <summary>
        ''' Folder of the trace files and of the query views loaded while recording.
        ''' </summary>
        Private Shared ReadOnly Property TraceFolder() As String
            Get
                Dim lFolder As String = com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder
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
            Using lWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(lText, New System.Xml.XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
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
        ''' Records, while RecordTrace is on, the commands given and the inputs and answers.
        ''' </summary>
        Public Class Recorder
            Private Shared mRecordTrace As Boolean
            Private Shared ReadOnly mSteps As New List(Of String)
            Private Shared mMainWindow As RDfMain
            ''' <summary>The latest context menu of each element (kind and descriptors).</summary>
            Friend Shared ReadOnly mMenus As New Dictionary(Of String, Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu)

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
                        If com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder = "" Then com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder = TraceFolder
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
                        Dim lText As String = lItem.Text
                        AddHandler lItem.Click, Sub(sender As Object, e As EventArgs)
                                                    If mRecordTrace Then mSteps.Add(iElement & vbTab & lText)
                                                End Sub
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Writes the recorded steps and the report's designer XML as the reference to
            ''' Trace_&lt;time&gt;.trc in the trace folder and starts a new recording.
            ''' </summary>
            Public Shared Sub DumpToFile()
                Dim lFile As String = TraceFolder & "\Trace_" & Now.ToString("yyyyMMdd_HHmmss") & ".trc"
                mSteps.Add("REFERENCE")
                mSteps.Add(GetReportXML())
                File.WriteAllLines(lFile, mSteps.ToArray())
                mSteps.Clear()
                com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Info, "Trace written to " & lFile)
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
                Dim lUnitTestsMode As Boolean = com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode
                Dim lQueryFolder As String = com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder
                Dim lFile As String
                If lUnitTestsMode Then
                    lFile = com.sap.bi.et.common.appl.Log.Trace.Unit.InputString
                    com.sap.bi.et.common.appl.Log.Trace.Unit.NextInput()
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
                Dim lAnswers As New List(Of String)
                Dim lResult As Boolean = True
                Dim lCount As Integer = 0
                Dim lLine As Integer

                mTraceIsRunning = True
                com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = True
                com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder = lFolder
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
                        com.sap.bi.et.common.appl.Log.Trace.Unit.ClearInput()
                        com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = String.Join("\", lAnswers.ToArray())
                        lAnswers.Clear()
                        Dim lDone As Boolean = False
                        Try
                            lDone = ExecuteStep(lStep)
                        Catch ex As Exception
                            com.sap.bi.et.common.appl.Log.Trace.Exception(ex, "Trace step " & lLines(lLine))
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
                    com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = lUnitTestsMode
                    com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder = lQueryFolder
                    com.sap.bi.et.common.appl.Log.Trace.Unit.ClearInput()
                End Try

                If lUnitTestsMode Then
                    lReport.Show(GetMainWindow())
                Else
                    lReport.ShowDialog()
                End If
            End Sub

            ''' <summary>
            ''' Runs one recorded command: a main-menu item through the main window's dispatch,
            ''' a context-menu item on the element found again by its kind and descriptors.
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
                If iStep.Length < 5 Then Return False

                ' The elements' menus are made again, so that each names its element as now
                Dim lKey As String = String.Join(vbTab, iStep, 0, 4)
                Dim lOldRecordTrace As Boolean = Recorder.RecordTrace
                Recorder.mMenus.Remove(lKey)
                Try
                    Recorder.RecordTrace = True
                    For Each lEntry As DictionaryEntry In RDReportCommon.Controller.Report.Blocks
                        Dim lBlock As RDBlock = CType(lEntry.Value, RDBlock)
                        MakeMenus(lBlock)
                        MakeMenus(lBlock.StaticBlockSection)
                        MakeMenus(lBlock.GetColumns)
                        MakeMenus(lBlock.Groups)
                    Next
                Finally
                    Recorder.RecordTrace = lOldRecordTrace
                End Try
                If Not Recorder.mMenus.ContainsKey(lKey) Then Return False
                Dim lMenuItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = FindItem(Recorder.mMenus(lKey).ParentBarItem, iStep(4))
                If lMenuItem Is Nothing Then Return False
                lMenuItem.PerformClick()
                Return True
            End Function

            Private Shared Sub MakeMenus(ByVal iElement As IRD_Element)
                If iElement Is Nothing Then Return
                Try
                    Dim lMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = iElement.getContextMenu
                Catch ex As Exception
                    com.sap.bi.et.common.appl.Log.Debug.Exception(ex)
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
            ''' The lines of iOutput that differ from those of iReference ("-" reference, "+" output); empty when equal.
            ''' </summary>
            Private Shared Function DiffLines(ByVal iReference As String, ByVal iOutput As String) As String
                Dim lReference() As String = iReference.Replace(vbCr, "").Split(vbLf.ToCharArray)
                Dim lOutput() As String = iOutput.Replace(vbCr, "").Split(vbLf.ToCharArray)
                Dim lDiff As New System.Text.StringBuilder
                For lIndex As Integer = 0 To Math.Max(lReference.Length, lOutput.Length) - 1
                    Dim lRef As String = If(lIndex < lReference.Length, lReference(lIndex), Nothing)
                    Dim lOut As String = If(lIndex < lOutput.Length, lOutput(lIndex), Nothing)
                    If lRef <> lOut OrElse (lRef Is Nothing) <> (lOut Is Nothing) Then
                        lDiff.AppendLine((lIndex + 1).ToString & ":")
                        If lRef IsNot Nothing Then lDiff.AppendLine("- " & lRef)
                        If lOut IsNot Nothing Then lDiff.AppendLine("+ " & lOut)
                    End If
                Next
                Return lDiff.ToString
            End Function
        End Class
    End Class

#End Region

End Class
