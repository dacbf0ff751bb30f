' Manages the whole life of a designer report. It creates empty or query-based reports, loads them
' from the backend or from XML files, turns them into designer XML and report-item XML, and saves,
' locks, unlocks and deletes them. Most loading paths first call InitReport, which resets shared
' formats, page presets, themes, default styles and text elements before a new RDReport is built.
' Saving picks a format version from the features the report uses. It then sends both XML
' documents, the language texts and the query cross-references in one remote call. Events from the
' report model are passed on to the UI, and SuppressEvents is held on during bulk work so the UI
' does not redraw part-way through.
Imports System.Threading
Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExObjects
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExMsg
Imports com.sap.bi.et.common.BExFileServices
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RS_BEX_REPORT
Imports com.sap.bi.et.Communication.RZX2
Imports com.sap.bi.et.BExOpenSaveServices


'=======================================================================
Public Class RDController

#Region "Declarations"

    'Events the UI has to react on for updating things
    '<summary>This event will be raised at the end of new report operation of the Controller (e.g. after new report, deserialization) </summary>
    Public Event NewReport() 'UI has to updateDataProviderTree, build UndoRedoMenu

    '<summary>This event will be raised at modification of the report via the Controller </summary>
    Public Event ElementChanged(ByVal iRedrawmode As RDCommon.RedrawMode, ByVal iModifiedObject As IRD_Element)

    '<summary> This event will be raised if the Undo/ RedCommand button has been pressed </summary>
    Public Event UndoStackChanged() 'build UndoRedoMenu

    Public Event Trace(ByVal iMessageClass As RDCommon.eMessageClass, ByVal iLevel As Int32, ByVal iMessage As String)

    '<summary> This event will be raised when a modified report shall be closed. 
    '  UI has to save the changes</summary>
    '<param>iReportName : to find the corresponding window </param>
    Public Event BeforeReportClose(ByVal iReportName As String)

    Private mGrid As String


    '----------
    'References to Infos/UI Areas

    '<summary>Holds a reference to the designer control of the UI.</summary>
    Private pRDControl As RDControl


    '----------
    'Data

    ' global Report Data
    Private WithEvents mReport As RDReport

    Private pAsyncThread As Thread = Nothing   'SEC

    '<summary> In Normal Mode, an asynchronous Thread should be used for KPI annotation in the background.
    '  In Debug Mode, the behaviour is turned off. </summary>
    Const pAsnyc As Boolean = False

    '<summary> RDController should be implemented as a Singleton. Therefore, a Private Instance is necessary. </summary>
    Private Shared pInstance As RDController

    ''' <summary>
    ''' SerializeReport sets this while it builds the XML. SaveToBackendInt sends it to the backend,
    ''' and SaveReportOffline and SaveToBackend copy it into Report.LoadVersion after a successful
    ''' write.
    ''' </summary>
    Private pSaveVersion As Integer 'Indicates, which version will be used when saving 

    'ErptTexts of the report
    Private pErptTexts As New RSER_X_ERPTTEXTSTable  'SEC
#End Region


    '<summary> Creates a new instance of the RD Controller. It has to be implemented as a Singleton. Therefore the
    'data protection and synchronization must be fulfilled. </summary>
    Public Sub New(Optional ByVal iGrid As String = Nothing)
        mGrid = iGrid
        ' Each construction overwrites the shared pInstance, so the most recently constructed
        ' controller is the one held there.
        pInstance = Me
    End Sub

#Region "Event Handlers"

    '<summary> Event the data model uses to inform the controller about updates. </summary>
    Public Sub mReport_ElementChanged(ByVal iRedrawmode As RDCommon.RedrawMode, ByVal iModifiedObject As IRD_Element) Handles mReport.ElementChanged
        ' The model raises ElementChanged in the middle of its edits. The Try keeps an exception
        ' thrown by a UI subscriber from flowing back into the model's change code; the exception
        ' is only logged.
        Try
            RaiseEvent ElementChanged(iRedrawmode, iModifiedObject)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same forwarding pattern as ElementChanged: a failing subscriber of UndoStackChanged is
    ''' logged instead of breaking the model's undo handling.
    ''' </summary>
    Private Sub mReport_UndoStackChanged() Handles mReport.UndoStackChanged
        'Raise Event only if possible
        Try
            RaiseEvent UndoStackChanged()  'Subscribed by Controller
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

#End Region

#Region "Properties"

#Region "Infos"

    ''' <summary>
    ''' Many methods dereference this control: as owner form of the open/save dialogs, for Refresh,
    ''' for UpdateReportModelTree and for the current selection in LoadNewQuery. The UI must
    ''' therefore assign it before any load, select or save operation is started.
    ''' </summary>
    Public Property RDControl() As RDControl
        Get
            Return pRDControl
        End Get
        Set(ByVal Value As RDControl)
            pRDControl = Value
        End Set
    End Property

    '  Containers 
    Public ReadOnly Property Report() As RDReport
        Get
            Return mReport
        End Get
    End Property

#End Region

#Region "RI_XML"
    Public ReadOnly Property RI_XML_V1_0() As System.Xml.XmlDocument
        Get
            ' Each read generates the document from the current report again; nothing is cached
            ' here, so every access costs a full generation.
            Return mReport.GenerateRIXML_V1_0
        End Get
    End Property

    Public ReadOnly Property RI_XML_V2_0() As System.Xml.XmlDocument
        Get
            Return mReport.GenerateRIXML_V2_0
        End Get
    End Property

#End Region

#End Region

