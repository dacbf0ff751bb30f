' Implements IReportDesigner as a thin front over RDbApplicationData: most properties pass through
' to it, and each Run overload sets the query or report identifiers before delegating to the
' parameterless Run. Run and RunFromWAD both initialize the designer, show the main window as a
' modal dialog and then call Dispose. RunFromWAD also exchanges data source cookies with its
' caller. Before the dialog, setCookies pushes DATA_SOURCES_MAPPING into the loaded queries; after
' it, getCookies rebuilds that array from the queries the closing report left behind. The
' Initialized event is relayed from the application data.
Imports com.sap.bi.et.common.BExTools
Imports com.sap.bi.et.common.appl

Public Class RDbReportDesigner
    Implements IReportDesigner, IDisposable

    ''' <summary>
    ''' Created with this object; its Initialized event is re-raised through InitializedHandler.
    ''' </summary>
    Private WithEvents mApplicationData As New RDbApplicationData

#Region "Initialized Event"

    Public Event Initialized(ByVal iSender As Object, ByVal iE As EventArgs)

    ''' <summary>
    ''' Exceptions thrown by subscribers are logged here, so they never propagate back into
    ''' InitReportDesigner.
    ''' </summary>
    Private Sub InitializedHandler(ByVal iSender As Object, ByVal iE As EventArgs) Handles mApplicationData.Initialized
        Try
            OnInitialized(iE)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Protected Overridable Sub OnInitialized(ByVal iE As EventArgs)
        RaiseEvent Initialized(Me, iE)
    End Sub

#End Region

#Region "IReportDesigner Interface"

    ''' <summary>
    ''' Gets or sets the technical report name.
    ''' </summary>
    ''' <remarks>
    ''' It has to be set before the report designer is run.
    ''' </remarks>
    Public Property ReportName() As String Implements IReportDesigner.ReportName
        Get
            Return mApplicationData.ReportName
        End Get
        Set(ByVal Value As String)
            ' Setting a report name clears any query set earlier; Run then loads the report by
            ' name, and RDbApplicationData stores the name upper-cased.
            mApplicationData.QueryName = ""
            mApplicationData.ReportName = Value
        End Set
    End Property

    ''' <summary>
    ''' Dispose runs whether or not initialization succeeded; when it fails, no window is shown.
    ''' </summary>
    Public Sub Run() Implements IReportDesigner.Run

        If mApplicationData.InitReportDesigner Then
            ' Offline mode always starts a new report with one data provider and ignores
            ' ReportName: the query is KM_ENTERPRISEREPORTING unless the OFFLINE_QUERY app setting
            ' is present and non-empty.
            If RDCommon.Offline Then
                mApplicationData.MainWindow.RDControl.startNewReport()
                Dim query As String = "KM_ENTERPRISEREPORTING"
                If Not System.Configuration.ConfigurationSettings.AppSettings("OFFLINE_QUERY") Is Nothing AndAlso System.Configuration.ConfigurationSettings.AppSettings("OFFLINE_QUERY") <> "" Then
                    query = System.Configuration.ConfigurationSettings.AppSettings("OFFLINE_QUERY")
                End If
                mApplicationData.MainWindow.RDControl.InsertDPFromBExTool(query, False)
                mApplicationData.MainWindow.ShowDialog()

            Else

                ' Online, a non-empty ReportName loads that report. Otherwise a new report is
                ' started, and a set query name is inserted as a data provider, as a query view
                ' when IsQueryView is True. A failed insert only shows a message box; the dialog
                ' still opens.
                If Not ReportName = "" Then
                    mApplicationData.MainWindow.RDControl.loadReport(ReportName)
                Else
                    mApplicationData.MainWindow.RDControl.startNewReport()
                    If mApplicationData.QueryName <> "" Then
                        If Not mApplicationData.MainWindow.RDControl.InsertDPFromBExTool(mApplicationData.QueryName, mApplicationData.IsQueryView) Then
                            MsgBox("Error when loading Dataprovider")
                        End If

                    End If
                End If

                mApplicationData.MainWindow.ShowDialog()
            End If
        End If

        Dispose()

    End Sub

    Public Sub Run(ByVal iOfflinemode As Boolean) Implements IReportDesigner.Run
        ' Sets the shared offline flag, which stays set after this call returns.
        com.sap.bi.et.ReportDesigner.RDCommon.Offline = iOfflinemode
        Run()
    End Sub

    Public Sub Run(ByVal iQuery As String, ByVal iInfoProvider As String) Implements IReportDesigner.Run
        ' Clearing the report name sends Run down the new-report path with this query; IsQueryView
        ' keeps whatever value it had.
        mApplicationData.ReportName = ""
        mApplicationData.QueryName = iQuery
        mApplicationData.InfoProviderName = iInfoProvider
        Run()
    End Sub

    Public Sub Run(ByVal iQueryView As String) Implements IReportDesigner.Run
        ' Same as the two-argument overload, but marks the name as a query view and passes no
        ' InfoProvider.
        mApplicationData.ReportName = ""
        mApplicationData.QueryName = iQueryView
        mApplicationData.IsQueryView = True
        Run()
    End Sub

    Public Property ReportText() As String Implements IReportDesigner.ReportText
        Get
            Return mApplicationData.ReportText
        End Get
        Set(ByVal Value As String)
            mApplicationData.ReportText = Value
        End Set
    End Property

    Public Property ReportHeight() As Integer Implements IReportDesigner.ReportHeight
        Get
            Return mApplicationData.ReportHeight
        End Get
        Set(ByVal Value As Integer)
            mApplicationData.ReportHeight = Value
        End Set
    End Property

    Public Property ReportWidth() As Integer Implements IReportDesigner.ReportWidth
        Get
            Return mApplicationData.ReportWidth
        End Get
        Set(ByVal Value As Integer)
            mApplicationData.ReportWidth = Value
        End Set
    End Property

    ' mapping between technical name of data provider and data
    Dim mDataSources As com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource()
    ''' <summary>
    ''' The setter converts the incoming Array to a DataSource array, so an array of another element
    ''' type fails at run time; getCookies replaces the whole array after the dialog.
    ''' </summary>
    Public Property DATA_SOURCES_MAPPING() As System.Array Implements IReportDesigner.DataSourceMapping
        Get
            Return mDataSources
        End Get
        Set(ByVal value As System.Array)
            mDataSources = value
        End Set
    End Property

    ' header footer visibility flag
    Dim mHeaderFooterVisible As Boolean
    Public Property HeaderFooterVisible() As Boolean Implements IReportDesigner.HeaderFooterVisible
        Get
            Return mHeaderFooterVisible
        End Get
        Set(ByVal value As Boolean)
            mHeaderFooterVisible = value
        End Set
    End Property

    ' initial page number
    Dim mInitialPage As Integer
    Public Property InitialPage() As Integer Implements IReportDesigner.InitialPage
        Get
            Return mInitialPage
        End Get
        Set(ByVal value As Integer)
            mInitialPage = value
        End Set
    End Property

    ''' <summary>
    ''' Always returns DialogResult.OK, even when initialization fails and no dialog is shown. With
    ''' a report name, load and cookie errors are traced and the dialog still opens.
    ''' </summary>
    Public Function RunFromWAD() As System.Windows.Forms.DialogResult Implements IReportDesigner.RunFromWAD
        If mApplicationData.InitReportDesigner Then
            If ReportName = "" Then
                mApplicationData.MainWindow.RDControl.startNewReport()
            Else
                Try
                    mApplicationData.MainWindow.RDControl.loadReport(ReportName)
                    setCookies()
                Catch exp As Exception
                    Log.Trace.Exception(exp, Nothing)
                End Try
            End If
            mApplicationData.MainWindow.cmdExit.Text = RDCommon.GetTextFromBW("216", "Transfer to WAD", "", "", "", "")
            mApplicationData.MainWindow.cmdExit.ImageIndex = 313

            mApplicationData.MainWindow.ShowDialog()
            ' Runs after the dialog closes, once BeforeCloseReport has refreshed the application
            ' data's query collection.
            getCookies()
        End If
        Me.Dispose()
        Return Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' handle data sources defined in WAD
    ''' retrieve all data sources from designer and save 
    ''' them in DataSource array
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getCookies()
        Dim lQuery As RDQuery
        Dim dataSourceList As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim idx As Integer
        Dim AllQueries As System.Collections.SortedList = mApplicationData.QueryCollection
        ' If no report close was handled, the collection is Nothing and the mapping becomes an
        ' empty array.
        If Not AllQueries Is Nothing Then
            ' iterate over all queries in designer
            For idx = 1 To AllQueries.Count
                Dim lDataSource As com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource = New com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource
                If AllQueries.Contains(idx) Then
                    lQuery = DirectCast(AllQueries.Item(idx), RDQuery)
                    ' set data provider type
                    If lQuery.IsQueryView Then
                        lDataSource.DPType = com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource.EnumDPType.QueryView
                    Else
                        lDataSource.DPType = com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource.EnumDPType.Query
                    End If
                    ' fill elements of lDataSource
                    lDataSource.TechName = lQuery.QueryName
                    lDataSource.Text = lQuery.QueryText
                    lDataSource.Cookie = lQuery.WADCookie
                    ' add current query to the result list
                    dataSourceList.Add(lDataSource)
                End If
            Next
        End If
        ' set DATA_SOURCES_MAPPING
        DATA_SOURCES_MAPPING = dataSourceList.ToArray(GetType(com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource))
    End Sub
    ''' <summary>
    ''' Pairs array position i with query key i + 1, so the first DataSource's cookie goes to query
    ''' 1. The loop stops at the shorter of the array and the query collection and skips Nothing
    ''' entries and entries without a TechName; TechName is never compared with the query's name.
    ''' </summary>
    Private Sub setCookies()
        Dim queryCounter As Integer
        Dim lQuery As RDQuery

        ' A Nothing mapping makes the Length access throw; from RunFromWAD that lands in the
        ' surrounding Try and is traced.
        Dim AllQueries As System.Array = DATA_SOURCES_MAPPING
        Dim nrQueries As Integer = RDReportCommon.QueryCollection.Count
        For queryCounter = 0 To AllQueries.Length - 1
            If queryCounter >= nrQueries Then Exit For
            If AllQueries.GetValue(queryCounter) Is Nothing Then Continue For

            lQuery = RDReportCommon.getFromQueryCollection(queryCounter + 1)
            If DirectCast(AllQueries.GetValue(queryCounter), com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource).TechName Is Nothing Then Continue For

            lQuery.WADCookie = DirectCast(AllQueries.GetValue(queryCounter), com.sap.bi.et.wad.hosted.IMultiDataProviderHostedForm.DataSource).Cookie
        Next

    End Sub


#End Region

#Region "IDispose"
    Public Sub Dispose() Implements System.IDisposable.Dispose

        ' The current SuppressEvents value is saved, set to True while the status bar and window
        ' are torn down, and restored in Finally.
        Dim suppressEvents As Boolean = RDCommon.SuppressEvents
        Try
            RDCommon.SuppressEvents = True
            mApplicationData.MainWindow.MainStatusBar.Terminate()
            mApplicationData.MainWindow.Dispose()
        Catch ex As Exception
        Finally
            RDCommon.SuppressEvents = suppressEvents
        End Try
    End Sub

#End Region

End Class
