' Holds the state shared between the designer's host and its main window: query, InfoProvider and
' report identifiers, report size and the query collection. InitReportDesigner checks the BW
' connection and versions unless offline. It then creates the RDfMain window, initializes its
' control and themes, and raises Initialized. When the window raises BeforeCloseReport, the
' handler copies the closing report's name, text, size and queries back into these fields, so a
' caller can read them after the dialog ends.
#Region " Imports "

Imports com.sap.bi.et.wad.hosted
Imports com.sap.bi.et.common.appl

#End Region ' Imports

''' <summary>
''' Summary description for RDbApplicationData.
''' </summary>
Friend Class RDbApplicationData

    Private mQueryName As String
    Private mIsQueryView As Boolean = False
    Private mInfoProviderName As String
    Private mReportText As String
    Private mReportName As String
    Private mReportHeigt As Integer
    Private mReportWidth As Integer
    Private mQuerycollection As System.Collections.SortedList
    ''' <summary>
    ''' WithEvents attaches the BeforeCloseReport handler below to whichever RDfMain
    ''' InitReportDesigner assigns; the field stays Nothing until then.
    ''' </summary>
    Private WithEvents mMainWindow As RDfMain
    Public Event Initialized(ByVal iSender As Object, ByVal iE As EventArgs)

    Protected Overridable Sub OnInitialized()
        RaiseEvent Initialized(Me, System.EventArgs.Empty)
    End Sub

#Region "Public Properties"

    ReadOnly Property MainWindow() As RDfMain
        Get
            Return mMainWindow
        End Get
    End Property

    Public Property QueryName() As String
        Get
            Return mQueryName
        End Get
        Set(ByVal Value As String)
            ' Stored in upper case, so "zq_sales" becomes "ZQ_SALES"; setting Nothing throws
            ' because ToUpper is called on it.
            mQueryName = Value.ToUpper
        End Set
    End Property

    Public Property IsQueryView() As Boolean
        Get
            Return mIsQueryView
        End Get
        Set(ByVal Value As Boolean)
            mIsQueryView = Value
        End Set
    End Property

    Public Property InfoProviderName() As String
        Get
            Return mInfoProviderName
        End Get
        Set(ByVal Value As String)
            ' Upper-cased like QueryName, with the same failure on Nothing.
            mInfoProviderName = Value.ToUpper
        End Set
    End Property

    Public Property ReportName() As String
        Get
            Return mReportName
        End Get
        Set(ByVal Value As String)
            ' Upper-cased like QueryName; RDbReportDesigner compares this value with "" to choose
            ' between loading and creating a report.
            mReportName = Value.ToUpper
        End Set
    End Property

    Public Property ReportText() As String
        Get
            Return mReportText
        End Get
        Set(ByVal Value As String)
            ' Unlike the name properties, the text keeps its case.
            mReportText = Value
        End Set
    End Property

    Public Property ReportHeight() As Integer
        Get
            Return mReportHeigt
        End Get
        Set(ByVal Value As Integer)
            mReportHeigt = Value
        End Set
    End Property

    Public Property ReportWidth() As Integer
        Get
            Return mReportWidth
        End Get
        Set(ByVal Value As Integer)
            mReportWidth = Value
        End Set
    End Property


    ''' <summary>
    ''' Nothing until a report close has been handled; after that it is either the report's query
    ''' collection or an empty SortedList.
    ''' </summary>
    Friend ReadOnly Property QueryCollection() As System.Collections.SortedList
        Get
            Return mQuerycollection
        End Get
    End Property

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Returns False without creating the window when online and either not connected or failing a
    ''' version check; offline mode skips all three checks.
    ''' </summary>
    Public Function InitReportDesigner() As Boolean

        ' Initialisierungen:
        If Not RDCommon.Offline Then

            If Not com.sap.bi.et.Communication.CommunicationFactory.Connected Then
                Message.Error(RDReportCommon.BExRD, RDCommon.GetTextFromBW("703", "Not connected to a BW Server.", "", "", "", ""))
                Return False
            Else
                'Versionscheck
                If Not com.sap.bi.et.Communication.CommunicationFactory.CheckComponentVersion(com.sap.bi.et.Communication.Application.Query, Nothing) Then
                    Return False
                End If

                If Not com.sap.bi.et.Communication.CommunicationFactory.SAPConnection.CheckServerVersion("70007") Then
                    Dim errorText As String = RDCommon.GetTextFromBW("702", "This version can only connect to a BW Server, SPS 7 or higher.", "", "", "", "")
                    Message.Error(RDReportCommon.BExRD, errorText)
                    Return False
                End If
            End If
        End If

        ' The window is created only after the checks pass, and before Initialized is raised, so
        ' handlers can already reach MainWindow.
        mMainWindow = New RDfMain

        'Control
        mMainWindow.RDControl.Init()

        'Combos fuellen
        mMainWindow.FillThemes()

        OnInitialized()

        Return True
    End Function

    Private Function EndApplication() As Boolean
    End Function

    Public Sub Quit()
    End Sub

    Public Sub [Exit]()
    End Sub

#End Region


#Region "Private Functions"

    ''' <summary>
    ''' Three outcomes: with no current report, name, text and queries are cleared; with a saved
    ''' report, its technical name, description, page size in pixels and the shared query collection
    ''' are copied; with an unsaved new report, the name becomes "%NV%" and text and queries are
    ''' emptied. Height and width keep their old values in the first and last cases.
    ''' </summary>
    Private Sub mMainWindow_BeforeReportClose() Handles mMainWindow.BeforeCloseReport
        Try
            Dim curReport As RDReport = RDReportCommon.Report
            If curReport Is Nothing Then
                Log.Push(Log.Level.Warning, "RDbApplicationData-ClosingReport: Report is Nothing.", Nothing)
                mReportName = ""
                mReportText = ""
                mQuerycollection = New System.Collections.SortedList
            ElseIf Not curReport.IsNew() Then
                mReportName = curReport.TechName
                mReportText = curReport.Description
                mReportHeigt = curReport.PageSetup.HeightPixel
                mReportWidth = curReport.PageSetup.WidthPixel
                mQuerycollection = RDReportCommon.QueryCollection
            Else
                Log.Push(Log.Level.Warning, "RDbApplicationData-ClosingReport: Report is new and was not saved.", Nothing)
                mReportName = "%NV%"
                mReportText = ""
                mQuerycollection = New System.Collections.SortedList
            End If
        Catch x As System.Exception
            ' Errors are only logged, so a failure part way leaves the fields partly updated and
            ' does not reach the code that raised the event.
            Log.Debug.Exception(x, Nothing)
        End Try
    End Sub

#End Region


End Class