#Region "Init/New/Create"

    Public Sub InitReport()
        ' Resets everything that is shared between reports. Because of this, callers such as
        ' LoadQuery, CreateReport and LoadReport run it before a new RDReport is built, and
        ' CloseReport runs it after clearing the old one.
        Log.Push(Log.Level.Info, "Init Report")

        ClearCommon()
        ' 31 is also the highest version CheckVersion accepts. SerializeReport and DeserializeInt
        ' switch this global value for the duration of their work and then set it back to 31.
        RDReportCommon.Version = 31        'Use the newest Version of the Formatting Report.
        RDGridRepository.Clear()

        PageSetup()
        initThemes()  'Themes need to be checked before initializing Formats
        initStyles()
        CreateTextElements()
        ' Raised last, with events possibly still enabled, so the UI redraws formats only once
        ' themes, styles and text elements are all in place.
        OnElementChanged(RDCommon.RedrawMode.Formats, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Builds the three page presets, A4, Letter and Custom, all portrait with the same margin on
    ''' every side, and stores each one in its shared property. The values are fixed and do not
    ''' depend on the current report.
    ''' </summary>
    Public Sub PageSetup()
        Dim lPage As RDPageSetup

        lPage = New RDPageSetup
        With lPage
            .Name = "A4"
            .PageOrientation = eOrientation.Portrait
            .Width = 794
            .Height = 1122
            .Unit = eUnit.cm
            .MarginLeft = 76
            .MarginRight = 76
            .MarginTop = 76
            .MarginBottom = 76
        End With
        PageDinA4 = lPage

        lPage = New RDPageSetup
        lPage = New RDPageSetup
        With lPage
            .Name = "Letter"
            .PageOrientation = eOrientation.Portrait
            .Width = 816
            .Height = 1056
            .Unit = eUnit.inch
            .MarginLeft = 76
            .MarginRight = 76
            .MarginTop = 76
            .MarginBottom = 76
        End With
        PageLetter = lPage

        lPage = New RDPageSetup
        With lPage
            .Name = "Custom"
            .PageOrientation = eOrientation.Portrait
            .Width = 250
            .Height = 350
            .Unit = eUnit.cm
            .MarginLeft = 76
            .MarginRight = 76
            .MarginTop = 76
            .MarginBottom = 76
        End With
        PageCustom = lPage
    End Sub

    Public Sub initThemes()
        ' Offline there is no backend, so the themes can only come from the file under TempPath. A
        ' failed load shows an error, and styles later fall back to their built-in colours if no
        ' valid theme is selected.
        If Offline Then
            'Importing Xml-File with Themes does not work in offline mode. Themes are loaded from file.
            If Not BExThemes.LoadFromFile(TempPath) Then   'SEC
                Call Message.Error("", RDCommon.GetTextFromBW("zzz", "BExThemes not persisted in: ", "", "", "", "") & TempPath)
                'No themes contained within file "\OfflineData\Setup.xml"
                'Open Analyzer online!
            End If
        Else
            ' If Logon() fails, no themes are loaded and no message is shown here.
            If Logon() Then  'SEC - checks Logon()
                'Only loads themes if currently not loaded (SEC)
                BExThemes.LoadFromBackend()

                If DebugMode Then
                    ' Writes the themes to the same TempPath location the offline branch reads
                    ' from, so an online debug session leaves theme data behind for later offline
                    ' runs.
                    BExThemes.SaveToFile(TempPath) 'same folder as Setup.xml (SEC)
                End If
            End If
        End If
    End Sub

    Public Sub initStyles()
        Dim lDefaultHeadCellStyle As RDCellStyle
        Dim lDefaultHeadTextStyle As RDTextStyle
        Dim lDefaultFootCellStyle As RDCellStyle
        Dim lDefaultFootTextStyle As RDTextStyle
        Dim lDefaultDetailCellStyle As RDCellStyle
        Dim lDefaultDetailTextStyle As RDTextStyle
        Dim lTheme As Boolean

        ' The theme is used only if one is selected and all three styles it provides for head,
        ' foot and detail have a font name.
        lTheme = userSelectedTheme IsNot Nothing

        'C Styles
        If lTheme AndAlso (Not CheckThemeConsistency(userSelectedTheme.Styles(BExTheme.BExStyle.C_Style)) OrElse _
             Not CheckThemeConsistency(userSelectedTheme.Styles(BExTheme.BExStyle.O_Style)) OrElse _
              Not CheckThemeConsistency(userSelectedTheme.Styles(BExTheme.BExStyle.MR_Left_Style))) Then
            lTheme = False
        End If

        'DefaultHeadCellStyle
        lDefaultHeadCellStyle = New RDCellStyle(True, RDbFormat.eStyleContext.Head, "DefaultHeadCell")
        lDefaultHeadTextStyle = New RDTextStyle(True, RDbFormat.eStyleContext.Head, "DefaultHeadText")

        ' The fixed colours are applied first, and SwitchTheme then overrides them when the theme
        ' is valid. Head styles take O_Style, foot styles take C_Style, and detail styles take
        ' MR_Left_Style.
        lDefaultHeadCellStyle.BackgroundColor = Color.LightGray
        lDefaultHeadTextStyle.TextColor = Color.Black
        If lTheme Then
            lDefaultHeadCellStyle.SwitchTheme(Nothing, userSelectedTheme.Styles(BExTheme.BExStyle.O_Style))
            lDefaultHeadTextStyle.SwitchTheme(Nothing, userSelectedTheme.Styles(BExTheme.BExStyle.O_Style))
        End If
        DefaultHeadCellStyle = lDefaultHeadCellStyle
        ' Registering each default style in RDFormats puts it into the serialized Formats section.
        ' SerializeReport asserts that every DefaultStyle reference in the XML can be found there.
        RDReportCommon.RDFormats.AddFormat(DefaultHeadCellStyle)
        DefaultHeadTextStyle = lDefaultHeadTextStyle
        RDReportCommon.RDFormats.AddFormat(DefaultHeadTextStyle)

        lDefaultFootCellStyle = New RDCellStyle(True, RDbFormat.eStyleContext.Foot, "DefaultFootCell")
        lDefaultFootTextStyle = New RDTextStyle(True, RDbFormat.eStyleContext.Foot, "DefaultFootText")

        lDefaultFootCellStyle.BackgroundColor = Color.LightYellow
        lDefaultFootTextStyle.TextColor = Color.Black
        If lTheme Then
            lDefaultFootCellStyle.SwitchTheme(Nothing, userSelectedTheme.Styles(BExTheme.BExStyle.C_Style))
            lDefaultFootTextStyle.SwitchTheme(Nothing, userSelectedTheme.Styles(BExTheme.BExStyle.C_Style))
        End If

        DefaultFootCellStyle = lDefaultFootCellStyle
        RDReportCommon.RDFormats.AddFormat(DefaultFootCellStyle)
        DefaultFootTextStyle = lDefaultFootTextStyle
        RDReportCommon.RDFormats.AddFormat(DefaultFootTextStyle)

        lDefaultDetailCellStyle = New RDCellStyle(True, RDbFormat.eStyleContext.Detail, "DefaultDetailCell")
        lDefaultDetailTextStyle = New RDTextStyle(True, RDbFormat.eStyleContext.Detail, "DefaultDetailText")

        lDefaultDetailCellStyle.BackgroundColor = Color.LightBlue
        lDefaultDetailTextStyle.TextColor = Color.Black
        If lTheme Then
            lDefaultDetailCellStyle.SwitchTheme(Nothing, userSelectedTheme.Styles(BExTheme.BExStyle.MR_Left_Style))
            lDefaultDetailTextStyle.SwitchTheme(Nothing, userSelectedTheme.Styles(BExTheme.BExStyle.MR_Left_Style))
        End If
        DefaultDetailCellStyle = lDefaultDetailCellStyle
        RDReportCommon.RDFormats.AddFormat(DefaultDetailCellStyle)
        DefaultDetailTextStyle = lDefaultDetailTextStyle
        RDReportCommon.RDFormats.AddFormat(DefaultDetailTextStyle)
    End Sub

    Private Function CheckThemeConsistency(ByVal iBExStyle As BExSemanticStyle) As Boolean
        ' Only the font name is checked. The message reads userSelectedTheme.Name, so the caller
        ' must have made sure a theme is selected; initStyles does so through its lTheme test
        ' before calling.
        If iBExStyle.Font.FontName Is Nothing Then
            Message.Error("Initialization Error", _
                     "Font is not defined for Theme: " & userSelectedTheme.Name & vbNewLine & _
                      "Adjust Theme in BEx Analyzer")
            Return False
        End If
        Return True
    End Function

    Private Sub CreateTextElements()
        Dim lCellComponent As RDCellComponent
        Dim lSuppressEvents As Boolean

        ' The earlier value is saved and restored, not reset to False, so a caller that already
        ' suppresses events (for example LoadQuery through InitReport) keeps them suppressed
        ' afterwards.
        lSuppressEvents = SuppressEvents
        SuppressEvents = True

        ' Each of the ten text element types is created through a fresh parentless component; the
        ' component variable is simply reused for the next type.
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.querytechnicalname)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.queryname)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.infocube)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.duedatetime)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.author)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.lastchangesdatetime)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.lastchangesby)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.requestby)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.requestdatetime)
        lCellComponent = New RDCellComponent(Nothing)
        lCellComponent.CreateTextElement(RDCellComponent.eTextElementType.rollupdatetime)
        SuppressEvents = lSuppressEvents
    End Sub

    '<summary>
    'This function is called, if the option in the NewMenu "New Dataprovider with Section" was chosen.
    'The Dataprovider is selected by requesting OpenSaveServices. If not cancelled, the metedata will be retrieved,
    'a new report created, and a section for the dataprovider will be added in the ReportModelTree and the Layoutgrid. 
    'The same functional result can be achieved by "inserting" a new section.
    '</summary>
    Public Function InsertSectionWithDataProvider(Optional ByVal iQuery As RDQuery = Nothing) As Boolean
        Dim lRetval As Boolean
        ' eQuery is passed ByRef, so when the caller gave no query, iQuery afterwards holds the
        ' data provider chosen in the dialog, already added to QueryCollection.
        lRetval = LoadQueryAndAddToCollectionIfQuerySupported(iQuery)
        If lRetval Then
            Log.Trace.Assert(iQuery IsNot Nothing, "No information provided")
            If mReport Is Nothing Then
                ' With no report yet, LoadQuery builds a whole new report from the query's name
                ' and flags. It runs InitReport and constructs its own RDQuery instead of reusing
                ' iQuery.
                LoadQuery(iQuery.QueryName, Offline, iQuery.IsQueryView)
            Else
                ' With an open report, the query only gets a new block inside it.
                mReport.InsertQueryBlock(iQuery)
            End If
        End If
        Return lRetval
    End Function

    '<summary>
    'This function is called, if the option in the NewMenu "New Dataprovider without Section" was chosen.
    'The Dataprovider is selected by requesting OpenSaveServices. If not cancelled, the metedata will be retrieved,
    'and the fieldcatalog and filterbar elements will be generated (name with convention <query name>).
    '</summary>
    Public Function InsertDataProviderWithoutSection(Optional ByVal iQuery As RDQuery = Nothing) As RDQuery
        ' Stays Nothing when the dialog is cancelled or the query is unsupported, so callers test
        ' the result for Nothing rather than a flag.
        Dim lRetVal As RDQuery
        Dim lSuccess As Boolean
        lSuccess = LoadQueryAndAddToCollectionIfQuerySupported(iQuery)
        If lSuccess Then
            Log.Trace.Assert(iQuery IsNot Nothing, "No information provided")
            CreateBlockAndGenerateCatalogBWFieldsAndFilterElementsForQuery(iQuery, False)
            lRetVal = iQuery
        End If
        Return lRetVal
    End Function

    Private Function LoadQueryAndAddToCollectionIfQuerySupported(ByRef eQuery As RDQuery) As Boolean
        ' When no query is passed in, the data provider dialog is shown. Cancel, a query with an
        ' empty name, or a query that is not valid for formatting all give False. Only a query
        ' that passes every check is added to QueryCollection.
        If eQuery Is Nothing Then
            eQuery = LoadQueryView("")
        End If

        If eQuery Is Nothing Then Return False
        If eQuery.QueryName = "" Then Return False

        If Not eQuery.IsQueryValidForFormatting Then Return False
        addToQueryCollection(eQuery)

        Return True
    End Function

    Public Sub LoadQuery(ByVal iQueryName As String, Optional ByVal iOffline As Boolean = False, Optional ByVal iIsQueryView As Boolean = False)
        Dim lQuery As RDQuery

        'Forbid refresh of GUI
        SuppressEvents = True

        ' Events are already suppressed here, so the status text is reported without triggering
        ' redraws of the half-built report.
        OnCurrentOperationChanged(RDCommon.GetTextFromBW("603", "Loading Query metadata...", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)

        Log.Push(Log.Level.Info, "LoadQuery Start: Query: " & iQueryName)
        '  Read Selected DataProvider from BW or File
        InitReport()

        ' With a non-empty name no dialog is shown; the query is built directly from the name and
        ' the view flag.
        lQuery = LoadQueryView(iQueryName, iIsQueryView)

        'Exit if Cancel was pressed.
        If lQuery Is Nothing Then
            ' Events are switched back on both on this cancel path and after a normal load, so the
            ' UI is never left suppressed.
            SuppressEvents = False
            Exit Sub
        End If

        ' If the query cannot be formatted, no report is created here. The rest of the method
        ' still runs and raises NewReport for whatever report mReport holds.
        If lQuery.IsQueryValidForFormatting Then CreateReport(lQuery)

        SuppressEvents = False

        '  Restore activity
        RaiseEvent NewReport()


        OnReportCreated(mReport)
        Log.Push(Log.Level.Info, "LoadQuery finished: Query: " & iQueryName)
        OnCurrentOperationChanged(RDCommon.GetTextFromBW("640", "Query Defintion was loaded.", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)
    End Sub

    ''' <summary>
    ''' iQueryType is the query-view flag. With an empty name, name, text and view flag come from
    ''' SelectDataprovider. Otherwise the text stays empty. A query whose name is empty after
    ''' construction, or any exception, gives Nothing.
    ''' </summary>
    Private Function LoadQueryView(ByVal iQueryName As String, Optional ByVal iQueryType As Boolean = False) As RDQuery
        Dim lIsQueryView As Boolean
        Dim lQuery As RDQuery
        Dim lQueryText As String

        Try
            Dim lQueryName As String = ""
            lQueryText = ""
            If iQueryName = "" Then
                If Not SelectDataprovider(lQueryName, lQueryText, lIsQueryView) Then
                    LoadQueryView = Nothing
                    Exit Function
                Else
                    lQuery = New RDQuery(lQueryName, lQueryText, lIsQueryView)
                End If
            Else
                lQuery = New RDQuery(iQueryName, lQueryText, iQueryType)
            End If

            If lQuery.QueryName = "" Then lQuery = Nothing

            LoadQueryView = lQuery
        Catch rExc As Exception
            Log.Trace.Exception(rExc)
            'For very few cases the assertion might fail, then return Nothing
            LoadQueryView = Nothing
        End Try
    End Function

    Public Function SelectDataprovider(ByRef eQueryName As String, ByRef eQueryText As String, ByRef eIsQueryView As Boolean) As Boolean
        If Offline Then
            ' Offline selection returns only the name; eQueryText and eIsQueryView keep their
            ' incoming values.
            Return SelectDPOffline(eQueryName)
        End If
        Try

            ' The wait cursor is turned off again on every exit path below, including the failure
            ' paths.
            SetMouseCursor(True)

            '  Initialize Connection
            If Not CommunicationFactory.Connected Then
                CommunicationFactory.LogOn(Nothing, False, -1)
            End If

            Dim lOpenSaveServices As IOSServicesProvider
            lOpenSaveServices = OSServicesFactory.GetOpenSaveServicesProvider(OSDataProvType.BCS_NavigationLayer) 'BICS
            Dim lResult As OSOpenResult = Nothing

            ' While a recorded trace is being replayed, no dialog is shown; the name is taken from
            ' the trace input instead.
            If Not RDCommon.Trace.Runner.TraceIsRunning Then
                Try
                    Dim lMessages As BExMessages = Nothing
                    ' The dialog offers both queries and query views, with the designer's form as
                    ' owner. An exception in the dialog counts as a cancelled selection.
                    lResult = lOpenSaveServices.OpenObject(BExObjectType.Query, _
                                    New BExObjectType() {BExObjectType.Query, _
                                                        BExObjectType.QueryView}, _
                                    Me.RDControl.FindForm, _
                                    RDCommon.GetTextFromBW("211", "Select Dataprovider", "", "", "", ""), lMessages)
                Catch rExc As Exception
                    Log.Trace.Exception(rExc, "Open Save Services Failure")
                    SetMouseCursor(False)
                    Return False
                End Try

                Call RDReportCommon.Controller.RDControl.Refresh()
                SetMouseCursor(False)
                ' A Nothing result means the user cancelled. A result without a technical name is
                ' reported as an error. Both give False and leave the ByRef outputs unchanged.
                If lResult IsNot Nothing Then
                    If lResult.SelectedObjectInfo.ObjTechName = "" Then
                        Call Message.Error(RDCommon.GetTextFromBW("211", "Insert Dataprovider", "", "", "", ""), RDCommon.GetTextFromBW("704", "Technical name missing.", "", "", "", ""))
                        Return False
                    Else
                        eQueryName = lResult.SelectedObjectInfo.ObjTechName
                        eQueryText = lResult.SelectedObjectInfo.ObjText
                    End If
                Else
                    Return False
                End If
                ' The selected object type sets the view flag. A Query gives False, and either
                ' query-view type gives True. Any other type leaves eIsQueryView unchanged and
                ' reaches Log.Trace.Fail.
                If lResult.SelectedObjectInfo.ObjType = BExObjectType.Query Then
                    eIsQueryView = False
                ElseIf (lResult.SelectedObjectInfo.ObjType = BExObjectType.QueryView) Or _
                       (lResult.SelectedObjectInfo.ObjType = BExObjectType.QueryView_AllOLAPContext) Then
                    eIsQueryView = True
                Else
                    Log.Trace.Fail("not supported", "")
                End If
            Else 'during tracerun the data are known in advance
                ' During a trace run the same input string serves as both the query name and the
                ' query text.
                eQueryName = Log.Trace.Unit.InputString
                eQueryText = Log.Trace.Unit.InputString
            End If
            SetMouseCursor(False)
            Return True
        Catch ex As Exception
            Log.Debug.Exception(ex)
            SetMouseCursor(False)
            Return False
        End Try
    End Function

    Private Function SelectDPOffline(ByRef eQueryName As String) As Boolean
        Dim lOpenFiledialog As New OpenFileDialog
        Dim lPos As Int32
        'In UnitTests the fileDialog may not be opened. Take only the filename from the InputString
        If Log.Trace.UnitTestsMode Then  'fileDialog may not be opened during unit tests
            ' Unit tests must not open a dialog, so the name comes straight from the trace input
            ' and the call always succeeds.
            eQueryName = Log.Trace.Unit.InputString
            Return True
        End If

        lOpenFiledialog.InitialDirectory = TempPath & "Queries\"
        lOpenFiledialog.Filter = "XML Doucments (*.xml)|*.xml|All Files (*.*)|*.*"

        '(Re-)Load Query from Files
        If lOpenFiledialog.ShowDialog(RDReportCommon.Controller.RDControl) = Windows.Forms.DialogResult.OK Then
            Call RDReportCommon.Controller.RDControl.Refresh()
            ' The name is cut out of the chosen path. It starts after "Queries\" plus the five
            ' characters of "BICS_", and the trailing ".xml" is dropped. For example,
            ' ...\Queries\BICS_MYQUERY.xml gives MYQUERY.
            lPos = InStr(lOpenFiledialog.FileName, "Queries\")
            eQueryName = Mid(lOpenFiledialog.FileName, lPos + Len("Queries\") + Len("BICS_"))
            eQueryName = Left(eQueryName, Len(eQueryName) - Len(".xml"))
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub UpdateStaticQueryFields(Optional ByVal iOldDataprovider As RDQuery = Nothing)
        Dim lMessageOK As String
        Dim lCaption As String
        Dim lReason As String
        Dim lNewQuery As RDQuery = Nothing
        Dim lBW_ID() As String
        Try
            ' A report that already exists on the backend is first saved as a backup under a dated
            ' name (SaveToBackendInt with iBackup), before its query is replaced.
            If Not Report.IsNew Then SaveToBackendInt(True)
            'Get the name of the DataProvider to use
            If Log.Trace.UnitTestsMode Then
                ' Unit test input has the form <query_name>\<YES or NO>. The first part renames
                ' the old data provider, and the second stays as input for the later Yes/No
                ' question. iOldDataprovider must therefore be passed in this mode.
                lBW_ID = Log.Trace.Unit.InputString.Split("\"c)
                If lBW_ID.Length = 2 Then
                    iOldDataprovider.QueryName = lBW_ID(0)
                    Log.Trace.Unit.InputString = lBW_ID(1)
                Else
                    Throw New Exception("Wrong argumentsexception. Should be: <query_name>\<YES or NO>")
                End If
            End If
            ' LoadNewQuery fills iOldDataprovider from the current selection when it was Nothing.
            ' The caption and the id swap below depend on that.
            lNewQuery = LoadNewQuery(iOldDataprovider)
            Log.Debug.Assert(lNewQuery IsNot Nothing, "DP Check: Query is not set!", "")

            If lNewQuery Is Nothing Then
                Call Message.Error(RDCommon.GetTextFromBW("900", "Check Dataprovider...", "", "", "", ""), RDCommon.GetTextFromBW("708", "Error when loading Query Metadata", "", "", "", ""))
                Exit Sub
            End If


            lCaption = RDCommon.GetTextFromBW("901", "Query Definition of &1 has changed.", iOldDataprovider.QueryName, "", "", "")
            lReason = RDCommon.GetTextFromBW("903", "Dataprovider is not compatible with current report design.", "", "", "", "")

            'Are there any changes that do not effect the formatting?
            'Structure must not be changed. For variables and Zeroexcl. KF, no Presentation must be added
            lMessageOK = lNewQuery.QueryName & ":" & vbNewLine & RDCommon.GetTextFromBW("909", "New structure elements will be added to the field catalog", "", "", "", "")

            'Aufbau der Message.Errors Reihenfolge beachten!
            If lNewQuery.QueryType <> RDQuery.eQueryType.Static Then
                ' Only static queries can be refreshed in place. The freshly loaded copy was
                ' already added to QueryCollection, so each rejection removes it again before
                ' leaving.
                Message.Warning(lCaption, lReason)
                QueryCollection.Remove(lNewQuery.QueryId)
                Exit Sub
            End If
            ' A key figure structure that has moved to another axis would break the existing
            ' layout, so such a query is rejected the same way.
            If lNewQuery.KeyFigDimension.Axis <> iOldDataprovider.KeyFigDimension.Axis Then
                Message.Warning(RDCommon.GetTextFromBW("901", "Query Definition of &1 has changed.", iOldDataprovider.QueryName, "", "", ""), RDCommon.GetTextFromBW("903", "Dataprovider is not compatible with current report design.", "", "", "", ""))
                QueryCollection.Remove(lNewQuery.QueryId)
                Exit Sub
            End If

            If Message.QuestionYesNo(RDCommon.GetTextFromBW("960", "Update Query?", "", "", "", ""), lMessageOK) = MsgBoxResult.Yes Then
                ' The field catalog and filter elements are generated while the new query still
                ' has its own id, before it takes over the old one.
                CreateBlockAndGenerateCatalogBWFieldsAndFilterElementsForQuery(lNewQuery, False)
                'Replace the oldQuery and remember the corresponding block

                QueryCollection.Remove(lNewQuery.QueryId)
                ' The new query is taken out under its own id, given the old query's id, and
                ' stored in place of the old query. Blocks that refer to that id now see the new
                ' definition.
                lNewQuery.QueryId = iOldDataprovider.QueryId
                QueryCollection.Remove(iOldDataprovider.QueryId)
                QueryCollection.Add(lNewQuery.QueryId, lNewQuery)

                Report.IsModified = True 'Block is modified if no formatting is possible, but this will be handled later
                'Delete Elements not contained in the new DP
                RDReportCommon.Report.DeleteFieldsRemovedFromDP(lNewQuery) 'Deletes zeroexcl elements set to hidden
                ' Fields the new query no longer delivers have just been deleted, so the field
                ' catalog and the data provider view are redrawn together.
                OnElementChanged(RDCommon.RedrawMode.FieldCatalog Or RDCommon.RedrawMode.DataProviderView, Nothing, Nothing)    'Update Fieldcatalog and DPView
            Else
                ' On No, the old query stays in use and the temporary copy is discarded.
                QueryCollection.Remove(lNewQuery.QueryId)
            End If
        Catch ex As Exception
            ' The temporary query is removed on failure too, so an exception never leaves an extra
            ' entry in QueryCollection.
            If lNewQuery IsNot Nothing Then QueryCollection.Remove(lNewQuery.QueryId)
            Log.Trace.Exception(ex, "Error in UpdateStaticQueryFields")
        End Try
    End Sub

    Private Function LoadNewQuery(ByRef eOldQuery As RDQuery) As RDQuery
        Dim lIsQueryView As Boolean
        Dim lNewQuery As RDQuery
        Dim lCurrentSelection As RDbElement
        Dim lQueryName As String
        Dim lQueryText As String

        ' The current selection is read even when a query is passed in, so pRDControl and its
        ' MainDocument must be available.
        lCurrentSelection = pRDControl.MainDocument.CurrentSelection
        If eOldQuery Is Nothing Then
            If (lCurrentSelection IsNot Nothing) AndAlso (lCurrentSelection.GetCorrespondingBlock IsNot Nothing) Then
                ' Without an explicit query, the block of the selected element supplies it. With
                ' no selection or no block, the method returns Nothing.
                eOldQuery = lCurrentSelection.GetCorrespondingBlock.Query
            End If
            If eOldQuery Is Nothing Then Return Nothing
        End If
        lQueryName = eOldQuery.QueryName
        lQueryText = eOldQuery.QueryText
        lIsQueryView = eOldQuery.IsQueryView
        ' The query is built again from the old one's name, text and view flag, so the definition
        ' is read anew rather than copied. An empty name afterwards means the load failed.
        lNewQuery = New RDQuery(lQueryName, lQueryText, lIsQueryView)

        If lNewQuery.QueryName = "" Then
            lNewQuery = Nothing
        Else
            'Replace the oldQuery and remember the corresponding block
            addToQueryCollection(lNewQuery)
        End If

        Return lNewQuery
    End Function

    Private Function SelectReport(ByRef eReportName As String) As Boolean

        SetMouseCursor(True)

        If Not CommunicationFactory.Connected Then
            CommunicationFactory.LogOn(Nothing, False, -1)
        End If

        Dim lOpenSaveServices As IOSServicesProvider
        Dim lResult As OSOpenResult

        lOpenSaveServices = OSServicesFactory.GetOpenSaveServicesProvider(OSDataProvType.BCS_NavigationLayer) 'BICS

        Try
            Log.Push(Log.Level.Info, "Start Open Save Services")

            Dim lMessages As BExMessages = Nothing
            ' Same open-dialog pattern as SelectDataprovider, but limited to reports and with no
            ' list of object types. An exception, a cancelled dialog or an empty technical name
            ' all give False.
            lResult = lOpenSaveServices.OpenObject(BExObjectType.Report, _
                            Nothing, Me.RDControl.FindForm, RDCommon.GetTextFromBW("021", "Open Report", "", "", "", ""), lMessages)
        Catch rExc As Exception
            Log.Trace.Exception(rExc, "Open Save Services Failure")
            SetMouseCursor(False)
            Return False
        End Try

        Call pRDControl.Refresh()

        Log.Push(Log.Level.Info, "Open Save Services Return")

        SetMouseCursor(False)

        If lResult IsNot Nothing Then
            If lResult.SelectedObjectInfo.ObjTechName = "" Then
                Call Message.Error(RDCommon.GetTextFromBW("203", "Load ...", "", "", "", ""), RDCommon.GetTextFromBW("704", "No technical name specified", "", "", "", ""))
                Return False
            Else : eReportName = lResult.SelectedObjectInfo.ObjTechName
            End If
        Else : Return False
        End If

        Return True
    End Function

    Public Sub CreateReport(Optional ByVal iQuery As RDQuery = Nothing, Optional ByVal iAskForSave As Boolean = True)
        Dim lSuppressEvents As Boolean
        ' The caller's SuppressEvents value is restored on both exit paths, so nested use keeps
        ' events suppressed.
        lSuppressEvents = SuppressEvents
        SuppressEvents = True

        OnCurrentOperationChanged(RDCommon.GetTextFromBW("033", "Loading report...", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)

        If Not mReport Is Nothing Then
            If iAskForSave Then
                ' If the user cancels the save question for the open report, nothing is replaced.
                ' With iAskForSave False, the existing report is simply replaced without closing
                ' or unlocking it.
                If Not CloseReportWithSaveCheck() Then
                    SuppressEvents = lSuppressEvents
                    Exit Sub
                End If
            End If
        Else
            ' With no report yet, the shared state is initialized here; an existing report is
            ' instead reset by CloseReport through InitReport.
            InitReport()
        End If

        If iQuery IsNot Nothing Then
            ' A query-based report takes the query's technical name and text as its own name and
            ' description, and its query is registered in QueryCollection.
            mReport = New RDReport(Me, iQuery)
            mReport.TechName = iQuery.QueryName
            mReport.Description = iQuery.QueryText
            addToQueryCollection(iQuery)
        Else
            mReport = New RDReport(Me, RDCommon.GetTextFromBW("415", "NEW_REPORT", "", "", "", ""), RDCommon.GetTextFromBW("414", "New Report", "", "", "", ""))
        End If

        OnCurrentOperationChanged(RDCommon.GetTextFromBW("034", "Loading report finished", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)
        SuppressEvents = lSuppressEvents

        RaiseEvent NewReport()
        ' Forcing a collection right after the report is replaced frees the memory of the old
        ' report model.
        Call System.GC.Collect()
    End Sub

#End Region

#Region "Open/Save/New/Close/Delete"

    Public Sub CloseReport()
        Log.Push(Log.Level.Info, "Close Report") 'INFO

        If Not Offline Then
            Dim lUnLockSuccessful As Boolean
            '  Unlock Report
            If Report.IsNew Then 'Was never saved...
                ' A report that was never saved holds no backend lock, so it counts as unlocked.
                lUnLockSuccessful = True
            Else
                ' The report is cleared only after its lock is released. If unlocking fails, the
                ' report stays open and only warnings are logged.
                lUnLockSuccessful = ReleaseLock(Report.TechName)
                If lUnLockSuccessful Then
                    lUnLockSuccessful = True
                Else
                    Log.Push(Log.Level.Warning, "Could not unlock report: " & Report.TechName) 'WARNING 
                    lUnLockSuccessful = False
                End If
            End If

            '  Close
            If lUnLockSuccessful Then
                ' Raised before Clear so that the UI can still find the window by the report's
                ' technical name.
                RaiseEvent BeforeReportClose(Report.TechName)

                Report.Clear()
                InitReport()
            Else
                Log.Push(Log.Level.Warning, "Could not unlock report: " & Report.TechName) 'WARNING 
            End If
        Else
            ' Offline there are no locks, so the report is cleared and reset at once.
            Report.Clear()
            InitReport()
        End If
    End Sub

    Public Sub LoadReportFromLib()

    End Sub

    'Builds the formatted report XML (formats, query metadata and report)
    Public ReadOnly Property SerializeReport() As System.Xml.XmlDocument
        Get
            ' Builds the document fresh on every read. A Formatted_Report root holds an optional
            ' comment, the Version, the Formats, the QueryMetaData and the Report node, the same
            ' order DeserializeInt reads them back.
            SerializeXMLDocument = New System.Xml.XmlDocument
            'Grundstruktur aufbauen

            Dim lFormatsParent As System.Xml.XmlElement

            Dim lStyleSemantiken As XmlNodeList
            Dim lXMLStyleSemantikElement As XmlNode

            Dim lStyleTextSemantiken As XmlNodeList
            Dim lXMLStyleTextSemantikElement As XmlNode

            Dim lRDComment As XmlComment
            Dim lRDVersion As XmlElement

            lFormatsParent = SerializeXMLDocument.CreateElement("Formatted_Report")

            ' The generator comment carries the assembly version. It is left out in unit test mode
            ' so that outputs from different builds compare equal.
            If Not Log.Trace.UnitTestsMode Then
                lRDComment = SerializeXMLDocument.CreateComment("BEx Report Designer" & RDCommon.RDAssemblyVersion)
                lFormatsParent.AppendChild(lRDComment)
            End If

            ' The version depends on which features the report uses. It is set globally while the
            ' nodes are written, so the serializers write that format, and it is set back to 31 at
            ' the end.
            pSaveVersion = DetermineVersion()
            RDReportCommon.Version = pSaveVersion
            lRDVersion = SerializeXMLDocument.CreateElement("Version")
            lRDVersion.InnerText = CStr(pSaveVersion)
            lFormatsParent.AppendChild(lRDVersion)
            lFormatsParent.AppendChild(RDReportCommon.RDFormats.GetSerializedNode)
            lFormatsParent.AppendChild(RDReportCommon.GetSerializedNode)
            lFormatsParent.AppendChild(mReport.GetSerializedNode) 'Creates the class structure in XML
            SerializeXMLDocument.AppendChild(lFormatsParent)

            'Nur damit die Inhalte geprüft werden..
            lStyleSemantiken = SerializeXMLDocument.SelectNodes(".//CellStyle/DefaultStyle")
            ' The checks make sure that every non-empty DefaultStyle reference in a cell or text
            ' style points to a format in RDFormats and to a Guid written under Formats in this
            ' document.
            For Each lXMLStyleSemantikElement In lStyleSemantiken
                If lXMLStyleSemantikElement.InnerText <> String.Empty Then
                    Log.Debug.Assert(lXMLStyleSemantikElement.InnerText.Length = 25, "Must be guid", "")
                    Log.Debug.Assert(RDReportCommon.RDFormats.ContainsKey(lXMLStyleSemantikElement.InnerText), "No information provided", "")
                    Log.Debug.Assert(lFormatsParent.SelectSingleNode("./Formats/CellStyle/Guid[contains(.,'" & lXMLStyleSemantikElement.InnerText & "')]") IsNot Nothing, "Node must be saved in XML", "")
                End If
            Next

            lStyleTextSemantiken = SerializeXMLDocument.SelectNodes(".//TextStyle/DefaultStyle")
            For Each lXMLStyleTextSemantikElement In lStyleTextSemantiken
                If lXMLStyleTextSemantikElement.InnerText <> String.Empty Then
                    Log.Debug.Assert(lXMLStyleTextSemantikElement.InnerText.Length = 25, "Must be guid", "")
                    Log.Debug.Assert(RDReportCommon.RDFormats.ContainsKey(lXMLStyleTextSemantikElement.InnerText), "No information provided", "")
                    Log.Debug.Assert(lFormatsParent.SelectSingleNode("./Formats/TextStyle/Guid[contains(.,'" & lXMLStyleTextSemantikElement.InnerText & "')]") IsNot Nothing, "Node must be saved in XML", "")
                End If
            Next
            RDReportCommon.Version = 31
            Return SerializeXMLDocument
        End Get
    End Property

    Public Function SerializeElement(ByVal iElement As RDbElement) As System.Xml.XmlElement
        Dim lXMLFormatsParent As System.Xml.XmlElement
        ' The serialized element gets the complete Formats section appended, not only the formats
        ' it uses, so the fragment can be read on its own.
        lXMLFormatsParent = iElement.GetSerializedNode
        lXMLFormatsParent.AppendChild(RDReportCommon.RDFormats.GetSerializedNode)
        Return lXMLFormatsParent

    End Function

    Public Sub Deserialize_Report(ByVal lFileName As String)
        Dim lReportName As String
        ' The base file name becomes the report name. The part after the last backslash is taken
        ' and four characters are dropped for the extension, so dir\Rep1.xml gives Rep1.
        lReportName = Right(lFileName, Len(lFileName) - InStrRev(lFileName, "\"))
        lReportName = Mid(lReportName, 1, Len(lReportName) - 4)
        Deserialize_Report(lFileName, lReportName)
    End Sub

    Public Sub Deserialize_Report(ByVal lFileName As String, ByVal lReportName As String) 'Wird von der Open Report Methode benötigt.
        ' A new report object with this name and a fixed description is created before the file is
        ' read; DeserializeInt then fills it.
        mReport = New RDReport(Me, lReportName, "deserialized Report")

        Dim lLineString As String
        Using lReader As System.IO.StreamReader = System.IO.File.OpenText(lFileName)
            lLineString = lReader.ReadToEnd
        End Using

        DeSerialize(lLineString)
    End Sub

    Private Function DeSerialize(ByVal iXMLString As String) As Boolean
        Try
            ' Any exception while parsing or rebuilding is logged and shown as a load error; the
            ' method then returns False instead of throwing.
            Return DeserializeInt(iXMLString)
        Catch rExc As Exception
            Log.Debug.Exception(rExc)
            Call Message.Error(RDCommon.GetTextFromBW("203", "Load ...", "", "", "", ""), RDCommon.GetTextFromBW("701", "Error when loading Report XML", "", "", "", ""))
            Return False
        End Try
    End Function

    Private Function DeserializeInt(ByVal iXMLstring As String) As Boolean
        Dim lFormats As Xml.XmlNode
        Dim lXMLVersion As Xml.XmlNode
        Dim lLockInitialValue As Boolean

        Log.Push(Log.Level.Info, "Load XML") 'INFO
        ' With no resolver, LoadXml does not fetch external resources such as DTDs referenced by
        ' the document.
        SerializeXMLDocument.XmlResolver = Nothing
        SerializeXMLDocument.LoadXml(iXMLstring)

        Log.Push(Log.Level.Info, "Deserialize Report") 'INFO
        ' In online debug sessions, a copy of the loaded XML is written to TempPath\Reports under
        ' the report's technical name, the folder LoadReportOffline later opens.
        If DebugMode AndAlso Not Offline Then
            'Store additional Reportfile in tmp-Directory
            CreatePathFN(TempPath & "Reports") 'Ensures the existence of the Folder.
            SerializeXMLDocument.Save(TempPath & "Reports\" & Report.TechName & ".xml")
        End If


        '  Deserialize Formats and Metadata 

        'Load Version of the Formatting Report
        lFormats = SerializeXMLDocument.SelectSingleNode("Formatted_Report")
        ' Without a Formatted_Report root, nothing can be read and the method returns False.
        If lFormats Is Nothing Then
            Message.Error("", RDCommon.GetTextFromBW("701", "Error when loading Report XML.", "", "", "", ""))
            Return False
        End If
        lXMLVersion = lFormats.SelectSingleNode("Version")
        If lXMLVersion IsNot Nothing Then
            ' Offline or during a trace replay, the version is taken from the XML. Online,
            ' LoadReport has already set LoadVersion from the backend header, and the XML value is
            ' only asserted to match.
            If Offline Or RDCommon.Trace.Runner.TraceIsRunning Then Report.LoadVersion = GetVersionNumberFromString(lXMLVersion.InnerText)
            If Not Log.Trace.UnitTestsMode Then Log.Trace.Assert(Report.LoadVersion = GetVersionNumberFromString(lXMLVersion.InnerText), "Report Version inside XML not the same as in Header Table")
        End If
        ' Setting the global version to the report's version lets the format and report readers
        ' handle older layouts; it is reset to 31 once reading is done.
        RDReportCommon.Version = Report.LoadVersion

        lLockInitialValue = SuppressEvents
        SuppressEvents = True

        ' Formats are read before the query metadata and the report, so that elements read later
        ' can resolve the formats and queries they reference.
        RDReportCommon.RDFormats.Deserialize(lFormats.SelectSingleNode("Formats"))
        RDReportCommon.Deserialize(DirectCast(lFormats.SelectSingleNode("QueryMetaData"), XmlElement))

        Log.Push(Log.Level.Info, "Deserialize Report Start")
        mReport.Deserialize(DirectCast(lFormats.SelectSingleNode("Report"), XmlElement))
        Log.Push(Log.Level.Info, "Deserialize Report End")
        SerializeXMLDocument = Nothing

        RDReportCommon.Version = 31

        ' Language-dependent texts are applied only after the structure exists, using the rows
        ' LoadReport placed in pErptTexts.
        UpdateReportTexts()
        SetReportTexts(pErptTexts)  'SEC

        SuppressEvents = lLockInitialValue

        RaiseEvent NewReport()
        Return True
    End Function

    '<summary> Loads or Reloads a report from BW backend and updates the GUI-Areas </summary>
    Public Sub LoadReport()
        Dim lRetval As Boolean 'Dient der Ablaufsteuerung
        Dim lReportName As String

        lReportName = ""

        Log.Push(Log.Level.Info, "Load Report")

        If Not Offline Then
            ' A new report is chosen first. Only if that succeeds is the open report closed, after
            ' asking to save, and cancelling that question aborts the load.
            lRetval = SelectReport(lReportName)

            If lRetval = True Then
                If Not mReport Is Nothing Then
                    Log.Push(Log.Level.Info, "Close old Report")
                    If CloseReportWithSaveCheck() = False Then Exit Sub
                Else
                    InitReport()
                End If

                Log.Push(Log.Level.Info, "Load Report : " & lReportName)
                LoadReport(lReportName)
            End If
        Else
            ' Offline, reports are loaded from XML files through a file dialog instead.
            LoadReportOffline()
        End If

    End Sub

    '<summary> Gets the Report from BEx with the given name from the Model Manager. 
    '  After reading the data into z and x tables call Deserialize_Report</summary>
    Public Sub LoadReport(ByVal iReport As String)
        Dim lrsx_erptname As String = ""
        Dim lrsx_erpttext As String = ""
        Dim lrRSER_X_HEADER As New RSER_X_HEADER
        Dim lrRSER_X_TEXT As New RSER_X_TEXT
        Dim lrRSER_X_ERPTTEXTS As New RSER_X_ERPTTEXTSTable
        Dim lrRSER_X_ERPTXREF As New RSER_X_ERPTXREFTable
        Dim lxml As String = ""
        Dim lSubrc As Int32
        Dim lErrorMessage As String = ""
        Dim lrBICS_PROV_T_MESSAGE As New BICS_PROV_T_MESSAGE
        Dim lIPAR As New RSER_IPAR_OBJGET
        Dim lEPAR As New RSER_EPAR_OBJGET

        SetMouseCursor(True)

        Log.Push(Log.Level.Output, "Info: Loading Report: '" & iReport & "'")

        ' The old report is cleared and dropped before any backend access, so a failed load below
        ' ends in a fresh blank report, not the old one.
        If Not mReport Is Nothing Then
            mReport.Clear()
            mReport = Nothing
        End If


        '  Init Report Data
        InitReport()

        ' The header and text rows are still empty at this point. Name and description are set
        ' from the backend's answer after the load succeeds.
        mReport = New RDReport(Me, lrRSER_X_HEADER.REPORT_ID, lrRSER_X_TEXT.TEXT)
        Try
            lIPAR.OBJID = iReport
            ' The first call only checks authorizations. Both display and change authorization are
            ' required, because the designer opens reports for editing.
            lIPAR.CHECK_AUTH_ONLY = "X"

            CommunicationFactory.RS_BEX_REPORT_RFC.RS_BEX_REPORT_LOAD_RFC _
                     (lIPAR, lxml, lrsx_erptname, lrRSER_X_HEADER, lrRSER_X_TEXT, lrsx_erpttext, lrRSER_X_ERPTTEXTS, lrRSER_X_ERPTXREF, lSubrc, lEPAR, lrBICS_PROV_T_MESSAGE, lErrorMessage)

            Dim lHandled As Boolean
            ' A non-zero return code means an error or missing authorization. Backend messages are
            ' shown when ProcessRFCMessages reports them, and a generic error otherwise.
            If lSubrc <> 0 Then 'Entweder Fehler oder keine Berechtigung
                Log.Push(Log.Level.Warning, "Berechtigungsprüfung nicht erfolgreich subrc = " & lSubrc)
                If ProcessRFCMessages(lErrorMessage) Then
                    lHandled = False
                    BExMessageGlobal.BExMsgBox(New BExMessages(lrBICS_PROV_T_MESSAGE, lSubrc = 0), RDCommon.GetTextFromBW("701", "Error when loading report", "", "", "", ""), RDReportCommon.BExRD, Nothing, False, "", lHandled)
                Else
                    Message.Error("Authority Check", RDCommon.GetTextFromBW("701", "Error when loading report", "", "", "", ""))
                End If
                SetMouseCursor(False)
                Exit Sub
            Else
                If lEPAR.DISPLAY_AUTH <> "X" Then
                    Message.Error("Error", RDCommon.GetTextFromBW("705", "No 'Display' Authorization for Report:", "", "", "", "") & " " & iReport)
                    SetMouseCursor(False)
                    Exit Sub
                End If
                If lEPAR.CHANGE_AUTH <> "X" Then
                    Message.Error("Error", RDCommon.GetTextFromBW("706", "No 'Change' Authorization for Report:", "", "", "", "") & " " & iReport)
                    SetMouseCursor(False)
                    Exit Sub
                End If
            End If

            'Now enqueue the report for changing
            lIPAR.CHECK_AUTH_ONLY = " "
            ' The second call loads the XML, texts and cross-references and locks the report for
            ' editing at the same time.
            lIPAR.ENQUEUE_MODE = "X"

            CommunicationFactory.RS_BEX_REPORT_RFC.RS_BEX_REPORT_LOAD_RFC _
                             (lIPAR, lxml, lrsx_erptname, lrRSER_X_HEADER, lrRSER_X_TEXT, lrsx_erpttext, lrRSER_X_ERPTTEXTS, lrRSER_X_ERPTXREF, lSubrc, lEPAR, lrBICS_PROV_T_MESSAGE, lErrorMessage)
            'Now no entry in grid is allowed
            If lSubrc <> 0 Then
                Log.Push(Log.Level.Warning, "Laden nicht erfolgreich subrc = " & lSubrc)
                If ProcessRFCMessages(lErrorMessage) Then
                    lHandled = False
                    BExMessageGlobal.BExMsgBox(New BExMessages(lrBICS_PROV_T_MESSAGE, lSubrc = 0), RDCommon.GetTextFromBW("701", "Error when loading report", "", "", "", ""), RDReportCommon.BExRD, Nothing, False, "", lHandled)
                Else
                    Message.Error("Error", RDCommon.GetTextFromBW("701", "Error when loading report", "", "", "", ""))
                End If
                ' A failed locked load ends in a blank new report, without asking to save.
                CreateReport(Nothing, True)
                SetMouseCursor(False)
                Exit Sub
            End If

        Catch rExc As Exception
            Log.Trace.Exception(rExc, "Error occured while loading Report via RFC!")
            Message.Error("Error", RDCommon.GetTextFromBW("701", "Error when loading report", "", "", "", ""))
            ' The report is marked as not new so that ReleaseLock's early exit for new reports
            ' cannot skip the dequeue of iReport.
            Report.IsNew = False
            ReleaseLock(iReport)
            CreateReport(Nothing, True)
            SetMouseCursor(False)
            Exit Sub
        End Try

        ' A version below 1 or above 31 is rejected. The lock taken by the second call is
        ' released, and a blank report replaces it.
        If Not CheckVersion(lrsx_erpttext) Then
            Report.IsNew = False
            ReleaseLock(iReport)
            CreateReport(Nothing, True)
            SetMouseCursor(False)
            Exit Sub
        End If

        Report.TechName = lrRSER_X_HEADER.REPORT_ID
        Report.Description = lrRSER_X_TEXT.TEXT
        Report.LoadVersion = GetVersionNumberFromString(lrsx_erpttext)

        ' The shared reference is set before deserialization, since parts of the model read the
        ' report through RDReportCommon.Report.
        RDReportCommon.Report = Report

        Report.IsNew = False
        pErptTexts = lrRSER_X_ERPTTEXTS '  Deserialize Report

        If Not DeSerialize(lxml) Then
            Report.IsNew = False
            ReleaseLock(iReport)
            CreateReport(Nothing, True)
        Else
            ' The query-view flags are corrected only after a successful deserialization, when the
            ' queries indexed by COUNTER are expected to be in QueryCollection.
            SetQueryViewFlag(lrRSER_X_ERPTXREF)
        End If
        Call pRDControl.UpdateReportModelTree()

        Log.Push(Log.Level.Output, "Info: Report Loaded Successfully: '" & Report.TechName & "'")

        SetMouseCursor(False)
    End Sub

    ''' <summary>
    ''' Each cross-reference row's COUNTER is used as an index into QueryCollection. TLOGO "ELEM"
    ''' marks a plain query, and any other value (SaveToBackendInt writes "QVIW") marks a query
    ''' view.
    ''' </summary>
    Private Sub SetQueryViewFlag(ByVal iDataProvXref As RSER_X_ERPTXREFTable)
        Dim lQuery As RDQuery
        Dim lDPXRef As RSER_X_ERPTXREF
        For Each lDPXRef In iDataProvXref
            lQuery = CType(QueryCollection(CInt(lDPXRef.COUNTER)), RDQuery)
            If lDPXRef.TLOGO = "ELEM" Then
                lQuery.IsQueryView = False
            Else
                lQuery.IsQueryView = True
            End If
        Next
    End Sub

    Private Sub SetReportTexts(ByVal iReportTexts As RSER_X_ERPTTEXTSTable)
        Dim lTexts As String
        Dim lKey As String = ""
        Dim lTextsTable As Hashtable
        Dim lTextComponentLocal As RDCellComponent
        Dim lTextComponentCentral As RDCellComponent

        lTexts = ""
        Try
            lTextsTable = GetTextsByLines(iReportTexts)
            ' Some texts may be missing in the logon language, so a different count is only logged
            ' and does not count as an error.
            If ReportTexts.Count <> lTextsTable.Count Then
                Log.Push(Log.Level.Info, "No. of Texts retrieved from Server (" & ReportTexts.Count & ") differs from no. of texts in Report (" & lTextsTable.Count & "). This may happen if not all texts are translated.")
            End If
            For Each lTextComponentLocal In ReportTexts.Values
                ' Local texts found by key get the text loaded from the server. Missing ones get
                ' the component's formatted untranslated default, so every local text ends up with
                ' a value.
                If lTextsTable.Contains(lTextComponentLocal.LangTextLocal.Key) Then 'Set existing text
                    lTextComponentLocal.SetLanguageText(lTextComponentLocal.LangTextLocal.Key, CStr(lTextsTable(lTextComponentLocal.LangTextLocal.Key)), "")
                Else 'Set text to untranslated default text
                    lTextComponentLocal.SetLanguageText(lTextComponentLocal.LangTextLocal.Key, lTextComponentLocal.FormatUntranslatedText(lTextComponentLocal.LangTextLocal.Key), "")
                End If
            Next
            For Each lTextComponentCentral In CommonComponents.Values
                Select Case lTextComponentCentral.CustomTextType
                    Case RDCellComponent.eCustomTextType.BExText
                        ' BEx texts are looked up by their central key and then set, with no
                        ' report name.
                        lTextComponentCentral.GetBExTextFromTable(lTextComponentCentral.LangTextCentral.Key, lTexts)
                        lTextComponentCentral.SetLanguageText(lTextComponentCentral.LangTextCentral.Key, lTexts, "")
                    Case RDCellComponent.eCustomTextType.ProgramText
                        ' Program texts come from the text pool, using the report name and key of
                        ' LangTextABAPReport. The formatted untranslated key is the fallback when
                        ' no text is found.
                        lTexts = BExTextPool.BWTextReport(lTextComponentCentral.LangTextABAPReport.ReportName, lTextComponentCentral.LangTextABAPReport.Key, _
                             lTextComponentCentral.FormatUntranslatedText(lTextComponentCentral.LangTextABAPReport.Key))
                        lTextComponentCentral.SetLanguageText(lTextComponentCentral.LangTextABAPReport.Key, lTexts, lTextComponentCentral.LangTextABAPReport.ReportName)
                End Select
            Next
        Catch ex As Exception
            Log.Debug.Exception(ex, "Error when retrieving lang. dep. texts according to logon language")
        End Try
    End Sub

    Private Function GetTextsByLines(ByVal iReportTexts As RSER_X_ERPTTEXTSTable) As Hashtable
        Dim lHashtable As New Hashtable
        Dim lLineno As Int32
        Dim lText As String = ""
        Dim lKey As String = ""
        ' The start value of 1000 makes the first row open a new text, as long as its ordinal is
        ' not above 1000.
        Dim lOldLine As Int32 = 1000
        Dim lTextObject As RSER_X_ERPTTEXTS

        Try
            For Each lTextObject In iReportTexts
                lLineno = CInt(lTextObject.TEXT_ORDNUMC)
                ' A new text starts whenever the ordinal does not go up. For example, rows
                ' (A,0,x), (A,1,y), (B,0,z) give A = x and y joined by a line break, and B = z.
                If lLineno <= lOldLine Then 'a new text starts
                    If lKey <> "" Then
                        lHashtable.Add(lKey, lText) 'Add the last key-text pair to the Hashtable
                    End If
                    'Int the current text
                    lKey = lTextObject.TEXT_KEY
                    lText = lTextObject.TEXT
                Else 'Next are the additional Linetexts
                    lText = lText & vbNewLine & lTextObject.TEXT
                End If
                lOldLine = lLineno
            Next
            ' The last text is only added after the loop, because no following row closes it.
            If lKey <> "" Then
                lHashtable.Add(lKey, lText) 'Add the last key-text pair to the Hashtable
            End If
            Return lHashtable
        Catch ex As Exception
            ' A duplicate key makes Hashtable.Add throw. The exception is logged, and the texts
            ' collected up to that point are returned.
            Log.Debug.Exception(ex)
            Return lHashtable
        End Try
    End Function

    Private Sub LoadReportOffline()
        Dim lOpenFiledialog As New OpenFileDialog
        Dim lXMLDocument As New XmlDocument
        Dim lReportFileName As String


        lOpenFiledialog.InitialDirectory = TempPath & "Reports\"
        lOpenFiledialog.Filter = "XML Doucments (*.xml)|*.xml|All Files (*.*)|*.*"

        '(Re-)Load Report from Files
        If lOpenFiledialog.ShowDialog(RDReportCommon.Controller.RDControl) = Windows.Forms.DialogResult.OK Then
            If Not mReport Is Nothing Then
                ' The old report's handlers are removed before it is dropped, so the discarded
                ' model can no longer raise events into the controller.
                mReport.RemoveEventHandlers()
                mReport = Nothing
            End If

            InitReport()

            lReportFileName = lOpenFiledialog.FileName

            ' Same base-name rule as Deserialize_Report: the part after the last backslash, minus
            ' four characters, becomes the report name.
            lReportFileName = Right(lReportFileName, Len(lReportFileName) - InStrRev(lReportFileName, "\"))
            lReportFileName = Mid(lReportFileName, 1, Len(lReportFileName) - 4)
            Deserialize_Report(lOpenFiledialog.FileName, lReportFileName)
            pRDControl.UpdateReportModelTree()
            ' Marked as existing so that later saves do not treat the file-based report as a new
            ' one.
            Report.IsNew = False
        End If
    End Sub

    '<summary> Write XMLDocument as File </summary>
    Public Sub SaveReportOffline()
        Dim lFilename As String

        'Write RI_XML file.
        lFilename = TempPath & "Reports_RI_V1_0\" + Report.TechName + ".xml"
        Write_RI_XML_To_File(lFilename, RI_XML_V1_0, False)

        'Write RI_XML file.
        lFilename = TempPath & "Reports_RI_V2_0\" + Report.TechName + ".xml"
        Write_RI_XML_To_File(lFilename, RI_XML_V2_0, False)

        'Write RD_XML
        lFilename = TempPath & "Reports\" + Report.TechName + ".xml"
        ' SerializeReport runs last and sets pSaveVersion, which is then copied into LoadVersion.
        ' The RI files are written first, without trimming, each into a folder created if missing.
        Write_RD_XML_ToFile(lFilename, SerializeReport, False)

        'Updates the version of the report in order to set the messages if the report must be re-serialized...
        Report.LoadVersion = pSaveVersion

    End Sub


    Private Sub Write_RI_XML_To_File(ByVal iFileName As String, ByVal iXMLDoc As XmlDocument, ByVal iCutGenerated As Boolean)
        ' The folder part is everything before the last backslash. A write failure is only logged,
        ' so the caller always continues.
        CreatePathFN(iFileName.Substring(0, iFileName.LastIndexOf("\"))) 'Ensures the existence of the Folder.
        Try
            If iCutGenerated Then
                ZZZRemoveChildren(iXMLDoc, "")
                ZZZRemoveGeneratedChildren(iXMLDoc, False)
            End If
            iXMLDoc.Save(iFileName)
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Works like Write_RI_XML_To_File; write errors are logged as a warning.
    ''' </summary>
    Private Sub Write_RD_XML_ToFile(ByVal iFilename As String, ByVal iXMLDoc As XmlDocument, ByVal iCutGenerated As Boolean)
        Dim lMessage As String

        ' Unlike Write_RI_XML_To_File, a failed write also logs a warning with the file name.
        CreatePathFN(iFilename.Substring(0, iFilename.LastIndexOf("\"))) 'Ensures the existence of the Folder.
        Try
            If iCutGenerated Then
                ZZZRemoveChildren(iXMLDoc, "")
                ZZZRemoveGeneratedChildren(iXMLDoc, False)

            End If
            iXMLDoc.Save(iFilename)
        Catch ex As Exception
            lMessage = ex.Message & vbNewLine & ex.StackTrace
            Log.Push(Log.Level.Warning, "Cannot write to file: " & iFilename)
            Log.Debug.Exception(ex)
        End Try
    End Sub

    Public Sub SaveToFile()
        Dim lReportFileName As String

        Try
            Dim lOpenFiledialog As New SaveFileDialog
            Dim lXMLDocument As New XmlDocument
            lOpenFiledialog.InitialDirectory = TempPath & "Reports\"
            lOpenFiledialog.Filter = "XML Doucments (*.xml)|*.xml|All Files (*.*)|*.*"

            If lOpenFiledialog.ShowDialog(RDReportCommon.Controller.RDControl) = Windows.Forms.DialogResult.OK Then
                Dim lXMLDoc As XmlDocument
                Dim lFileName As String
                lFileName = lOpenFiledialog.FileName
                ' The base name is everything before the last ".xml", so the chosen file name must
                ' contain that extension; otherwise Substring throws and the error is logged.
                lReportFileName = lFileName.Substring(0, lFileName.LastIndexOf(".xml"))

                lXMLDoc = SerializeReport
                ' The full designer XML is saved first, then trimmed in place and saved again as
                ' _RD_CUT. The order matters because the trimming changes the same document.
                lXMLDoc.Save(lReportFileName + "_RD" + ".xml")
                Me.RDControl.Controller.ZZZRemoveChildren(lXMLDoc, "") 'Just show some ways to cut parts of the XML
                Me.RDControl.Controller.ZZZRemoveGeneratedChildren(lXMLDoc, False)
                lXMLDoc.Save(lReportFileName + "_RD_CUT" + ".xml")
                ' The RI XML is generated again, so its full and trimmed files follow the same
                ' save-then-trim order.
                lXMLDoc = RI_XML_V2_0
                lXMLDoc.Save(lReportFileName + "_RI" + ".xml")
                Me.RDControl.Controller.ZZZRemoveChildren(lXMLDoc, "")
                Me.RDControl.Controller.ZZZRemoveGeneratedChildren(lXMLDoc, False)
                lXMLDoc.Save(lReportFileName + "_RI_CUT" + ".xml")

            End If
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

#Region "Trace"
    Public Sub StartTrace()

        Try
            RDCommon.Trace.Recorder.RecordTrace = True
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

    Public Sub StopTrace()

        ' Recording is stopped before the dump, so no further steps are added while the file is
        ' written.
        RDCommon.Trace.Recorder.RecordTrace = False
        Try
            RDCommon.Trace.Recorder.DumpToFile()
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

    Public Sub RunTrace()

        Try
            RDCommon.Trace.Runner.LoadExecuteTrace()
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

#End Region

    Public Function SaveToBackend(ByVal iSaveAs As Boolean) As Boolean
        Dim lOldName As String
        ' Kept so that a failed Save As can put the report's new-flag back.
        Dim lIsNewReport As Boolean = Report.IsNew
        Dim lMessage As String
        Dim lOpenSaveServices As IOSServicesProvider
        Dim lOverwriteIfObjExists As Boolean = False
        Dim lResult As OSSaveAsNewResult = Nothing
        Dim lMessages As BExMessages

        If Not CommunicationFactory.Connected Then
            CommunicationFactory.LogOn(Nothing, False, -1)
        End If

        ' The old name is kept so that after Save As the lock on the previous name can be
        ' released.
        lOldName = Report.TechName
        'did we ever save this new report?

        lOpenSaveServices = OSServicesFactory.GetOpenSaveServicesProvider(OSDataProvType.BCS_NavigationLayer) 'BICS

        If Report.IsNew Or iSaveAs Then
            'get a new name for this report:
            If iSaveAs Then
                lMessage = RDCommon.GetTextFromBW("206", "Save as ...", "", "", "", "")
            Else
                lMessage = RDCommon.GetTextFromBW("023", "Save Report", "", "", "", "")
            End If

            Dim lReportName As String = Report.TechName
            Dim lReportText As String = Report.Description
            ' A first save without Save As suggests a generated name such as EREP_ plus a
            ' timestamp. If the description is still the default "New Report", it becomes the
            ' first query's text, or the generated name when there is no query.
            If Report.IsNew And Not iSaveAs Then
                lReportName = UniqueNameWithDate("EREP")
                If lReportText = RDCommon.GetTextFromBW("414", "New Report", "", "", "", "") Then
                    'Adapt the text to the name of the Dataprovider (If it is only 1 query). Use the query text!
                    If QueryCollection.Count > 0 Then
                        lReportText = cRDQuery(QueryCollection(1)).QueryText
                    Else
                        lReportText = lReportName
                    End If
                End If
            End If

            lMessages = Nothing
            lResult = lOpenSaveServices.SaveObjectAsNew(BExObjectType.Report, _
                            lReportName, lReportText, pRDControl.FindForm, _
                            lMessage, lMessages)

            Call pRDControl.Refresh()

            If lResult IsNot Nothing Then

                lReportName = lResult.ObjectInfo.ObjTechName

                ' An empty name or text from the dialog makes the method leave with its default
                ' result, False, without saving.
                If lReportName = "" Then
                    Exit Function
                End If

                lReportText = lResult.ObjectInfo.ObjText
                If lReportText = "" Then
                    Exit Function
                End If

                Report.TechName = lReportName
                Report.Description = lReportText
                lOverwriteIfObjExists = lResult.ObjectSelectedForOverwrite
            Else
                Return False
            End If
        End If

        ' Save As to a new name marks the report as new, so the backend creates it. Choosing an
        ' existing object to overwrite marks it as existing. A plain save only changes the flag
        ' when overwriting.
        If iSaveAs Then
            If lOverwriteIfObjExists Then
                Report.IsNew = False
            Else : Report.IsNew = True
            End If
        Else
            If lOverwriteIfObjExists Then
                Report.IsNew = False
            End If
        End If

        'Now calls the form and save
        If Not SaveToBackendInt(False) Then
            'something went wrong 
            If iSaveAs Then
                ' Only Save As changed IsNew before this call, so only that path needs the old
                ' value back.
                Report.IsNew = lIsNewReport 'reset report to the old value if save as was cancelled
            End If
            lResult = Nothing
            Message.Error(RDCommon.GetTextFromBW("205", "Save", "", "", "", ""), RDCommon.GetTextFromBW("732", "Error when saving report", "", "", "", "") & vbNewLine & "Please record a backend trace (transaction code RSTT)")
            Return False
        End If

        If Report.IsNew Then '
            'Only in this case a new entry has been created
            lMessages = Nothing
            ' Only a newly created report gets the open/save services' post-processing; an
            ' existing one just has its history entry updated.
            lOpenSaveServices.PostProcessSaveAsNew(lResult, lMessages)
        Else
            lMessages = Nothing
            lOpenSaveServices.UpdateHistoryEntry(BExObjectType.Report, _
                          Report.TechName, lMessages)
        End If

        ' pSaveVersion was set by SerializeReport during SaveToBackendInt, so LoadVersion now
        ' matches what is stored on the backend.
        Report.LoadVersion = pSaveVersion

        Report.IsNew = False
        Report.IsModified = False

        If iSaveAs Then
            'security consideration: delete the lock with the old name
            ReleaseLock(lOldName)
        End If

        ' Unless the server passes this version check, the report is closed and loaded again from
        ' the backend right after saving.
        If Not CommunicationFactory.SAPConnection.CheckServerVersion("70008") Then
            '07/2005 radically close / reopen (otherwise states in SCWB
            '616 reagieren nicht auf neuesten BDOC-Stand)
            CloseReport()
            InitReport() 'Der Init muss vor dem Load kommen, da sonst die Themes verloren gehen.
            ' Report.TechName is read after CloseReport and InitReport, so the reload depends on
            ' the report object keeping its name through Clear.
            LoadReport(Report.TechName)
        End If

        OnCurrentOperationChanged(RDCommon.GetTextFromBW("651", "Report was saved.", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)
        RDReportCommon.Report.Description = Report.Description
        OnElementChanged(RDCommon.RedrawMode.None, Nothing, Nothing)
        Return True
    End Function

    Private Function SaveToBackendInt(ByVal iBackup As Boolean) As Boolean
        Dim lSubrc As Int32
        Dim lrLRESULT As String
        Dim ldummy As String = ""        'wird für vergessene Parameter in MODE_XML benötigt

        Dim lrRSER_X_HEADER As New RSER_X_HEADER
        Dim lrRSER_X_TEXT As New RSER_X_TEXT
        Dim lrRSER_X_ERPTTEXTSTable As New RSER_X_ERPTTEXTSTable
        Dim lrRSER_X_ERPTXREFTable As New RSER_X_ERPTXREFTable
        Dim lrBICS_PROV_T_MESSAGE As New BICS_PROV_T_MESSAGE
        Dim lrRSX_ERPTTEXTS As RSER_X_ERPTTEXTS
        Dim lrRSER_X_ERPTXREF As RSER_X_ERPTXREF
        Dim lrsx_erpttext As String
        Dim lrsx_erptname As String
        Dim lsx_erptversion As String
        Dim lText As RDCellComponent
        Dim lLinetexts() As String
        Dim lLinecnt As Int32
        Dim ri_xml As String
        Dim lQuery As RDQuery
        Dim lCount As Int32
        Dim lrRSER_IPAR_OBJSET As New RSER_IPAR_OBJSET
        Dim lBlock As RDBlock

        '  General Setting for Describing the Report
        If iBackup Then
            ' A backup goes under a unique dated name derived from the report's name, without the
            ' enqueue flag. The real report and its lock stay as they are.
            lrsx_erptname = UniqueNameWithDate(Report.TechName)
            lrsx_erpttext = RDCommon.GetTextFromBW("961", "Backing up Report ...", "", "", "", "")
            lsx_erptversion = ""
        Else
            lrsx_erptname = Report.TechName
            lrsx_erpttext = RDCommon.GetTextFromBW("023", "Save Report", "", "", "", "") & " ..."
            lsx_erptversion = "X"
        End If
        With lrRSER_X_HEADER
            .REPORT_ID = lrsx_erptname
            .OBJVERS = "A"
        End With

        With lrRSER_X_TEXT
            .REPORT_ID = lrsx_erptname
            .TEXT = Report.Description
        End With

        ' IS_NEW tells the backend to create the object rather than update it.
        lrRSER_IPAR_OBJSET.IS_NEW = CStr(IIf(Report.IsNew, "X", "")) 'Should only be set for new Report
        lrRSER_IPAR_OBJSET.ENQUEUE_MODE = lsx_erptversion

        'Save of the dataprovider names into the serialized report in order to avoid that the cross references of the dataprovider are deleted during save
        For lCount = 1 To QueryCollection.Count
            ' One cross-reference row per query, with TLOGO "QVIW" for query views and "ELEM" for
            ' queries, so the backend keeps the data provider links. LoadReport reads the same
            ' table back in SetQueryViewFlag.
            lQuery = CType(QueryCollection(lCount), RDQuery)
            lrRSER_X_ERPTXREF = New RSER_X_ERPTXREF
            With lrRSER_X_ERPTXREF
                .OBJNM = lQuery.QueryName
                If lQuery.IsQueryView Then
                    .TLOGO = "QVIW"
                Else : .TLOGO = "ELEM"
                End If
            End With
            lrRSER_X_ERPTXREFTable.Add(lrRSER_X_ERPTXREF)
        Next

        UpdateReportTexts()

        'Creating the Texts for the RFC that are result of the retrieval mechanism (Save of BEx Texts and Program Texts)
        For Each lText In ReportTexts.Values
            ' Multi-line texts are stored as one row per line. "a" and "b" on two lines become
            ' rows with TEXT_ORDNUMC 0 and 1 under the same key, which GetTextsByLines joins again
            ' on load.
            lLinetexts = Split(lText.LangTextLocal.Text, vbNewLine)
            For lLinecnt = 0 To lLinetexts.Length - 1
                lrRSX_ERPTTEXTS = New RSER_X_ERPTTEXTS
                With lrRSX_ERPTTEXTS
                    .REPORT_ID = lrsx_erptname
                    .OBJVERS = "A"
                    .LANGU = CommunicationFactory.SAPConnection.BWLanguage
                    .TEXT_KEY = lText.LangTextLocal.Key
                    .TEXT_ORDNUMC = (lLinecnt).ToString
                    .TEXT = lLinetexts(lLinecnt)
                End With
                lrRSER_X_ERPTTEXTSTable.Add(lrRSX_ERPTTEXTS)
            Next
        Next

        For Each lBlock In RDReportCommon.Report.getDynamicBlocks.Values
            Log.Trace.Assert(lBlock.Query IsNot Nothing, "Dynamic Block has no Query")
            If lBlock.Query.QueryType = RDQuery.eQueryType.Static Then
                ' Conditional row patterns of static-query blocks are repaired before
                ' serialization, so the XML holds the corrected patterns.
                RDReportCommon.Report.RepairCondRowpatterns(lBlock)
            End If
        Next
        ' SerializeReport must run before the remote call, because it sets pSaveVersion, which is
        ' sent along. ri_xml holds the designer serialization, and lrLRESULT holds the RI XML.
        ri_xml = BExXMLShared.IndentString(SerializeReport)

        ' The backend check picks which RI XML generation is sent; the designer XML is the same in
        ' both cases.
        If Info.Backend.isMinimumSP10 Then
            lrLRESULT = BExXMLShared.IndentString(RI_XML_V2_0)
        Else
            lrLRESULT = BExXMLShared.IndentString(RI_XML_V1_0)
        End If

        '  Save Report
        OnCurrentOperationChanged(lrsx_erpttext, RDCommon.eInfoLevel.LowPermitted)
        SetMouseCursor(True)
        Try
            CommunicationFactory.RS_BEX_REPORT_RFC.RS_BEX_REPORT_SAVE_RFC(ri_xml, lrLRESULT, _
                         lrRSER_X_HEADER, lrRSER_X_TEXT, lrRSER_X_ERPTTEXTSTable, _
                         lrRSER_IPAR_OBJSET, pSaveVersion.ToString(), lSubrc, ldummy, lrBICS_PROV_T_MESSAGE, _
                         lrRSER_X_ERPTXREFTable)
            SetMouseCursor(False)

            ' A non-zero return code shows the backend messages when ProcessRFCMessages reports
            ' them. The method then leaves with its default result, False.
            If lSubrc <> 0 Then
                Dim lMessage As String = RDCommon.GetTextFromBW("732", "Error when saving Report.", "", "", "", "")
                Log.Push(Log.Level.Error, lMessage & " eSubrc :" & lSubrc)
                If ProcessRFCMessages(ldummy) Then
                    Dim lHandled As Boolean = False
                    BExMessageGlobal.BExMsgBox(New BExMessages(lrBICS_PROV_T_MESSAGE, lSubrc = 0), lMessage, RDReportCommon.BExRD, Nothing, False, "", lHandled)
                Else
                    Message.Error("Error", lMessage)
                End If
                Exit Function
            End If
        Catch rExc As Exception
            SetMouseCursor(False)
            Log.Debug.Exception(rExc, "Error when saving report")
            Return False
        End Try
        Log.Push(Log.Level.Output, "Info: Report Saved Successfully: '" & lrsx_erptname & "'")

        Return True
    End Function


    Public Sub DeleteReport()   'SEC
        'A LOCK were just set on this report during LoadReport

        If Offline Then Exit Sub
        Dim lErrorMessage As String = RDCommon.GetTextFromBW("733", "Error when deleting Report.", "", "", "", "")
        Dim lMessages As BExMessages = Nothing

        ' Nothing is touched unless the user confirms. After a successful delete, the report is
        ' closed and replaced by a blank one without another save question.
        If Message.QuestionYesNo("", RDCommon.GetTextFromBW("607", "Do you really want to delete the report?", "", "", "", "")) = MsgBoxResult.Yes Then
            Dim lDeleteResult As OSDeleteResult
            Dim lOpenSaveServices As IOSServicesProvider = OSServicesFactory.GetOpenSaveServicesProvider(OSDataProvType.BCS_NavigationLayer)
            Try
                lDeleteResult = lOpenSaveServices.DeleteObject(BExObjectType.Report, Report.TechName, False,
                                                        False, True,
                                                        Nothing, RDReportCommon.BExRD, lMessages)
                ' When the object was not deleted, the cases for missing authorization, a
                ' where-used list or a lock held by a user are left to the open/save services' own
                ' messages. Only other causes are logged here.
                If Not lDeleteResult.Deleted Then
                    If lDeleteResult.CheckResult.Authorized = False Then
                        'not handled here, because this triggers the creation of a special BEx message
                    ElseIf lDeleteResult.CheckResult.WhereUsedList.Count > 0 Then
                        'not handled here, because this triggers the usage of the WhereUsedList
                    ElseIf lDeleteResult.CheckResult.ObjLockedByUser = True Then
                        'not handled here, because this triggers the creation of a special BEx message
                    Else
                        Log.Debug.Fail(lErrorMessage, "")
                    End If
                Else
                    ' A delete that succeeded but reported problems shows the collected messages
                    ' and leaves the report open.
                    If lDeleteResult.CheckResult.OverallOK = False Then  'Checks problems
                        If lMessages IsNot Nothing Then
                            Dim lHandled As Boolean = False
                            BExMessageGlobal.BExMsgBox(New BExMessages(lMessages, lDeleteResult.Deleted), lErrorMessage, RDReportCommon.BExRD, Nothing, False, "", lHandled)
                        Else
                            Log.Debug.Fail(lErrorMessage, "")
                        End If
                        Exit Sub
                    End If
                End If
            Catch rExc As Exception
                'In case of fault
                lDeleteResult = Nothing
                Log.Debug.Exception(rExc, "Error when deleting report")
                Message.Error(RDCommon.GetTextFromBW("207", "Delete", "", "", "", ""), lErrorMessage & vbNewLine & "Please record a backend trace (transaction code RSTT)")
                Exit Sub
            End Try
            CloseReport()
            CreateReport(Nothing, False)
            OnCurrentOperationChanged(RDCommon.GetTextFromBW("652", "Deleted report.", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)
        End If
    End Sub

    Public Function ReleaseLock(ByVal iReport As String) As Boolean
        ' Offline, and for a new report under the same name, no lock exists. Exit Function then
        ' returns the default, False.
        If Offline Then Exit Function
        If Report.TechName = iReport AndAlso Report.IsNew Then Exit Function

        Dim lObjects_Dequeue As RSZW_IPAR_OBJDEQUEUETable = Nothing 'Importing
        Dim lObjects_Dequeue_Row As RSZW_IPAR_OBJDEQUEUE 'Exporting
        Dim lMessage As String = Nothing
        Dim lRz2Subrc As Int32
        Dim lErrorHandled As Boolean

        OnCurrentOperationChanged(RDCommon.GetTextFromBW("653", "Unlocking Report...", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)

        ' Creates the empty import table that receives the single dequeue row for the report.
        CommunicationFactory.RZX2.RZX2_OBJECT_DEQUEUE_CreateTables(lObjects_Dequeue)
        If lRz2Subrc <> 0 Then
            'something went wrong or canceled
            CommunicationFactory.HandleSubRc(lRz2Subrc, lMessage, lErrorHandled)
            If lErrorHandled Then
                'the messages were presented to and acknowledged by the user, don't throw another one
                Return False
            End If
        End If

        lObjects_Dequeue_Row = CType(lObjects_Dequeue.AddNew, RSZW_IPAR_OBJDEQUEUE)

        lObjects_Dequeue_Row.OBJID = iReport
        ' The row identifies the report by its technical name and object type; DEQUEUE_MODE "X"
        ' requests the release.
        lObjects_Dequeue_Row.OBJTYPE = "ERPT" 'CL_RSR_REP_V3_DEFS_REP=>CO_CLASS_REPORT
        lObjects_Dequeue_Row.DEQUEUE_MODE = "X"

        CommunicationFactory.RZX2.RZX2_OBJECT_DEQUEUE(lRz2Subrc, lObjects_Dequeue)

        If lRz2Subrc <> 0 Then
            'something went wrong or canceled
            CommunicationFactory.HandleSubRc(lRz2Subrc, lMessage, lErrorHandled)
            ' When HandleSubRc has already shown and confirmed the messages, False is returned
            ' without a second message.
            If lErrorHandled Then
                'the messages were presented to and acknowledged by the user, don't throw another one
                Return False
            End If
        End If

        OnCurrentOperationChanged(RDCommon.GetTextFromBW("654", "Report unlocked.", "", "", "", ""), RDCommon.eInfoLevel.LowPermitted)
        Return True
    End Function

#Region "Private: SaveQuestions (can trigger save)"

    ' Input: nothing
    ' Output: boolean indicates whether the Report was closed
    '         true   - closed (saved or not)
    '         false  - CANCEL, don't close the Report
    ' Side effects: changed Report is saved before the end of the function
    Public Function CloseReportWithSaveCheck() As Boolean
        ' Only Yes (saved successfully) and No (discard) close the report. Cancel, including a
        ' failed save, keeps it open and returns False.
        Dim lSaveResult As MsgBoxResult = SaveModifiedReport()
        If lSaveResult = MsgBoxResult.Yes Or lSaveResult = MsgBoxResult.No Then
            Call CloseReport()
            Return True
        End If
        Return False
    End Function


    ' Asks whether a modified report shall be saved and saves it if requested.
    Public Function SaveModifiedReport() As MsgBoxResult

        Log.Push(Log.Level.Info, "Save Modified Report") 'INFO

        ' Offline there is nothing to save to, and a missing report has nothing to save. Both
        ' count as Yes, so callers go on to close.
        If Offline Then
            Return MsgBoxResult.Yes
        End If
        If Report Is Nothing Then Return MsgBoxResult.Yes

        If Report.IsModified Then
            Select Case Message.QuestionWithCancel("", RDCommon.GetTextFromBW("601", "Do you want to save changes?", "", "", "", ""))
                Case MsgBoxResult.Yes
                    ' A failed save is turned into Cancel, so CloseReportWithSaveCheck keeps the
                    ' unsaved report open.
                    If SaveToBackend(False) Then
                        Return MsgBoxResult.Yes
                    Else
                        Return MsgBoxResult.Cancel
                    End If
                Case MsgBoxResult.No
                    Return MsgBoxResult.No
                Case MsgBoxResult.Cancel : Return MsgBoxResult.Cancel
                Case Else
                    Log.Debug.Fail("Case Else", "")
                    Exit Function
            End Select
        End If
        Return MsgBoxResult.Yes

    End Function

    ''' <summary>
    ''' Unlike SaveModifiedReport, a never-saved report is offered for saving even when it is
    ''' unmodified, and a missing report gives Cancel.
    ''' </summary>
    Public Function SaveReport() As MsgBoxResult
        Log.Push(Log.Level.Info, "Save Report") 'INFO

        If Offline Then
            Return MsgBoxResult.Yes
        End If
        If Report Is Nothing Then
            Return MsgBoxResult.Cancel
        End If

        If Report.IsModified Or Report.IsNew Then
            Select Case Message.QuestionWithCancel("", RDCommon.GetTextFromBW("601", "Do you want to save changes?", "", "", "", ""))
                Case MsgBoxResult.Yes
                    If SaveToBackend(False) Then
                        Return MsgBoxResult.Yes
                    Else
                        Return MsgBoxResult.Cancel
                    End If
                Case MsgBoxResult.No
                    Return MsgBoxResult.No
                Case MsgBoxResult.Cancel : Return MsgBoxResult.Cancel
                Case Else
                    Log.Debug.Fail("Case Else", "")
                    Exit Function
            End Select
        End If
        Return MsgBoxResult.Yes
    End Function

#End Region

    Private Function CheckVersion(ByVal iVersionString As String) As Boolean
        Dim lVersion As Int32

        ' The number comes from the part before the first dot. "31.0" gives 31 and is accepted,
        ' "32" is rejected as too new, and a non-numeric string gives 0 and is rejected as
        ' invalid.
        lVersion = GetVersionNumberFromString(iVersionString)
        Log.Push(Log.Level.Info, "Report Version: " & lVersion)
        If lVersion < 1 Then
            Message.Error("", RDCommon.GetTextFromBW("728", "Report Version is not valid:", "", "", "", "") & " """ & lVersion & """")
            Return False
        ElseIf lVersion > 31 Then
            Message.Error("", RDCommon.GetTextFromBW("729", "This Enterprise Report was edited with a more recent version of Report Designer.", "", "", "", "") & vbNewLine & RDCommon.GetTextFromBW("730", "Please upgrade BEx Frontend/Report Designer in order to open this Enterprise Report.", "", "", "", ""))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only the integer part before the first dot counts. "29.1" gives 29, "27" gives 27, and an
    ''' empty or non-numeric string gives 0.
    ''' </summary>
    Private Function GetVersionNumberFromString(ByVal iVersionString As String) As Int32
        Dim lPos As Int32
        Dim lSVersion As String
        Dim lVersion As Int32

        lPos = InStr(iVersionString, ".")
        If lPos > 0 Then
            lSVersion = Left(iVersionString, lPos - 1)
        Else
            lSVersion = iVersionString
        End If
        If Not IsNumeric(lSVersion) Then
            Return 0
        Else
            lVersion = CInt(lSVersion)
        End If
        Return lVersion
    End Function

    ''' <summary>
    ''' The newest backend check comes first and the first match wins. A backend passing several
    ''' checks gets the highest RI version, and one passing none gets "2.1".
    ''' </summary>
    Friend Function Determine_RI_Version() As String
        If Info.Backend.isEHPMinSP("70118") Then
            Return "2.5"
        End If
        If Info.Backend.isMinimumSP15 Then
            Return "2.4"
        End If
        If Info.Backend.isMinimumSP12 Then
            Return "2.3"
        End If
        If Info.Backend.isMinimumSP10 Then
            Return "2.2"
        End If
        Return "2.1"
    End Function

    ''' <summary>
    ''' The version depends on the backend level and on the newest feature the report uses. Checks
    ''' run from the highest version down, and the first match ends the chain. For example, a
    ''' backend that passes isMinimumSP10 but not the second check, with a merged cell and no
    ''' hierarchy-level formatting, conditional sums, report fields or custom presentations, gives
    ''' 25.
    ''' </summary>
    Private Function DetermineVersion() As Int32
        If Info.Backend.isMinimumSP10 Then
            DetermineVersion = 22 'Version when Enterprise Reporting was introduced
            ' Only backends passing this check can store the two newest versions; there the
            ' version is decided before the other feature checks.
            If Info.Backend.isEHPMinSP("70118") Then
                If CheckForLangDepTexts(True) Then
                    If DetermineVersion < 31 Then DetermineVersion = 31
                    Exit Function
                ElseIf CheckForContextsensitiveCharts() Then
                    If DetermineVersion < 30 Then DetermineVersion = 30
                    Exit Function
                End If
            End If
            If CheckForHierLevelFormatting() Then
                If DetermineVersion < 29 Then DetermineVersion = 29
            ElseIf CheckForConditionalSums_Or_ResultPosition() Then
                If DetermineVersion < 28 Then DetermineVersion = 28
            ElseIf CheckForElement(RDCellComponent.eComponentType.ReportField) Then
                If DetermineVersion < 27 Then DetermineVersion = 27
            ElseIf CheckForCustomPresentationAndChoice() Then
                If DetermineVersion < 26 Then DetermineVersion = 26
            ElseIf CheckForMerges() Then
                If DetermineVersion < 25 Then DetermineVersion = 25
            ElseIf CheckForExtendedPresentations() Then
                If DetermineVersion < 24 Then DetermineVersion = 24
            ElseIf CheckForLangDepTexts(False) Or CheckForElement(RDCellComponent.eComponentType.BWChart) Then
                If DetermineVersion < 23 Then DetermineVersion = 23
            Else
                'stay at version 22
            End If
        Else
            DetermineVersion = 9 'Version before introducing Enterprise Reporting
            ' Without the newer backend, only filter and variable elements raise the version above
            ' 9, and variables take precedence.
            If CheckForElement(RDCellComponent.eComponentType.VariableElement) Then
                If DetermineVersion < 11 Then DetermineVersion = 11
            ElseIf CheckForElement(RDCellComponent.eComponentType.FilterElement) Then
                If DetermineVersion < 10 Then DetermineVersion = 10
            Else
                'stay at version 9
            End If
        End If
    End Function

#Region "DetermineVersion"
    ''' <summary>
    ''' Walks every component of every cell in every row and stops at the first one of the requested
    ''' type.
    ''' </summary>
    Private Function CheckForElement(ByVal iType As RDCellComponent.eComponentType) As Boolean
        For Each lRow As RDRow In Report.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                For Each lCellComponent As RDCellComponent In lCell.Components.Values
                    If lCellComponent.Type = iType Then
                        Return True
                    End If
                Next
            Next
        Next
        Return False
    End Function

    Private Function CheckForMerges() As Boolean
        For Each lRow As RDRow In Report.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                If lCell.isMerged Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    Private Function CheckForLangDepTexts(Optional ByVal iExtended As Boolean = False) As Boolean
        For Each lRow As RDRow In Report.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                For Each lCellComponent As RDCellComponent In lCell.Components.Values
                    If lCellComponent.Type = RDCellComponent.eComponentType.CustomText Then
                        If iExtended Then
                            ' Report texts, program texts and BEx texts all count as extended
                            ' custom texts, since each needs text retrieval on load.
                            If lCellComponent.CustomTextType = RDCellComponent.eCustomTextType.ReportText Or lCellComponent.CustomTextType = RDCellComponent.eCustomTextType.ProgramText Then
                                Return True
                            ElseIf lCellComponent.CustomTextType = RDCellComponent.eCustomTextType.BExText Then
                                'BEx-Text Retrieval => Program Text
                                Return True
                            End If
                        End If
                    End If
                Next
            Next
        Next
        Return False
    End Function

    Private Function CheckForExtendedPresentations() As Boolean
        For Each lRow As RDRow In Report.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                For Each lCellComponent As RDCellComponent In lCell.Components.Values
                    If lCellComponent.Type = RDCellComponent.eComponentType.BWField Then
                        Select Case lCellComponent.CellContext.Presentation.Type
                            ' Compound-aware keys and short, middle and long texts count as
                            ' extended. Plain key and text do not. Custom presentations count as
                            ' well.
                            Case RDPresentation.ePresentation.DISPLAY_KEY_MIXED_COMPOUNDMENT _
                               , RDPresentation.ePresentation.SHORT_TEXT _
                               , RDPresentation.ePresentation.MIDDLE_TEXT _
                               , RDPresentation.ePresentation.LONG_TEXT _
                               , RDPresentation.ePresentation.DISPLAY_KEY_NOT_COMPOUND
                                'Post SP08
                                Return True
                            Case RDPresentation.ePresentation.DISPLAY_KEY _
                               , RDPresentation.ePresentation.TEXT
                                'nothing
                            Case RDPresentation.ePresentation.CUSTOM
                                'Post SP10
                                Return True
                            ' An unknown presentation only triggers a debug stop and does not
                            ' raise the version.
                            Case Else : Log.Debug.StopHere("unknown Presentation")
                        End Select
                    End If
                Next
            Next
        Next
        Return False
    End Function



    Private Function CheckForCustomPresentationAndChoice() As Boolean
        Dim lQuery As RDQuery
        'Return true if the current configuration holds field with Custom Presentations defined

        For Each lQuery In QueryCollection.Values
            ' Row, column and slicer dimensions of every registered query are checked; one match
            ' in any of them is enough.
            If CheckDimPresentations(lQuery.RowDimensions) Then Return True
            If CheckDimPresentations(lQuery.ColDimensions) Then Return True
            If CheckDimPresentations(lQuery.SlicerDimensions) Then Return True
        Next
        Return False
    End Function

    Private Function CheckDimPresentations(ByVal iDimensions As SortedList) As Boolean
        Dim lDimension As RDDimension
        Dim lPresentation As RDPresentation

        For Each lDimension In iDimensions.Values
            If lDimension.PresentationsChoice.Count > 0 Then Return True
            ' More than two presentations, or any presentation choice, counts as a custom set-up
            ' even without a CUSTOM entry.
            If lDimension.Presentations.Count > 2 Then Return True
            For Each lPresentation In lDimension.Presentations
                If lPresentation.Type = RDPresentation.ePresentation.CUSTOM Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    Private Function CheckForConditionalSums_Or_ResultPosition() As Boolean
        Dim lBlock As RDBlock
        Dim lPattern As RDRowpattern
        Dim lq As RDQuery

        ' Conditional sums are looked for in the row patterns of dynamic blocks. Result-on-top is
        ' a query setting, so it is checked across QueryCollection.
        For Each lBlock In RDReportCommon.Report.getDynamicBlocks.Values
            For Each lPattern In lBlock.RowPatterns.Values
                If lPattern.IsConditionalSum Then Return True
            Next
        Next

        For Each lq In QueryCollection.Values
            If lq.Result_Position_Top Then Return True
        Next

        Return False
    End Function
    Private Function CheckForHierLevelFormatting() As Boolean
        Dim lBlock As RDBlock
        Dim lPattern As RDRowpattern

        For Each lBlock In RDReportCommon.Report.getDynamicBlocks.Values
            For Each lPattern In lBlock.RowPatterns.Values
                If (lPattern.isHierNode AndAlso lPattern.HierNode.Level >= 0) Then
                    'Hierarchy level 0 was used for the root node, therefore root node is not included in the check
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    Private Function CheckForContextsensitiveCharts() As Boolean
        For Each lRow As RDRow In Report.GetRows.Values
            For Each lCell As RDCell In lRow.getCells.Values
                For Each lCellComponent As RDCellComponent In lCell.Components.Values
                    ' Only charts that are set up for group levels (GrpLvlChart) count as
                    ' context-sensitive.
                    If lCellComponent.Type = RDCellComponent.eComponentType.BWChart AndAlso lCellComponent.GrpLvlChart Then
                        Return True
                    End If
                Next
            Next
        Next
        Return False
    End Function
#End Region


    Private Function UniqueNameWithDate(ByVal iPrefix As String) As String
        Static bUniqueNameLastTimeReturned As Date
        Dim lMaxlength As Int32
        Dim lNewDate As Date
        Dim lUniqueString As String

        'Im Text-Key sind 5 Zeichen möglich. jedoch sind dort noch Sonderzeichen sowie leerzeichen
        'unzulässig.
        'aus Gründen der Gewohnheit mit dem Zeitstempel
        lNewDate = Date.UtcNow
        ' The last returned timestamp is remembered between calls. If the clock is earlier than
        ' that value, the last value is used instead.
        If lNewDate < bUniqueNameLastTimeReturned Then
            lNewDate = bUniqueNameLastTimeReturned
        End If
        ' A second call within the same second moves the time one second further, so two names
        ' built in quick succession differ.
        If lNewDate < bUniqueNameLastTimeReturned.AddSeconds(1) Then
            lNewDate = lNewDate.AddSeconds(1)
        End If
        bUniqueNameLastTimeReturned = lNewDate
        lUniqueString = lNewDate.ToString("yyyyMMdd_HHmmss")
        ' The timestamp has 15 characters, so the prefix is cut to 30 - 15 - 1 = 14 characters and
        ' the result never exceeds 30. "EREP" gives EREP_ plus the stamp, 20 characters in all.
        lMaxlength = 30 - Len(lUniqueString) - 1
        Return Left(iPrefix, lMaxlength) + "_" + lUniqueString
    End Function

#End Region

#Region "Open/Insert Sections"

    Public Sub InsertStaticSection()
        ' Section insertion and deletion are handled by the designer control; the controller only
        ' passes the calls on.
        Call pRDControl.InsertSection("static")
    End Sub

    Public Sub DeleteBlock(Optional ByVal iAskForDelete As Boolean = True)
        Call pRDControl.DeleteSection(iAskForDelete)
    End Sub

#End Region

#Region "Convenience methods for Parsing the RI_XML District (might be deleted, when XSL is implemented)"

    ''' <summary>
    ''' Replaces values that change from run to run, such as parent links, static block guids,
    ''' expander component guids and generated expander and section names, with fixed placeholders.
    ''' Two serializations of the same report can then be compared. Empty values stay empty.
    ''' </summary>
    Public Sub ZZZRemoveChildren(ByRef lDocument As XmlDocument, Optional ByVal iMode As String = "")
        Dim lXMLNodelist As XmlNodeList
        Dim lXMLNodelist2 As XmlNodeList
        Dim lXMLNodelist3 As XmlNodeList
        Dim lXMLNode As XmlNode
        Dim lXMLNode2 As XmlNode
        Dim lXMLNode3 As XmlNode
        Dim lXMLNode4 As XmlNode
        Dim lXMLNode5 As XmlNode
        Dim lXMLNodeAttribute5 As XmlNode
        Dim lXMLNode6 As XmlNode
        Dim lXMLNodeAttribute6 As XmlNode
        Dim lXMLNode7 As XmlNode

        'Specify the Code to remove those parts that may change, however are not usefull for the comparison (Temp-Files)
        lXMLNodelist = lDocument.SelectNodes("//staticBlock/RowPattern/Parent")
        For Each lXMLNode In lXMLNodelist
            If lXMLNode.InnerText <> String.Empty Then
                lXMLNode.InnerText = "PARENT_REMOVED"
            End If
        Next

        lXMLNodelist = lDocument.SelectNodes("//PageHeader/RowPattern/Parent")
        For Each lXMLNode2 In lXMLNodelist
            If lXMLNode2.InnerText <> String.Empty Then
                lXMLNode2.InnerText = "PARENT_REMOVED"
            End If
        Next

        lXMLNodelist = lDocument.SelectNodes("//PageFooter/RowPattern/Parent")
        For Each lXMLNode3 In lXMLNodelist
            If lXMLNode3.InnerText <> String.Empty Then
                lXMLNode3.InnerText = "PARENT_REMOVED"
            End If
        Next

        lXMLNodelist = lDocument.SelectNodes("//Component")
        For Each lXMLNode4 In lXMLNodelist
            ' Every Component node is expected to have Name and Guid children; SelectSingleNode
            ' returns Nothing otherwise.
            If lXMLNode4.SelectSingleNode("./Name").InnerText = "Field: Expander" Then
                lXMLNode4.SelectSingleNode("./Guid").InnerText = "GENERATED"
            End If
        Next

        lXMLNodelist = lDocument.SelectNodes("//staticBlock/Guid")
        For Each lXMLNode7 In lXMLNodelist
            lXMLNode7.InnerText = "GENERATED"
        Next

        lXMLNodelist2 = lDocument.SelectNodes("//expander")
        For Each lXMLNode5 In lXMLNodelist2
            If lXMLNode5.Attributes.Count > 0 Then
                lXMLNodeAttribute5 = lXMLNode5.Attributes.GetNamedItem("name")
                If lXMLNodeAttribute5 IsNot Nothing Then
                    If lXMLNodeAttribute5.Value <> String.Empty Then
                        lXMLNodeAttribute5.Value = "GENERATED"
                    End If
                End If
            End If
        Next

        lXMLNodelist3 = lDocument.SelectNodes("//staticsection")
        For Each lXMLNode6 In lXMLNodelist3
            If lXMLNode6.Attributes.Count > 0 Then
                lXMLNodeAttribute6 = lXMLNode6.Attributes.GetNamedItem("name")
                If lXMLNodeAttribute6 IsNot Nothing Then
                    If lXMLNodeAttribute6.Value <> String.Empty Then
                        lXMLNodeAttribute6.Value = "GENERATED"
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each array entry is used as an XPath expression. Every matching node with text gets
    ''' "NODE_REMOVED".
    ''' </summary>
    Public Sub ZZZRemoveChildren(ByRef lDocument As XmlDocument, ByVal iNodes() As String)
        Dim lNode As String

        For Each lNode In iNodes
            Dim lXmlNodeList As XmlNodeList
            Dim lXmlNode As XmlNode

            lXmlNodeList = lDocument.SelectNodes(lNode)
            For Each lXmlNode In lXmlNodeList
                If lXmlNode.InnerText <> String.Empty Then
                    lXmlNode.InnerText = "NODE_REMOVED"
                End If
            Next
        Next
    End Sub

    Public Sub ZZZRemoveGeneratedChildren(ByRef lDocument As XmlDocument, Optional ByVal iOnlyChangableEntries As Boolean = False)
        Dim lFormatNodes As XmlNodeList
        Dim lGuidNodes As XmlNodeList
        Dim lStaticSectionNodes As XmlNodeList

        'Remove the generator comments on document level
        For Each lNode As XmlNode In lDocument.ChildNodes
            ' The loop stops right after RemoveChild, because it must not go on through a child
            ' list it has just changed. At most one matching comment is removed per loop.
            If lNode.InnerText.IndexOf("Report Designer, Revision") > -1 Then
                lDocument.RemoveChild(lNode)
                Exit For
            End If
        Next

        For Each lNode As XmlNode In lDocument.ChildNodes
            If lNode.InnerText.IndexOf("Report Item XML generated by SAP BEx Report Designer") > -1 Then
                lDocument.RemoveChild(lNode)
                Exit For
            End If
        Next

        'Remove the generator comments below the first node
        For Each lNode As XmlNode In lDocument.FirstChild.ChildNodes
            If lNode.InnerText.IndexOf("Report Designer, Revision") > -1 Then
                lDocument.FirstChild.RemoveChild(lNode)
                Exit For
            End If
        Next

        For Each lNode As XmlNode In lDocument.FirstChild.ChildNodes
            If lNode.InnerText.IndexOf("Report Item XML generated by SAP BEx Report Designer") > -1 Then
                lDocument.FirstChild.RemoveChild(lNode)
                Exit For
            End If
        Next

        ' With iOnlyChangableEntries set, this block is skipped and only the Guid, Format and
        ' staticsection values below are replaced.
        If Not iOnlyChangableEntries Then
            Dim lChartNodes As XmlNodeList
            Dim lDefaultStyleNodes As XmlNodeList
            Dim lDefStNodes As XmlNodeList
            Dim lExpanderNodes As XmlNodeList
            Dim lGridNodes As XmlNodeList
            Dim lImageNodes As XmlNodeList
            Dim lParentNodes As XmlNodeList = lDocument.SelectNodes("//Parent")
            Dim lRowpatternNodes As XmlNodeList
            Dim lDefaultFormatNodes As XmlNodeList
            Dim lTextNodes As XmlNodeList

            For Each lNode As XmlNode In lParentNodes
                If lNode.InnerText <> String.Empty Then
                    lNode.InnerText = "GENERATED"
                End If
            Next

            lDefStNodes = lDocument.SelectNodes("//DefSt")
            For Each lNode As XmlNode In lDefStNodes
                If lNode.InnerText <> String.Empty Then
                    lNode.InnerText = "GENERATED"
                End If
            Next

            lDefaultStyleNodes = lDocument.SelectNodes("//DefaultStyle")
            For Each lNode As XmlNode In lDefaultStyleNodes
                If lNode.InnerText <> String.Empty Then
                    lNode.InnerText = "GENERATED"
                End If
            Next

            lTextNodes = lDocument.SelectNodes("//text")
            For Each lNode As XmlNode In lTextNodes
                If lNode.Attributes.Count > 0 Then
                    Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                    If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                        lAttribute.Value = "GENERATED"
                    End If
                End If
            Next

            lRowpatternNodes = lDocument.SelectNodes("//rowpattern")
            For Each lNode As XmlNode In lRowpatternNodes
                If lNode.Attributes.Count > 0 Then
                    Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                    If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                        lAttribute.Value = "GENERATED"
                    End If
                End If
            Next

            lChartNodes = lDocument.SelectNodes("//chart")
            For Each lNode As XmlNode In lChartNodes
                If lNode.Attributes.Count > 0 Then
                    Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                    If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                        lAttribute.Value = "GENERATED"
                    End If
                End If
            Next

            lImageNodes = lDocument.SelectNodes("//image")
            For Each lNode As XmlNode In lImageNodes
                If lNode.Attributes.Count > 0 Then
                    Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                    If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                        lAttribute.Value = "GENERATED"
                    End If
                End If
            Next

            lGridNodes = lDocument.SelectNodes("//grid")
            For Each lNode As XmlNode In lGridNodes
                If lNode.Attributes.Count > 0 Then
                    Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                    If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                        lAttribute.Value = "GENERATED"
                    End If
                End If
            Next

            lExpanderNodes = lDocument.SelectNodes("//expander")
            For Each lNode As XmlNode In lExpanderNodes
                If lNode.Attributes.Count > 0 Then
                    Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                    If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                        lAttribute.Value = "GENERATED"
                    End If
                End If
            Next

            ' The default style nodes are replaced even when empty, unlike the guarded loops
            ' above.
            lDefaultFormatNodes = lDocument.SelectNodes("//DefaultHeadCellStyle")
            For Each lNode As XmlNode In lDefaultFormatNodes
                lNode.InnerText = "GENERATED"
            Next

            lDefaultFormatNodes = lDocument.SelectNodes("//DefaultFootCellStyle")
            For Each lNode As XmlNode In lDefaultFormatNodes
                lNode.InnerText = "GENERATED"
            Next

            lDefaultFormatNodes = lDocument.SelectNodes("//DefaultDetailCellStyle")
            For Each lNode As XmlNode In lDefaultFormatNodes
                lNode.InnerText = "GENERATED"
            Next

            lDefaultFormatNodes = lDocument.SelectNodes("//DefaultHeadTextStyle")
            For Each lNode As XmlNode In lDefaultFormatNodes
                lNode.InnerText = "GENERATED"
            Next

            lDefaultFormatNodes = lDocument.SelectNodes("//DefaultFootTextStyle")
            For Each lNode As XmlNode In lDefaultFormatNodes
                lNode.InnerText = "GENERATED"
            Next

            lDefaultFormatNodes = lDocument.SelectNodes("//DefaultDetailTextStyle")
            For Each lNode As XmlNode In lDefaultFormatNodes
                lNode.InnerText = "GENERATED"
            Next
        End If

        ' Guids and format references are replaced in both modes, since they differ between any
        ' two serializations.
        lGuidNodes = lDocument.SelectNodes("//Guid")
        For Each lNode As XmlNode In lGuidNodes
            If lNode.InnerText <> String.Empty Then
                lNode.InnerText = "GENERATED"
            End If
        Next

        lFormatNodes = lDocument.SelectNodes("//Format")
        For Each lNode As XmlNode In lFormatNodes
            If lNode.InnerText <> String.Empty Then
                lNode.InnerText = "GENERATED"
            End If
        Next

        lStaticSectionNodes = lDocument.SelectNodes("//staticsection")
        For Each lNode As XmlNode In lStaticSectionNodes
            If lNode.Attributes.Count > 0 Then
                Dim lAttribute As XmlNode = lNode.Attributes.GetNamedItem("name")
                If lAttribute IsNot Nothing AndAlso lAttribute.Value <> String.Empty Then
                    lAttribute.Value = "GENERATED"
                End If
            End If
        Next
    End Sub

#End Region
End Class
