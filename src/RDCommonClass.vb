Imports System.Configuration
Imports System.IO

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
    ''' names added that way (Cell, ReportProperties; the four *_CHANGED) stay disjoint.
    ''' </summary>
    <Flags()> _
    Public Enum RedrawMode
        None = 0
        Grid = 1
        ReportStructureTree = 2
        Page = 4
        Formats = 8
        NoProperties = 16
        BackgroundThread = 32
        BlockingThread = 64
        NoTreeSelection = 128
        RowHeightChanged = 256
        ClearOtherGrids = 512
        ComponentsTree = 1024
        OnlySelectionChanged = 2048
        PasteEventDoNotClearClipboard = 4096
        Cell = 8192
        Properties = 16384
        Selection = 32768
        SIZE_CHANGED = 65536
        BORDERS_CHANGED = 131072
        Toolbar = 262144
        RdRulers = 524288

        ' the same bits under other names
        NoRedraw = OnlySelectionChanged
        GridOnly = Grid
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
        ActualDataWithBlocks = Grid Or ReportStructureTree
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
    Private Shared mDebugMode As Boolean?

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
            If Not mDebugMode.HasValue Then
                mDebugMode = com.sap.bi.et.common.BExRegistryServices.GetRegAppSettingBool("RD", "DEBUG", False)
            End If
            Return mDebugMode.Value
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
    ''' The texts of the ids that are passed without a default text.
    ''' </summary>
    Private Shared ReadOnly mTexts As New Dictionary(Of String, String) From { _
        {"003", "Insert Row"}, {"007", "Delete Row"}, {"041", "(above)"}, {"042", "(below)"}, _
        {"229", "Insert Rows"}, {"250", "Insert"}, {"266", "Merge Cells"}, {"406", "Height"}, _
        {"456", "Delete Contents"}, {"800", "Fit Width to Page"}}

    ''' <summary>
    ''' The text of an id: the default text the caller passes, with &amp;1 to &amp;4 replaced by
    ''' the parameters; without a default, the text of the id.
    ''' </summary>
    Public Shared Function GetTextFromBW(ByVal iID As String, Optional ByVal iDefault As String = Nothing, _
                                         Optional ByVal iPar1 As String = "", Optional ByVal iPar2 As String = "", _
                                         Optional ByVal iPar3 As String = "", Optional ByVal iPar4 As String = "") As String
        If iDefault Is Nothing Then
            If Not mTexts.TryGetValue(iID, iDefault) Then Return iID
        End If
        Return iDefault.Replace("&1", iPar1).Replace("&2", iPar2).Replace("&3", iPar3).Replace("&4", iPar4)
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
        com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Warning, iErrorText)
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
    ''' Recording of the user's steps and their replay.
    ''' </summary>
    Public Class Trace

        ''' <summary>
        ''' Records, while RecordTrace is on, the context-menu commands chosen and the inputs given.
        ''' </summary>
        Public Class Recorder
            Private Shared mRecordTrace As Boolean
            Private Shared ReadOnly mSteps As New List(Of String)

            ''' <summary>
            ''' Recording on or off; off by default.
            ''' </summary>
            Public Shared Property RecordTrace() As Boolean
                Get
                    Return mRecordTrace
                End Get
                Set(ByVal Value As Boolean)
                    mRecordTrace = Value
                End Set
            End Property

            ''' <summary>
            ''' Records an input or answer.
            ''' </summary>
            Public Shared Sub AddTraceInfo(ByVal iInfo As String)
                If mRecordTrace Then mSteps.Add("INFO" & vbTab & iInfo)
            End Sub

            ''' <summary>
            ''' Makes every item of the menu record, when clicked while recording, the element
            ''' (iKind and up to three descriptors) and the item's text.
            ''' </summary>
            Public Shared Sub AddTraceListener(ByVal iMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu, ByVal iKind As String, _
                                               ByVal iPar1 As String, Optional ByVal iPar2 As String = "", Optional ByVal iPar3 As String = "")
                AddListeners(iMenu.ParentBarItem, iKind & vbTab & iPar1 & vbTab & iPar2 & vbTab & iPar3)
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
            ''' Writes the recorded steps to TempPath\Trace.txt and starts a new recording.
            ''' </summary>
            Public Shared Sub DumpToFile()
                File.WriteAllLines(TempPath & "Trace.txt", mSteps.ToArray())
                mSteps.Clear()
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
            ''' Replay is not written yet: logs that it was asked for.
            ''' </summary>
            Public Shared Sub LoadExecuteTrace()
                com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Info, "Trace replay is not available.")
            End Sub
        End Class
    End Class

#End Region

End Class
