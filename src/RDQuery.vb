Imports com.sap.bi.et.analyzer
Imports com.sap.bi.et.framework

''' <summary>
'''A Report Query having Dimensions and Variables
''' </summary>
''' <remarks>This will be initialized by code using an XML from the query view</remarks>
Public Class RDQuery

#Region "Main Query Variables"

    Private pInfocube As String
    Private pQueryText As String
    Private pQueryName As String
    Private pIsQueryView As Boolean
    Private pQueryID As Integer
    Private pDataProvider As String

    Private pUnivHierActive As Boolean

    Private pRowDimensions As New SortedList
    Private pColDimensions As New SortedList
    Private pSlicerDimensions As New SortedList
    Private pKeyFigDimension As RDDimension

    Private pFlatlist As Boolean

    Private pQueryView As analyzer.api.BExApplication
    Private pResult As analyzer.api.BExResult
    Private pWADCookie As String
    Private pResult_Position_Top As Boolean

    Private pShowQueryId As Boolean = False

    'for the FieldCatalog
    Private pStaticNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
    Private pMemberNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
    Private pKeyfigureNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv

    Private pBWFields As New RDCellComponents
    Private pFilterElements As New RDCellComponents
    Private pVariableElements As New RDCellComponents

#End Region

    ''' <summary>
    ''' Returns the Structure dimension that is on rows if there is one.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RowsStructureDimension() As RDDimension
        Get
            ' Returns the structure with the lowest position on rows, or Nothing if the rows hold
            ' no structure.
            For Each Dim1 As RDDimension In Me.RowDimensions.Values
                If Dim1.IsStructure Then
                    Return Dim1
                End If
            Next
            Return Nothing
        End Get
    End Property

#Region "PROPERTIES"

    Public Property InfoCube() As String
        Get
            Return Me.pInfocube
        End Get
        Set(ByVal Value As String)
            pInfocube = Value
        End Set
    End Property

    Public Property QueryName() As String
        Get
            Return Me.pQueryName
        End Get
        Set(ByVal Value As String)
            pQueryName = Value
        End Set
    End Property

    Public Property QueryID() As Integer
        Get
            Return Me.pQueryID
        End Get
        Set(ByVal Value As Integer)
            Me.pQueryID = Value
            ' Pushes the new ID into the context of every catalog component. Elements built during
            ' loading carry the ID the query had at that time, which is 0 on the backend load
            ' path.
            UpdateResultSetContextinFieldCatalog()

            ' Only tree nodes that are already built are retitled. The others take the caption
            ' when they are first requested.
            If Not mTreeNodeForBWFields Is Nothing Then mTreeNodeForBWFields.Text = Me.ToolTip
            If Not mTreeNodeForTextFields Is Nothing Then mTreeNodeForTextFields.Text = Me.ToolTip
            If Not mTreeNodeForFilterElements Is Nothing Then mTreeNodeForFilterElements.Text = Me.ToolTip
            If Not mTreeNodeForVariableElements Is Nothing Then mTreeNodeForVariableElements.Text = Me.ToolTip
        End Set
    End Property

    Public Property IsQueryView() As Boolean
        Get
            Return Me.pIsQueryView
        End Get
        Set(ByVal Value As Boolean)
            pIsQueryView = Value
        End Set
    End Property


    Public Enum eQueryType
        [Static] = 1
        Dynamic = 2
    End Enum

    Public ReadOnly Property QueryType() As eQueryType
        Get
            If Not Me.RowDimensions Is Nothing And Not Me.ColDimensions Is Nothing Then
                ' Static means exactly one row and one column dimension, both of them structures.
                ' Item(1) looks up key 1, the position of the first dimension.
                If Me.RowDimensions.Count = 1 And Me.ColDimensions.Count = 1 And CType(Me.RowDimensions.Item(1), RDDimension).IsStructure And CType(Me.ColDimensions.Item(1), RDDimension).IsStructure Then
                    Return eQueryType.[Static]
                End If
            End If
            Return eQueryType.Dynamic
        End Get
    End Property

    Public Property WADCookie() As String
        Get
            Return Me.pWADCookie
        End Get
        Set(ByVal Value As String)
            pWADCookie = Value
        End Set
    End Property
    Public Property QueryText() As String
        Get
            Return Me.pQueryText
        End Get
        Set(ByVal Value As String)
            pQueryText = Value
        End Set
    End Property

    Public Property DataProvider() As String
        Get
            Return Me.pDataProvider
        End Get
        Set(ByVal Value As String)
            pDataProvider = Value
        End Set
    End Property

    Public Property Flatlist() As Boolean
        Get
            Return Me.pFlatlist
        End Get
        Set(ByVal Value As Boolean)
            pFlatlist = Value
        End Set
    End Property

#Region " Getting - Create / add Dimension "

    'Query View Dimensions are NOT Slicer Dimensions!
#Region " Slicer Dimensions"
    Friend ReadOnly Property SlicerDimensions() As SortedList
        Get
            Return Me.pSlicerDimensions
        End Get
    End Property

#End Region '" Slicer Dimensions"

#Region " Row Dimensions"
    Friend ReadOnly Property RowDimensions() As SortedList
        Get
            Return Me.pRowDimensions
        End Get
    End Property
#End Region ' " Row Dimensions"

#Region " Column Dimensions"
    Friend ReadOnly Property ColDimensions() As SortedList
        Get
            Return Me.pColDimensions
        End Get
    End Property
#End Region '" Column Dimensions"

#Region " Key Figure Dimension"
    ''' <summary>
    ''' Gives access to the key figure dimension of the query view dimensions
    ''' </summary>
    ''' <value>A key figure dimension</value>
    ''' <remarks>This comes from the view dimensions</remarks>
    Friend Property KeyFigDimension() As RDDimension
        Get
            Return Me.pKeyFigDimension
        End Get
        Set(ByVal Value As RDDimension)
            Me.pKeyFigDimension = Value
        End Set
    End Property
#End Region '" Key Figure Dimension"

#End Region 'Getting - Create / add Dimension

#Region " Hierarchy"
    Public Property UnivHierActive() As Boolean
        Get
            Return pUnivHierActive
        End Get
        Set(ByVal Value As Boolean)
            pUnivHierActive = Value
        End Set
    End Property
#End Region 'Hierarchy

    Public ReadOnly Property ContainsStructureInRows() As Boolean
        Get
            Dim Dim1 As RDDimension
            For Each Dim1 In Me.RowDimensions.Values
                If Dim1.IsStructure Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

#Region " Query Variables (replacement path "

    Public ReadOnly Property DefaultResultSetContext() As RDResultSetContext
        Get
            ' Each call returns a new context, so every element owns its own. It carries only the
            ' current QueryID, which is 0 before the ID is assigned.
            Dim lCellContext As New RDResultSetContext
            lCellContext.QueryID = Me.QueryID
            Return lCellContext
        End Get
    End Property
#End Region  '" Query Variables (replacement path "

    ''' <summary>
    ''' A fresh menu with fresh handlers is built on every read.
    ''' </summary>
    Public ReadOnly Property ContextMenu() As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Get
            Dim lParentBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = Nothing
            Dim lMenu As New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
            lMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")

            lParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lParentBarItem.Text = RDCommon.GetTextFromBW("750", "Remove Query")
            lParentBarItem.ImageList = RDCommon.GlobalImageList
            lParentBarItem.ImageIndex = 10
            AddHandler lParentBarItem.Click, AddressOf ContextMenuDeleteQuery
            lMenu.ParentBarItem.Items.Add(lParentBarItem)

            ' The data provider check is offered only for static queries.
            If Me.QueryType = eQueryType.[Static] Then
                lParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lParentBarItem.Text = RDCommon.GetTextFromBW("900", "Check Dataprovider")
                AddHandler lParentBarItem.Click, AddressOf ContextMenuCheckDataprovider
                lMenu.ParentBarItem.Items.Add(lParentBarItem)
            End If

            Return lMenu
        End Get
    End Property

    Public ReadOnly Property ToolTip() As String
        Get
            ' Text "Sales" and name "Q1" give "Sales [Q1]".
            Return Me.QueryText & " [" & Me.QueryName & "]"
        End Get
    End Property

    Public ReadOnly Property Result_Position_Top() As Boolean
        Get
            Return Me.pResult_Position_Top
        End Get
    End Property

#End Region  'Propertys

    Private Sub ContextMenuDeleteQuery(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lRet As Microsoft.VisualBasic.MsgBoxResult
        Dim lMsg As String

        lMsg = RDCommon.GetTextFromBW("623", "Do you want to remove the Query '&1'?", Me.QueryName)
        lRet = Message.QuestionYesNo(RDCommon.GetTextFromBW("750", "Remove Query"), lMsg)

        If lRet = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            ' The value 2 selects an error dialog if the query is still in use.
            DeleteFromCollection(2)
            'REPORT_ITEM_MEASURE_SORTORDER_429=Do you really want to remove the query?
            'REPORT_ITEM_MEASURE_SORTORDER_623=Do you want to remove the Query '&1'?
            'REPORT_ITEM_MEASURE_SORTORDER_750=Remove Query
        End If
    End Sub

    Public Sub ContextMenuCheckDataprovider(ByVal sender As Object, ByVal e As System.EventArgs)
        RDReportCommon.Controller.UpdateStaticQueryFields(Me)

    End Sub

#Region "Constructors"

    Public Sub New()
        'Default constructor not needed yet
    End Sub

    ''' <summary>
    ''' Creates a query and loads its metadata from the backend
    ''' </summary>
    ''' <param name="iQueryName">The technical name of the BW query to be created</param>
    ''' <param name="iQueryDescription">Text of the revenue query or empty string (text of q will be put to queryText)</param>
    ''' <param name="iQueryType">true=queryview / false=query</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal iQueryName As String, ByVal iQueryDescription As String, ByVal iQueryType As Boolean)
        Dim lErrDPExists As Boolean
        pIsQueryView = iQueryType
        pQueryName = iQueryName
        ' Without a description, the technical name doubles as the text.
        If iQueryDescription <> "" Then 'it is a query with Dataprovider
            pQueryText = iQueryDescription
        Else
            pQueryText = pQueryName
        End If

        ' GetBICSQueryView returns True on failure. Name and text are then emptied, so callers can
        ' recognise a failed load by an empty QueryName.
        lErrDPExists = Me.GetBICSQueryView(iQueryName)
        If lErrDPExists Then
            Me.QueryName = ""
            pQueryText = ""
        End If

    End Sub

    ''' <summary>
    ''' Retrieves the BICS queryview data from XL server, extracts the dimension information
    ''' Initializes the query object based on that information
    ''' </summary>
    ''' <param name="iQueryName">The technical name of the queryview</param>
    ''' <returns>true in case of a serious error, else false, ATTENTION: The semantic is exactly the other way round in the rest of query views!</returns>
    ''' <remarks>In case of critical errors an XML is returned but the critical flag is set by backend. 
    ''' In this case return value cannot be used to initialize the query.</remarks>
    Private Function GetBICSQueryView(ByVal iQueryName As String) As Boolean

        Dim lErr As Boolean
        Dim lHasVariables As Boolean
        Dim lMemError As Boolean

        Dim lQueryXML As Xml.XmlDocument

        Dim lError As String = ""
        Dim lBICSMessages As New Communication.RSBOLAP_BICS_CONSUMER.BICS_PROV_MESSAGETable()
        Dim lCritError As Boolean = False
        com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Trace, "Load Start")

        ' Offline loads read the same TempPath\Queries\BICS_<name>.xml file that debug-mode online
        ' loads write. If the file cannot be read, the result is Nothing, and LoadQueryViewFromXML
        ' then reports the failure and clears the name.
        If RDCommon.Offline = True Then
            lQueryXML = LoadBICSQueryOffline(iQueryName)
            ' get slashes out of texts and names cause
            ' non-offline-runs get those corrected during loading
            ' # replaced by "_" another strange behavior
            If Me.QueryName.StartsWith("BICS_") Then Me.QueryName = Me.QueryName.Substring("BICS_".Length)
            If Me.QueryText.StartsWith("BICS_") Then Me.pQueryText = Me.QueryText.Substring("BICS_".Length)

        Else

            Dim lViewOrQuery As String
            If pIsQueryView Then lViewOrQuery = "VIEW" Else lViewOrQuery = "QUERY"
            Dim lMsg As String
            RDReportCommon.SetMouseCursor(True)
            ' The message is built before the call so the exception handler can log it as well.
            lMsg = RDCommon.GetTextFromBW("708", "Error when loading Query Metadata.") & _
                vbNewLine & RDCommon.GetTextFromBW("709", "Please check portal setup!") & vbNewLine
            Try
                If com.sap.bi.et.ReportDesigner.Info.Backend.isMinimumSP11 Then
                    ' temporary small hack to be saved later when we remove outdated functions
                    Dim idMessERTable As New Communication.RS_BEX_REPORT.BICS_PROV_T_MESSAGE
                    lQueryXML = Communication.CommunicationFactory.RS_BEX_REPORT_RFC.GET_Serialized_Queryview(iQueryName, lViewOrQuery, lError, _
                                                                                                                    idMessERTable, True)
                    ' The SP11 call returns its messages in a different table type. They are
                    ' copied so that the error dialog below reads one table for both backend
                    ' variants.
                    FillMessages(idMessERTable, lBICSMessages)
                Else

                    lQueryXML = Communication.CommunicationFactory.RSBOLAP_BICS_CONSUMER.BICS_GET_Serialized_Queryview(iQueryName, lViewOrQuery, lError, _
                                                                                                                           lBICSMessages, True, _
                                                                                                                           lHasVariables, lMemError)
                End If
                ' Only a critical message stops parsing. lErr takes the same value, and an empty
                ' XML sets it too.
                lCritError = RDCommon.ProcessRFCMessages(lError)
                lErr = lCritError
                If Not lCritError Then
                    If Not lQueryXML Is Nothing Then
                        If RDCommon.DebugMode Then lQueryXML.Save(RDCommon.TempPath & "Queries\" & "BICS_" & iQueryName & ".xml") 'For Debugging
                    Else
                        Message.Error(RDCommon.GetTextFromBW("708", "Error while loading Query Metadata"), RDCommon.GetTextFromBW("734", "Query Metadata is empty.") & _
                                      " " & RDCommon.GetTextFromBW("727", "Please check query!"))
                        lErr = True
                    End If
                Else
                    'Messages
                    Dim lMes As New com.sap.bi.et.common.BExMsg.BExMessages(lBICSMessages, False)
                    com.sap.bi.et.common.BExMsg.BExMessageGlobal.BExMsgBox(lMes, lMsg, RDReportCommon.BExRD)
                End If

            Catch ex As Exception
                com.sap.bi.et.common.appl.Log.Trace.Exception(ex, lMsg)
                lErr = True
            End Try
            ' This runs after success and after a caught exception alike, since the Catch does not
            ' rethrow.
            RDReportCommon.SetMouseCursor(False)
        End If

        'Fill Dimensions
        com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Trace, "Parse Query XML")
        Try
            If Not lCritError And Not lErr Then
                If RDCommon.Trace.Recorder.RecordTrace Then
                    ' With trace recording on, the XML is also saved under its plain name in the
                    ' unit-test input folder, which is where LoadBICSQueryOffline reads from in
                    ' unit-test mode.
                    lQueryXML.Save(com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder & "\" & iQueryName & ".xml")
                    RDCommon.Trace.Recorder.AddTraceInfo(iQueryName)
                End If

                LoadQueryViewFromXML(lQueryXML, lCritError)
                ' LoadQueryViewFromXML reports failure only by clearing pQueryName, so an empty
                ' name is the error signal here.
                If Me.pQueryName = "" Then lErr = True
            End If
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex)
            lErr = True
        End Try
        com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Trace, "Load End")

        Return lErr

    End Function


#End Region  'Constructors

    Private Sub InitializeBexApplication()
        pQueryView = New com.sap.bi.et.analyzer.api.BExApplication()

    End Sub
    
    'Structure changes for objects in patch5
    Public Sub GetSerializedNode(ByVal iQueryNode As Xml.XmlNode)


        Dim ChildNode As Xml.XmlElement
        Dim ParentNode As Xml.XmlElement
        Dim lPropertyVariables As Xml.XmlElement
        ' The element names and their order form the saved report format that Deserialize reads.
        Dim ObjectNode As Xml.XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Query")

        'Now that the doc header is created, append to the doc node
        iQueryNode.AppendChild(ObjectNode)

        ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("InfoCube")
        ChildNode.InnerText = InfoCube
        ObjectNode.AppendChild(ChildNode)

        ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("QueryName")
        ChildNode.InnerText = QueryName
        ObjectNode.AppendChild(ChildNode)

        ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("IsQueryView")
        ChildNode.InnerText = Me.IsQueryView.ToString.ToLower
        ObjectNode.AppendChild(ChildNode)

        ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("QueryID")
        ChildNode.InnerText = CStr(Me.QueryID)
        ObjectNode.AppendChild(ChildNode)

        ParentNode = RDReportCommon.SerializeXMLDocument.CreateElement("RowDimensions")
        For Each lDimension As RDDimension In Me.RowDimensions.Values
            ParentNode.AppendChild(lDimension.GetSerializedNode)
        Next
        ObjectNode.AppendChild(ParentNode)

        ParentNode = RDReportCommon.SerializeXMLDocument.CreateElement("ColumnDimensions")
        For Each lDimension As RDDimension In Me.ColDimensions.Values
            ParentNode.AppendChild(lDimension.GetSerializedNode)
        Next
        ObjectNode.AppendChild(ParentNode)

        ParentNode = RDReportCommon.SerializeXMLDocument.CreateElement("SlicerDimensions")
        For Each lDimension As RDDimension In Me.SlicerDimensions.Values
            ' Slicer dimensions that also sit on rows or columns are not written, because
            ' AddFiltersFromRowColAxes adds them again on load. Writing them would create a second
            ' entry under the same InfoObject key, and SortedList.Add throws on duplicate keys.
            If Not Me.AxisContainsDimension(lDimension.InfoObject, Me.RowDimensions) AndAlso _
               Not Me.AxisContainsDimension(lDimension.InfoObject, Me.ColDimensions) Then
                ParentNode.AppendChild(lDimension.GetSerializedNode)

            End If
        Next
        ObjectNode.AppendChild(ParentNode)

        'Variables not selected are variables only relevant for the filter, they
        ' have been already transformed in filter elements!
        lPropertyVariables = RDReportCommon.SerializeXMLDocument.CreateElement("Variables")
        For Each lCellComponent As RDCellComponent In Me.pVariableElements.Values

            ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("VARIABLE")
            lPropertyVariables.AppendChild(ChildNode)
            With lCellComponent.Variable
                ChildNode.SetAttribute("name", .TechName)
                ChildNode.SetAttribute("text", .Text)
                ChildNode.SetAttribute("type", .Type.ToString)
                ' Type is written by member name and read back with Enum.Parse, so renaming an
                ' eVariableElementType member breaks saved reports.
                ChildNode.SetAttribute("isStateVariable", .isStateVariable.ToString)
            End With
        Next
        ObjectNode.AppendChild(lPropertyVariables)


        ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("UniversalHierActive")
        ChildNode.InnerText = UnivHierActive.ToString
        ObjectNode.AppendChild(ChildNode)

        ChildNode = RDReportCommon.SerializeXMLDocument.CreateElement("Result_Position_Rows")
        ' Written as Top or Bottom, matching what Deserialize reads. The backend XML read in
        ' FillDimensions uses BOTTOM in capitals instead.
        ChildNode.InnerText = CStr(IIf(Me.pResult_Position_Top, "Top", "Bottom"))
        ObjectNode.AppendChild(ChildNode)


    End Sub

    ''' <summary>
    ''' Deserializes the query object out of XML nodes, initializes backend object at the end
    ''' </summary>
    ''' <param name="iQueryNode">The root node for the query object</param>
    ''' <remarks></remarks>
    Public Sub Deserialize(ByVal iQueryNode As Xml.XmlNode)

        'Query
        Dim lQueryNode As Xml.XmlNode
        Dim lDimensionNodes As Xml.XmlNodeList
        Dim lDimensionNode As Xml.XmlNode
        Dim lDimension As RDDimension

        Dim lHierNode As Xml.XmlNode
        Dim lVariableNode As Xml.XmlNode

        QueryName = iQueryNode.SelectSingleNode("QueryName").InnerText

        'Load Query(view) Name and Cube
        InfoCube = iQueryNode.SelectSingleNode("InfoCube").InnerText
        ' The data provider name is derived from the query name: query Q1 gives DP_Q1.
        DataProvider = "DP_" & QueryName

        lQueryNode = iQueryNode.SelectSingleNode("IsQueryView")
        ' A missing IsQueryView node leaves the property unchanged. CBool accepts the lowercase
        ' true and false written by GetSerializedNode.
        If Not lQueryNode Is Nothing Then IsQueryView = CBool(lQueryNode.InnerText)

        'Add the Query to the collection so we can assign a QueryID
        QueryID = CInt(iQueryNode.SelectSingleNode("QueryID").InnerText)
        ' The ID is set before any dimension or filter element is created, so
        ' DefaultResultSetContext already hands out this ID.
        RDReportCommon.QueryCollection.Add(QueryID, Me)

        'RowDimensions
        lDimensionNodes = CType(iQueryNode.SelectSingleNode("RowDimensions"), Xml.XmlElement).SelectNodes("Dimension")

        For Each lDimensionNode In lDimensionNodes
            ' The new dimension is not kept in this method. It receives the query through its
            ' constructor.
            lDimension = New RDDimension(CType(lDimensionNode, Xml.XmlElement), Me)
        Next

        'ColumnDimensions
        lDimensionNodes = CType(iQueryNode.SelectSingleNode("ColumnDimensions"), Xml.XmlElement).SelectNodes("Dimension")
        For Each lDimensionNode In lDimensionNodes
            lDimension = New RDDimension(CType(lDimensionNode, Xml.XmlElement), Me)
        Next

        'Slicer Dimensions
        lHierNode = CType(iQueryNode.SelectSingleNode("SlicerDimensions"), Xml.XmlElement)
        If Not lHierNode Is Nothing Then

            lDimensionNodes = CType(iQueryNode.SelectSingleNode("SlicerDimensions"), Xml.XmlElement).SelectNodes("Dimension")
            For Each lDimensionNode In lDimensionNodes
                ' This mirrors the filter in GetSerializedNode. Row and column characteristics are
                ' skipped here and re-added as slicers by AddFiltersFromRowColAxes below, so each
                ' InfoObject key appears only once.
                If Not Me.AxisContainsDimension(lDimensionNode.SelectSingleNode("InfoObject").InnerText, Me.RowDimensions) AndAlso _
                       Not Me.AxisContainsDimension(lDimensionNode.SelectSingleNode("InfoObject").InnerText, Me.ColDimensions) Then
                    lDimension = New RDDimension(CType(lDimensionNode, Xml.XmlElement), Me)
                End If
            Next
        End If
        ' This must run after rows and columns are read, otherwise the row and column dimensions
        ' never get into the slicer list or get filter elements.
        AddFiltersFromRowColAxes()

        'Variables
        lVariableNode = CType(iQueryNode.SelectSingleNode("Variables"), Xml.XmlElement)
        If Not lVariableNode Is Nothing Then
            ExtractVariables(lVariableNode)
        End If


        lHierNode = CType(iQueryNode.SelectSingleNode("Result_Position_Rows"), Xml.XmlElement)
        If Not lHierNode Is Nothing Then
            ' Any value other than Bottom means top. Without the node, the flag stays False.
            pResult_Position_Top = CBool(IIf((lHierNode.InnerText = "Bottom"), False, True))
        End If
    End Sub

    ''' <summary>
    ''' Adds / replaces / updates a query in XL based on provider and query name
    ''' </summary>
    Public Sub LoadQueryViewFromXML(ByVal lQueryXml As Xml.XmlDocument, Optional ByVal lCriticalMessages As Boolean = False)
        Try
            If Not lQueryXml Is Nothing And Not lCriticalMessages Then
                ' Without an AXES node the XML cannot be used. If it still carries VARIABLE
                ' entries, the user is told the variables need to be filled; otherwise the XML is
                ' reported as inconsistent.
                If lQueryXml.SelectSingleNode("BICS_VIEW/AXES") Is Nothing Then
                    If lQueryXml.SelectSingleNode("BICS_VIEW/VARIABLES/VARIABLE") Is Nothing Then
                        Message.Error("", RDCommon.GetTextFromBW("712", "Inconsistency in Query Metadata.") & vbCrLf & _
                                      RDCommon.GetTextFromBW("707", "Check Report Designer Trace."))
                        com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Trace, "Seems not to be a valid BICS queryview XML?")
                    Else
                        Message.Info("", RDCommon.GetTextFromBW("710", "Query needs variable input.") & vbCrLf & _
                                     RDCommon.GetTextFromBW("711", "Please use a Queryview where variables are filled."))
                        '5036s Variables are missing. Please fill the variables in the BW Queryview and try again!
                    End If
                    ' Clearing the name is how callers learn of the failure. GetBICSQueryView and
                    ' the constructor both test for an empty name.
                    pQueryName = ""
                    Exit Sub
                End If

                ' INFO_PROVIDER must exist with a name attribute. If it does not, the exception
                ' goes to the Catch and the name is cleared.
                pInfocube = lQueryXml.SelectSingleNode("BICS_VIEW/INFO_PROVIDER").Attributes("name").InnerText

                If Not Me.IsQueryView Then

                    If com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode Then
                        ' Only unit-test runs take the technical name from the XML. Normal runs
                        ' keep the name the query was opened with.
                        pQueryName = lQueryXml.SelectSingleNode("BICS_VIEW/QUERY").Attributes("name").InnerText
                    End If
                    ' The text from the XML is used only when no text was set before.
                    If pQueryText = "" Then pQueryText = lQueryXml.SelectSingleNode("BICS_VIEW/QUERY").Attributes("text").InnerText
                End If


                If Not Me.FillDimensions(lQueryXml) Then pQueryName = ""
            Else
                'Error while loading XML data
                pQueryName = ""
                Message.Error("", RDCommon.GetTextFromBW("708", "Query Metadata cannot be loaded.") & vbCrLf & _
                              RDCommon.GetTextFromBW("709", "Please check query and portal setup!"))
            End If
        Catch ex As Exception
            Message.Error("Error when extracting Query Metadata", "Please check Query(view).")
            pQueryName = ""
        End Try
    End Sub

    Private Function FillDimensions(ByVal iJavaDPXML As Xml.XmlDocument) As Boolean
        Dim lCharacsXML As Xml.XmlNode
        Dim lAxesXML As Xml.XmlNode
        Dim lAxisXML As Xml.XmlNode
        Dim lColAxisXML As Xml.XmlNode
        Dim lFreeAxisXML As Xml.XmlNode
        Dim lSelectionXML As Xml.XmlNode
        Dim lSelNodeXML As Xml.XmlNode
        Dim lErrText As String = ""

        Try
            'Get Characteristics (general props., members, sort order ,element list)
            lCharacsXML = iJavaDPXML.SelectSingleNode("BICS_VIEW/CHARACTERISTICS")
            lAxesXML = iJavaDPXML.SelectSingleNode("BICS_VIEW/AXES")

            'Get Rows
            lAxisXML = lAxesXML.SelectSingleNode("AXIS[@name='ROWS']")
            If Not lAxisXML.SelectSingleNode("RESULT_POSITION") Is Nothing Then
                ' Here the backend value is upper case, and anything other than BOTTOM counts as
                ' top.
                pResult_Position_Top = CBool(IIf(lAxisXML.SelectSingleNode("RESULT_POSITION").InnerText = "BOTTOM", False, True))
            End If
            If Me.CheckForActiveHierarchy(lAxisXML) = True Then Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), _
                  RDCommon.GetTextFromBW("766", "Universal Hierarchy on &1 will be ignored", RDCommon.GetTextFromBW("262", "Row(s)")))
            If Me.ExtractCharacteristics(lCharacsXML, lAxisXML, analyzer.api.BExDimension.BExAxis.ROWS, lErrText) = False Then
                Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), lErrText)
                FillDimensions = False
                Exit Function
            End If

            'Get Columns
            lColAxisXML = lAxesXML.SelectSingleNode("AXIS[@name='COLUMNS']")
            If Me.CheckForActiveHierarchy(lColAxisXML) Then Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), _
                  RDCommon.GetTextFromBW("766", "Universal Hierarchy on &1 will be ignored", RDCommon.GetTextFromBW("263", "Column(s)")))

            If Me.ExtractCharacteristics(lCharacsXML, lColAxisXML, analyzer.api.BExDimension.BExAxis.COLUMNS, lErrText) = False Then
                Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), lErrText)
                FillDimensions = False
                Exit Function
            End If

            'Get Free
            lFreeAxisXML = lAxesXML.SelectSingleNode("AXIS[@name='FREE']")
            If Me.ExtractCharacteristics(lCharacsXML, lFreeAxisXML, analyzer.api.BExDimension.BExAxis.FREE, lErrText) = False Then
                Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), lErrText)
                FillDimensions = False
                Exit Function
            End If

            'Make Structure and Slicer Dimensions from Row and Col
            Me.AddFiltersFromRowColAxes()

            'Get Characteristic selections for filter
            lCharacsXML = iJavaDPXML.SelectSingleNode("BICS_VIEW/CHARACTERISTICS")
            ' The selections are read after AddFiltersFromRowColAxes, so characteristics on rows
            ' or columns are already in SlicerDimensions and ExtractSelections skips them. Static
            ' selections from SELECTION_SPACE come first, dynamic ones from SELECTION_STATE
            ' second. A characteristic found in both is added once.
            lSelectionXML = iJavaDPXML.SelectSingleNode("BICS_VIEW/SELECTION_SPACE/SELECTION")
            If Me.ExtractSelections(lCharacsXML, lSelectionXML, lErrText) = False Then
                Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), "In static filter " & lErrText)
                FillDimensions = False
                Exit Function
            End If
            lSelNodeXML = iJavaDPXML.SelectSingleNode("BICS_VIEW/SELECTION_STATE/SELECTION")
            If Me.ExtractSelections(lCharacsXML, lSelNodeXML, lErrText) = False Then
                Message.Warning(RDCommon.GetTextFromBW("713", "Report Designer does not support this Query Drilldown."), "In dynamic filter " & lErrText)
                FillDimensions = False
                Exit Function
            End If

            'Get Variables
            Me.ExtractVariables(iJavaDPXML.SelectSingleNode("BICS_VIEW/VARIABLES"))

            'Get UnivHierActive
            Dim lHierNode As Xml.XmlNode = lAxisXML.SelectSingleNode("HIERARCHY[@text='ROWS']")
            ' The universal hierarchy flag is read from the rows axis only. Without a matching
            ' HIERARCHY node the flag keeps its previous value.
            If Not lHierNode Is Nothing Then
                pUnivHierActive = (lHierNode.SelectSingleNode("ACTIVE").InnerText = "true")
            End If


            ' Only addDimension sets the key-figure dimension, and only for rows or columns. Key
            ' figures that sit only in the free axis therefore end here and fail the load.
            ' GetFieldCategory also needs this dimension to be set.
            If Not Me.KeyFigDimension Is Nothing Then
                'Remove Members not selected for Display on rows
                Me.RemoveHiddenMembers(iJavaDPXML)

            Else
                'viewDim structure required
                Message.Error("", RDCommon.GetTextFromBW("713", "Report Desinger does not support this Query Drilldown.") & vbCrLf & _
                              RDCommon.GetTextFromBW("716", "Keyfigure in Static Filter is not supported yet!"))
                FillDimensions = False
                Exit Function
            End If
            FillDimensions = True
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex, "Error in extracting dimensions from BICS queryview XML")
            Message.Error("", RDCommon.GetTextFromBW("719", "Error when extracting Query Metadata.") & vbCrLf & _
                          RDCommon.GetTextFromBW("707", "Check Report Designer Trace."))
            FillDimensions = False
        End Try
    End Function

    ''' <summary>
    ''' Puts every row and column dimension into SlicerDimensions under its InfoObject and gives it
    ''' a filter element. SortedList.Add throws if that InfoObject is already there, for example
    ''' from the free axis or from an earlier call. So this runs once per load, after all axes and
    ''' before the selections.
    ''' </summary>
    Private Sub AddFiltersFromRowColAxes()
        Dim pDimension As RDDimension
        For Each pDimension In Me.RowDimensions.Values
            ' filters from rows are filter elements if the have the members removed
            Me.SlicerDimensions.Add(pDimension.InfoObject, pDimension)
            Me.CreateFilterElement(pDimension, Me.DefaultResultSetContext)
        Next
        For Each pDimension In Me.ColDimensions.Values
            Me.SlicerDimensions.Add(pDimension.InfoObject, pDimension)
            Me.CreateFilterElement(pDimension, Me.DefaultResultSetContext)
        Next
    End Sub

    Private Function ExtractCharacteristics(ByVal iCharacsXML As Xml.XmlNode, ByVal iAxis As Xml.XmlNode, ByVal iDimAxis As analyzer.api.BExDimension.BExAxis, ByRef eErrorText As String) As Boolean
        Dim iCharacNodeXML As Xml.XmlNode
        Dim lDimPosit As Integer
        Dim lDimension As RDDimension

        Dim lCharacs As Xml.XmlNodeList = iAxis.SelectSingleNode("CHARACTERISTICS").SelectNodes("CHARACTERISTIC")
        ' An empty free axis is allowed. Only an empty row or column axis fails the load.
        If lCharacs.Count < 1 Then
            Select Case iDimAxis
                Case analyzer.api.BExDimension.BExAxis.ROWS
                    eErrorText = RDCommon.GetTextFromBW("714", "Query does not contain dimensions on rows.")
                    Return False
                Case analyzer.api.BExDimension.BExAxis.COLUMNS
                    eErrorText = RDCommon.GetTextFromBW("715", "Query column axis is empty.")
                    Return False
            End Select
        End If
        Select Case iDimAxis
            Case analyzer.api.BExDimension.BExAxis.ROWS
                ' Numbering continues from the dimensions already on the axis, so positions are
                ' 1-based and follow reading order: three row characteristics get positions 1, 2
                ' and 3. QueryType relies on the first dimension having key 1.
                lDimPosit = Me.pRowDimensions.Count
            Case analyzer.api.BExDimension.BExAxis.COLUMNS
                lDimPosit = Me.pColDimensions.Count
            Case analyzer.api.BExDimension.BExAxis.FREE
                lDimPosit = Me.SlicerDimensions.Count
            Case Else
                com.sap.bi.et.common.appl.Log.Debug.Fail("Case Else", "")
        End Select

        Dim CharNode As Xml.XmlNode

        For Each CharNode In lCharacs
            lDimPosit = lDimPosit + 1
            iCharacNodeXML = iCharacsXML.SelectSingleNode("CHARACTERISTIC[@name='" & CharNode.InnerText & "']")
            If iDimAxis = analyzer.api.BExDimension.BExAxis.COLUMNS Then
                ' An active hierarchy on a column characteristic rejects the query. An active
                ' hierarchy on the rows axis only gives a warning in FillDimensions and is then
                ' ignored.
                If Me.CheckForActiveHierarchy(iCharacNodeXML) Then
                    eErrorText = RDCommon.GetTextFromBW("765", "Query contains a Hierarchical Structure on &1.", RDCommon.GetTextFromBW("263", "Column(s)"))
                    Return False
                End If
            End If
            If Not iCharacNodeXML Is Nothing Then
                lDimension = New RDDimension(Me, iCharacNodeXML, iDimAxis, lDimPosit)
                Me.addDimension(lDimension)

            Else
                ' A characteristic without a definition is only logged, but its position is still
                ' used up. With three characteristics where the second lacks a definition, the
                ' kept ones get positions 1 and 3.
                com.sap.bi.et.common.appl.Log.Debug.Fail("characteristic is nothing", "")
            End If
        Next

        Return True

    End Function

    Private Function ExtractSelections(ByVal iCharacsXML As Xml.XmlNode, ByVal iSelection As Xml.XmlNode, ByRef eErrorText As String) As Boolean

        Dim lCharacPos As Integer
        Dim iCharacNodeXML As Xml.XmlNode
        Dim lDimension As RDDimension

        Dim lCharacs As Xml.XmlNodeList = iSelection.SelectSingleNode("CHARACTERISTICS").SelectNodes("CHARACTERISTIC")
        ' Positions continue after the current slicer count, while the slicer list itself is keyed
        ' by InfoObject.
        lCharacPos = Me.SlicerDimensions.Count

        For Each lCharacNode As Xml.XmlNode In lCharacs
            lCharacPos = lCharacPos + 1
            ' Each selected characteristic needs a definition in CHARACTERISTICS. One without a
            ' definition fails the whole load, unlike on the axes, where it is only logged.
            iCharacNodeXML = iCharacsXML.SelectSingleNode("CHARACTERISTIC[@name='" & lCharacNode.Attributes("name").InnerText & "']")
            If Not iCharacNodeXML Is Nothing Then
                If Not Me.AxisContainsDimension(iCharacNodeXML.Attributes("name").InnerText, Me.SlicerDimensions) Then
                    lDimension = New RDDimension(Me, iCharacNodeXML, analyzer.api.BExDimension.BExAxis.FREE, lCharacPos)
                    Me.addDimension(lDimension)
                End If
            Else
                eErrorText = "Characteristic: " & lCharacNode.Attributes("name").InnerText & " is empty"
                Return False
            End If

        Next

        Return True

    End Function

    Private Function CheckForActiveHierarchy(ByVal iXmlNode As Xml.XmlNode) As Boolean
        ' Only an ACTIVE value of exactly "true" counts. A missing node counts as inactive.
        Dim lNode As Xml.XmlNode = iXmlNode.SelectSingleNode("HIERARCHY/ACTIVE")
        Return ((Not lNode Is Nothing) AndAlso (lNode.InnerText = "true"))
    End Function


    Private Function ExtractVariables(ByVal iVariablesXML As Xml.XmlNode) As Boolean
        Try
            ' A Nothing node, as when the XML has no VARIABLES, throws here and is only logged,
            ' leaving the query without variables.
            For Each lVariableNode As Xml.XmlElement In iVariablesXML.SelectNodes("VARIABLE")

                Dim lComponentVariable As New RDCellComponent.ComponentVariable
                ' A missing attribute counts as not a state variable. State variables get no
                ' catalog element.
                If lVariableNode.GetAttribute("isStateVariable") <> "" Then
                    lComponentVariable.isStateVariable = CBool(lVariableNode.GetAttribute("isStateVariable"))
                Else
                    lComponentVariable.isStateVariable = False
                End If
                If Not lComponentVariable.isStateVariable Then

                    lComponentVariable.TechName = lVariableNode.GetAttribute("name")
                    lComponentVariable.Text = lVariableNode.GetAttribute("text")
                    Dim lTypeName As String = lVariableNode.GetAttribute("type")

                    ' Enum.IsDefined matches the exact member name. A type not in
                    ' eVariableElementType is logged and the variable is dropped.
                    If [Enum].IsDefined(GetType(RDCellComponent.eVariableElementType), lTypeName) Then
                        lComponentVariable.Type = CType([Enum].Parse(GetType(RDCellComponent.eVariableElementType), lTypeName), RDCellComponent.eVariableElementType)
                        CreateVariableElement(lComponentVariable, Me.DefaultResultSetContext)
                    Else
                        com.sap.bi.et.common.appl.Log.Debug.Fail("undfined BICS Variable type: " & lTypeName, "")
                    End If
                End If
            Next
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Trace.Exception(ex, "VariableExtraction from Query XML")

        End Try

    End Function

    ''' <summary>
    ''' Removes Members from the Structure that are not displayed in the XL Workbook but are visible in the queryview
    ''' 
    ''' </summary>
    ''' <param name="iJavaDPXML"></param>
    ''' <remarks>Marks violation of SCL criteria, this functionality needs to be removed ASAP
    '''          is used in an inefficient way and slows down the server
    '''          will end in endless problems</remarks>
    Private Sub RemoveHiddenMembers(ByVal iJavaDPXML As Xml.XmlDocument)
        Dim lSelStateXML As Xml.XmlNode
        Dim lSelStateCharXML As Xml.XmlNode
        Dim lAllowed As Boolean = False
        Dim lAllowedMember As RDMember
        Dim lMember As RDMember
        Dim i As Integer
        Dim lStructureDim As RDDimension

        lSelStateXML = iJavaDPXML.SelectSingleNode("BICS_VIEW/SELECTION_STATE")

        ' The first selected characteristic that is on neither rows nor columns ends the whole
        ' method, so selections listed after it are not applied.
        For Each lSelStateCharXML In lSelStateXML.SelectSingleNode("SELECTION").SelectSingleNode("CHARACTERISTICS").SelectNodes("CHARACTERISTIC")
            lStructureDim = Me.FindDimension(lSelStateCharXML.Attributes("name").InnerText)
            If lStructureDim Is Nothing Then
                ' occurs if there are variables used in the filter that are in hidden dimensions: Rows or Columns
                com.sap.bi.et.common.appl.Log.Push(com.sap.bi.et.common.appl.Log.Level.Warning, "Found Selection in BICS XML, that is not on Row or Col Axis.")
                Exit Sub
            Else
                If lStructureDim.IsStructure Then
                    For Each lSelNode As Xml.XmlNode In lSelStateCharXML.SelectSingleNode("SELECTIONS").SelectNodes("SELECTION")
                        If lSelNode.Attributes("type").InnerText = "SINGLE_MEMBER" Then
                            lMember = New RDMember(lStructureDim, "", lSelNode.SelectSingleNode("MEMBER").Attributes("name").InnerText)
                        ElseIf lSelNode.Attributes("type").InnerText = "RANGE" And lSelNode.Attributes("operator").InnerText = "EQUAL" Then
                            ' A member named in an excluding EQUAL range is added to the selection
                            ' like a single member, so it stays in the structure.
                            If lSelNode.SelectSingleNode("SIGN").InnerText = "EXCLUDING" Then ' not selected variable or member exists with exclude selection
                                lAllowed = True
                                lMember = New RDMember(lStructureDim, "", lSelNode.SelectSingleNode("VALUE").SelectSingleNode("MEMBER").Attributes("name").InnerText)
                            End If
                        End If
                        ' Selection keys count up from 1 in the order the selections appear.
                        lStructureDim.Selection.Add(lStructureDim.Selection.Count + 1, lMember)
                    Next
                    ' Runs from the last member down, so removing one does not disturb the members
                    ' still to be visited.
                    For i = lStructureDim.Members.Count To 1 Step -1
                        Dim lMemb As RDMember = CType(lStructureDim.Members.Item(i), RDMember)
                        lAllowed = False
                        For Each lAllowedMember In lStructureDim.Selection.Values
                            lAllowed = True
                            If lMemb.Member = lAllowedMember.Member Then
                                lAllowed = False
                                Exit For 'next Member in Query View
                            End If
                        Next
                        ' A member is removed only when the structure has at least one selection
                        ' and none of them names it. With an empty selection every member stays.
                        If lAllowed = True Then
                            lStructureDim.Members.Remove(lMemb.Position)
                        End If
                    Next
                End If
            End If
        Next

    End Sub


    Private Function FindDimension(ByVal iTechName As String) As RDDimension
        Dim pDimension As RDDimension
        For Each pDimension In Me.RowDimensions.Values
            If pDimension.InfoObject = iTechName Then
                Return pDimension
            End If
        Next
        For Each pDimension In Me.ColDimensions.Values
            If pDimension.InfoObject = iTechName Then
                Return pDimension
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Row and column dimensions are keyed by position, so two with the same position make
    ''' SortedList.Add throw. When several dimensions contain key figures, the last one added
    ''' becomes KeyFigDimension. Free-axis dimensions are keyed by InfoObject and added only once.
    ''' </summary>
    Public Sub addDimension(ByVal iDimension As RDDimension)
        Select Case iDimension.Axis
            Case analyzer.api.BExDimension.BExAxis.COLUMNS
                Me.pColDimensions.Add(iDimension.Posit, iDimension)
                If iDimension.ContainsKeyfigure Then Me.pKeyFigDimension = iDimension
            Case analyzer.api.BExDimension.BExAxis.ROWS
                Me.pRowDimensions.Add(iDimension.Posit, iDimension)
                If iDimension.ContainsKeyfigure Then Me.pKeyFigDimension = iDimension
            Case analyzer.api.BExDimension.BExAxis.FREE
                'Name not yet in the free axis slicerdimension
                If Not Me.AxisContainsDimension(iDimension.InfoObject, Me.pSlicerDimensions) Then
                    Me.pSlicerDimensions.Add(iDimension.InfoObject, iDimension)
                    Me.CreateFilterElement(iDimension, Me.DefaultResultSetContext)
                End If
            Case Else
                com.sap.bi.et.common.appl.Log.Debug.Fail("Case Else", "")
        End Select
    End Sub

    ''' <summary>
    ''' A linear search by InfoObject over the values. An exception while iterating is logged and
    ''' treated as not found.
    ''' </summary>
    Private Function AxisContainsDimension(ByVal iDimensionName As String, ByVal iDimList As SortedList) As Boolean
        Dim iDimension As RDDimension
        Try
            For Each iDimension In iDimList.Values
                If iDimension.InfoObject = iDimensionName Then
                    Return True
                End If
            Next
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Trace.Exception(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lets check whether query view is ok for being formatted using Report Designer:
    ''' Several Column structures (e.g. currency, amount, flow type,...) -> no chance!
    ''' </summary>
    Public Function IsQueryValidForFormatting() As Boolean
        Dim lColDimension As RDDimension
        IsQueryValidForFormatting = True

        ' More than one column dimension fails at once, with its own message. The remaining checks
        ' share the generic message below.
        If Me.pColDimensions.Count > 1 Then
            'REPORT_ITEM_MEASURE_SORTORDER_713=Report Desinger does not support this Query Drilldown.
            'REPORT_ITEM_MEASURE_SORTORDER_718=On column axis only one structure is allowed.
            Message.Error("", RDCommon.GetTextFromBW("713", "Report Desinger does not support this Query Drilldown.") & vbCrLf & _
                          RDCommon.GetTextFromBW("718", "On column axis only one structure is allowed."))
            Return False
        End If

        For Each lColDimension In Me.pColDimensions.Values
            If lColDimension.Axis = analyzer.api.BExDimension.BExAxis.COLUMNS AndAlso Not lColDimension.IsStructure Then
                IsQueryValidForFormatting = False
            End If
        Next

        ' A query without any row dimension also fails.
        If Me.pRowDimensions.Count = 0 Then
            IsQueryValidForFormatting = False
        End If

        If Not IsQueryValidForFormatting Then
            Dim line2 As String = RDCommon.GetTextFromBW("621", "Report Item requires Keyfigure / Characteristic Structure(s) in Columns")
            Dim line1 As String = RDCommon.GetTextFromBW("622", "and at least one characteristic in Rows!")
            Message.Error(RDCommon.GetTextFromBW("713", "Query drilldown not supported"), line2 & vbCrLf & line1)
        End If
    End Function

    'Copies the report messages into the BICS message table
    Private Sub FillMessages(ByVal iMessER As Communication.RS_BEX_REPORT.BICS_PROV_T_MESSAGE, ByVal iMessBICS As Communication.RSBOLAP_BICS_CONSUMER.BICS_PROV_MESSAGETable)

        ' Without a source table, the BICS table is left unchanged.
        If iMessER Is Nothing Then Exit Sub

        Dim lMessBICS As Communication.RSBOLAP_BICS_CONSUMER.BICS_PROV_MESSAGE
        Dim lMessER As Communication.RS_BEX_REPORT.BICS_PROV_MESSAGE

        For Each lMessER In iMessER
            lMessBICS = New Communication.RSBOLAP_BICS_CONSUMER.BICS_PROV_MESSAGE
            With lMessER
                lMessBICS.CONTEXT_ID = .CONTEXT_ID
                lMessBICS.MSGID = .MSGID
                lMessBICS.MSGNO = .MSGNO
                lMessBICS.MSGTY = .MSGTY
                lMessBICS.MSGV1 = .MSGV1
                lMessBICS.MSGV2 = .MSGV2
                lMessBICS.MSGV3 = .MSGV3
                lMessBICS.MSGV4 = .MSGV4
                lMessBICS.TEXT = .TEXT
                iMessBICS.Add(lMessBICS)
            End With
        Next
    End Sub

    Private Sub CreateFilterElement(ByVal iDimension As RDDimension, ByVal iCellContext As RDResultSetContext)
        ' The component has no owning cell and serves only as a catalog template.
        Dim lNewComponent As New RDCellComponent(CType(Nothing, RDCell))
        com.sap.bi.et.common.appl.Log.Debug.Assert(Not iDimension Is Nothing, "No information provided", "")
        lNewComponent.CreateFilterElement(iDimension, iCellContext)
        RDReportCommon.Elements_Remove(lNewComponent.Guid)  ' remove the trace from the RDreport total list of elements
        lNewComponent.setCoordinates(0, 0)
        lNewComponent.IsCatalogField = True
        lNewComponent.OwnFormat = Nothing
        Me.pFilterElements.Add(lNewComponent)
    End Sub

    Private Sub CreateVariableElement(ByVal iVariable As RDCellComponent.ComponentVariable, ByVal iCellContext As RDResultSetContext)
        Dim lNewComponent As New RDCellComponent(CType(Nothing, RDCell))
        lNewComponent.CreateVariableElement(iVariable, iCellContext)
        RDReportCommon.Elements_Remove(lNewComponent.Guid)  ' remove the trace from the RDreport total list of elements
        lNewComponent.setCoordinates(0, 0)
        lNewComponent.IsCatalogField = True
        lNewComponent.OwnFormat = Nothing
        Me.pVariableElements.Add(lNewComponent)
    End Sub

#Region " Delete from Collection - if not used in any block "
    ''' <summary>
    ''' Delete the Query only if not in any block
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteFromCollection(ByVal iDeletionInfoWarningOrError As Integer)

        Dim lErrorMessage As New Hashtable
        Dim i As Integer = 1
        Dim lBlock As RDBlock
        Dim lBlockError As String
        Dim lErrorDetailsMsg As String
        Dim lLogMsg As String

        Try

            If Not lErrorMessage Is Nothing Then lErrorMessage.Clear()

            For Each lBlock In RDReportCommon.Controller.Report.Blocks.Values
                ' Any block bound to this query, or holding fields from it, prevents the removal.
                If (Not lBlock.Query Is Nothing AndAlso lBlock.Query.QueryID = Me.QueryID) OrElse (lBlock.ContainFieldsFromQuery(QueryID)) Then
                    lErrorMessage.Add(i, lBlock.Name)
                    i = i + i
                End If
            Next

            If lErrorMessage.Count = 0 Then
                ' Renumbering runs before the removal, while Me.QueryID still holds the removed
                ' ID. Every block and cell context with a higher ID moves down by one. With
                ' queries 1, 2 and 3, removing 2 turns every reference to 3 into 2, so the IDs
                ' stay without gaps.
                UpdateQueryIDsInReportElements()
                RDReportCommon.DeleteFromQueryCollection(Me.QueryID)
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ComponentsTree, Nothing, Nothing)
            Else
                lBlockError = ""
                For Each lErrorDetailsMsg In lErrorMessage.Values
                    lBlockError = lBlockError & vbCrLf & "'" & lErrorDetailsMsg & "'"
                Next
                ' The value 1 shows a warning and 2 an error. Any other value is only logged.
                If iDeletionInfoWarningOrError = 1 Then
                    Message.Warning(RDCommon.GetTextFromBW("750", "Remove Query"), RDCommon.GetTextFromBW("751", "Query '&1' cannot be removed, because it is used in following sections:", Me.QueryName) & lBlockError)
                ElseIf iDeletionInfoWarningOrError = 2 Then
                    Message.Error(RDCommon.GetTextFromBW("750", "Remove Query"), RDCommon.GetTextFromBW("751", "Query '&1' cannot be removed, because it is used in following sections:", Me.QueryName) & lBlockError)
                Else
                    com.sap.bi.et.common.appl.Log.Trace.Fail("NS", "")
                End If
            End If

        Catch ex As Exception
            lLogMsg = ex.Message & ex.StackTrace
            com.sap.bi.et.common.appl.Log.Trace.Exception(ex)
        End Try

    End Sub
#End Region

#Region "Helper - Load query offline"

    ''' <summary>
    ''' Loads the BICS queryview XML from the offline query folder
    ''' </summary>
    Private Function LoadBICSQueryOffline(ByVal iQueryName As String) As Xml.XmlDocument
        Dim reader As IO.StreamReader
        Dim lXMLdocument As New Xml.XmlDocument
        ' External resources referenced by the file are not resolved.
        lXMLdocument.XmlResolver = Nothing

        Try
            ' Unit-test mode reads <name>.xml from the trace input folder. Normal offline mode
            ' reads BICS_<name>.xml from TempPath\Queries.
            If com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode Then
                reader = New IO.StreamReader(com.sap.bi.et.common.appl.Log.Trace.Unit.RD_QueryInpurOfflineFolder & "\" & iQueryName & ".xml")
            Else
                reader = New IO.StreamReader(RDCommon.TempPath & "Queries\" & "BICS_" & iQueryName & ".xml")
            End If
            lXMLdocument.LoadXml(reader.ReadToEnd)
            reader.Close()
        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Trace.Exception(ex)
            ' Any read or parse error returns Nothing. LoadQueryViewFromXML then reports that the
            ' metadata cannot be loaded.
            Return Nothing
        End Try

        Return lXMLdocument
    End Function

#End Region

#Region "Collection of all BW Fields - needed for search, also use for reference list I would say"  ' part of field list

#Region "Field Categorizations"
#Region "Base Categorization: Key Figures, Dimensions and Sums"

    Private Enum eFieldCategory
        Dimensions
        KeyFigure
        [Sum]
    End Enum

    Private Sub FieldCategorizationInit(ByVal iParentNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv)
        If Not iParentNode Is Nothing Then
            Me.pMemberNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv(RDCommon.GetTextFromBW("472", "Characteristics"))
            Me.pMemberNode.Tag = "FieldCategory"
            RDReportCommon.SetNodeImage(Me.pMemberNode, 284)
            Me.pKeyfigureNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv(RDCommon.GetTextFromBW("473", "Key Figures"))
            Me.pKeyfigureNode.Tag = "FieldCategory"
            RDReportCommon.SetNodeImage(Me.pKeyfigureNode, 301)
            iParentNode.Nodes.Add(Me.pMemberNode)
            iParentNode.Nodes.Add(Me.pKeyfigureNode)
        End If
    End Sub

    Private Function GetFieldCategory(ByVal iCellComponent As RDCellComponent) As eFieldCategory
        ' Requires KeyFigDimension to be set, because the mapping depends on whether key figures
        ' lie on columns or rows. With key figures on columns, a column header counts as a key
        ' figure only when the first column dimension contains key figures.
        If Me.KeyFigDimension.Axis = analyzer.api.BExDimension.BExAxis.COLUMNS Then
            If iCellComponent.CellContext.IsDataCell Then
                Return eFieldCategory.KeyFigure
            ElseIf iCellComponent.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadX Then
                If (CType(iCellComponent.CellContext.ColDimensions.Item(1), RDDimension)).ContainsKeyfigure Then
                    Return eFieldCategory.KeyFigure
                Else
                    Return eFieldCategory.Dimensions
                End If
            ElseIf iCellComponent.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadY Or iCellComponent.CellContext.Type = RDResultSetContext.ResultSetType.DimensionY Then
                Return eFieldCategory.Dimensions
            Else
                Return eFieldCategory.Sum
            End If
        Else
            If iCellComponent.CellContext.IsDataCell Then
                Return eFieldCategory.KeyFigure
            ElseIf iCellComponent.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadY Or iCellComponent.CellContext.Type = RDResultSetContext.ResultSetType.DimensionY Then
                ' With key figures on rows, row headers follow the row dimension and column
                ' headers count as characteristics.
                If iCellComponent.CellContext.RowDimension.ContainsKeyfigure Then
                    Return eFieldCategory.KeyFigure
                Else
                    Return eFieldCategory.Dimensions
                End If
            ElseIf iCellComponent.CellContext.Type = RDResultSetContext.ResultSetType.ColHeadX Then
                Return eFieldCategory.Dimensions
            Else
                Return eFieldCategory.Sum
            End If
        End If
    End Function
#End Region
#End Region

#Region "Add BW Fields from BW Query View"
    Public Function ContainsBWField(ByVal iComponent As RDCellComponent) As RDCellComponent
        If iComponent.Type <> RDCellComponent.eComponentType.BWField Then Return Nothing
        Dim lCatalogBWField As RDCellComponent
        For Each lCatalogBWField In Me.CatalogBWFields.Values
            If lCatalogBWField.CellContext.Type = iComponent.CellContext.Type Then
                If lCatalogBWField.CellContext.Equals(iComponent.CellContext) Then
                    Return lCatalogBWField
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Sub UpdateResultSetContextinFieldCatalog()
        ' Query IDs start at 1. An ID of 0 or below trips this assertion.
        com.sap.bi.et.common.appl.Log.Trace.Assert(Me.QueryID > 0, "Query ID undefined")
        Dim pBWComp, pVariable, pFilter As RDCellComponent
        For Each pBWComp In Me.pBWFields.Values
            If pBWComp.CellContext.QueryID <> Me.QueryID Then pBWComp.CellContext.QueryID = Me.QueryID
        Next
        For Each pVariable In Me.pVariableElements.Values
            If pVariable.CellContext.QueryID <> Me.QueryID Then pVariable.CellContext.QueryID = Me.QueryID
        Next
        For Each pFilter In Me.pFilterElements.Values
            If pFilter.CellContext.QueryID <> Me.QueryID Then pFilter.CellContext.QueryID = Me.QueryID
        Next
    End Sub

    ''' <summary>
    ''' Updates all BW Fields, reference lists, filtered result sets and other elements in all blocks if a Query ID was removed
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateQueryIDsInReportElements()
        Dim lResultSetContext As RDResultSetContext
        Dim pElement As RDbElement

        Dim lBlock As RDBlock
        Dim lCellComponent As RDCellComponent
        For Each pElement In RDReportCommon.Elements.Values
            If TypeOf pElement Is RDBlock Then
                lBlock = RDReportCommon.cRDBlock(pElement)
                If Not lBlock.Query Is Nothing Then
                    ' Only IDs above the removed one shift. Elements of the removed query keep
                    ' their ID, since removal only proceeds when no block uses the query.
                    If lBlock.Query.QueryID > Me.QueryID Then
                        lBlock.SetQueryID(lBlock.Query.QueryID - 1)
                    End If
                End If
            ElseIf TypeOf pElement Is RDCellComponent Then
                lCellComponent = RDReportCommon.cRDCellComponent(pElement)
                lResultSetContext = lCellComponent.CellContext
                If Not lResultSetContext Is Nothing Then
                    If lResultSetContext.QueryID > Me.QueryID Then
                        lResultSetContext.QueryID = lResultSetContext.QueryID - 1
                    End If
                End If
            End If
        Next
    End Sub

    Public Property CatalogBWFields() As RDCellComponents
        Get
            Return Me.pBWFields
        End Get
        Set(ByVal Value As RDCellComponents)
            ' The setter stores clones, not the components passed in. Anything other than a BW
            ' field is logged and skipped.
            Me.pBWFields = New RDCellComponents
            Dim pComp As RDCellComponent
            Dim pCatalogComp As RDCellComponent
            For Each pComp In Value.Values
                If pComp.Type = RDCellComponent.eComponentType.BWField Then
                    pCatalogComp = RDReportCommon.cRDCellComponent(pComp.Clone(False))
                    RDReportCommon.Elements_Remove(pCatalogComp.Guid)  ' remove the trace from the RDreport total list of elements
                    pCatalogComp.OwnFormat = Nothing 'important - else there will be memory errors
                    pCatalogComp.setCoordinates(0, 0)
                    pCatalogComp.IsCatalogField = True
                    Me.pBWFields.Add(pCatalogComp)
                Else
                    com.sap.bi.et.common.appl.Log.Debug.Fail("not allowed", "")
                End If
            Next
        End Set
    End Property

    Public Property CatalogFilterElements() As RDCellComponents
        Get
            Return Me.pFilterElements
        End Get
        Set(ByVal Value As RDCellComponents)
            ' Unlike CatalogBWFields, this setter keeps the passed collection itself.
            Me.pFilterElements = Value
        End Set
    End Property

    Public Property CatalogVariableElements() As RDCellComponents
        Get
            Return Me.pVariableElements
        End Get
        Set(ByVal Value As RDCellComponents)
            ' The passed collection is kept as it is, without copying.
            Me.pVariableElements = Value
        End Set
    End Property
#End Region 'Field Catalogs

#End Region

#Region "Common tree Catalog for Query"

    Private mTreeNodeForBWFields As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
    Public ReadOnly Property TreeNodeForBWFields() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            ' Built once and then cached. Later changes to CatalogBWFields do not show up in the
            ' returned node.
            If mTreeNodeForBWFields Is Nothing Then
                mTreeNodeForBWFields = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv()
                mTreeNodeForBWFields.Text = Me.ToolTip
                mTreeNodeForBWFields.Tag = Me
                RDReportCommon.SetNodeImage(mTreeNodeForBWFields, 442) 'imageindex.queryview
                FieldCategorizationInit(mTreeNodeForBWFields)
                Dim lCatalogComp, lComponent As RDCellComponent
                Dim lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
                For Each lCatalogComp In Me.CatalogBWFields.Values
                    lNode = lCatalogComp.GetTreenode
                    If pShowQueryId Then
                        ' The prefix is written into DisplayString itself: ID 3 and "Revenue" give
                        ' "{3} Revenue". Because the node is built only once, the prefix is not
                        ' added twice.
                        lCatalogComp.DisplayString = "{" & Me.QueryID & "} " & lCatalogComp.DisplayString
                        lNode.Text = lCatalogComp.DisplayString
                    End If

                    Select Case GetFieldCategory(lCatalogComp)
                        Case eFieldCategory.Dimensions
                            Me.pMemberNode.Nodes.Add(lNode)
                        Case eFieldCategory.KeyFigure
                            Me.pKeyfigureNode.Nodes.Add(lNode)
                        ' Sums go under the Characteristics node as well.
                        Case eFieldCategory.Sum
                            Me.pMemberNode.Nodes.Add(lNode)
                    End Select
                    RDReportCommon.SetNodeImage(lNode, lNode.NoChildrenImgIndex, , )
                Next

                ' Sorting by text orders the two category nodes and, below them, the fields within
                ' each.
                mTreeNodeForBWFields.SortOrder = SortOrder.Ascending
                mTreeNodeForBWFields.SortType = Syncfusion.Windows.Forms.Tools.TreeNodeAdvSortType.Text
                mTreeNodeForBWFields.Nodes.Sort()
                Me.pMemberNode.SortOrder = SortOrder.Ascending
                Me.pMemberNode.SortType = Syncfusion.Windows.Forms.Tools.TreeNodeAdvSortType.Text
                Me.pMemberNode.Nodes.Sort()
                Me.pKeyfigureNode.SortOrder = SortOrder.Ascending
                Me.pKeyfigureNode.SortType = Syncfusion.Windows.Forms.Tools.TreeNodeAdvSortType.Text
                Me.pKeyfigureNode.Nodes.Sort()
            End If
            Return mTreeNodeForBWFields
        End Get
    End Property

    Private mTreeNodeForTextFields As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
    Public ReadOnly Property TreeNodeForTextFields() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            If mTreeNodeForTextFields Is Nothing Then
                mTreeNodeForTextFields = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv()
                mTreeNodeForTextFields.Text = Me.ToolTip
                mTreeNodeForTextFields.Tag = Me
                RDReportCommon.SetNodeImage(mTreeNodeForTextFields, 442) 'queryview
                Dim lCatalogComp, lComponent As RDCellComponent
                Dim lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
                For Each lComponent In RDReportCommon.TextElements.Values
                    ' Each query gets its own clones of the shared text elements, stamped with
                    ' this query's ID, so a text field taken from here belongs to this query.
                    lCatalogComp = RDReportCommon.cRDCellComponent(lComponent.Clone(False))
                    lCatalogComp.setCoordinates(0, 0)
                    lNode = lCatalogComp.GetTreenode
                    lCatalogComp.OwnFormat = Nothing 'important - else there will be memory errors
                    lCatalogComp.IsCatalogField = True
                    RDReportCommon.Elements_Remove(lCatalogComp.Guid)  ' remove the trace from the RDreport total list of elements

                    If pShowQueryId Then
                        lCatalogComp.DisplayString = "{" & Me.QueryID & "} " & lCatalogComp.DisplayString
                        lNode.Text = lCatalogComp.DisplayString
                    End If
                    lCatalogComp.CellContext.QueryID = Me.QueryID
                    ' The node carries the clone, not the shared text element.
                    lNode.Tag = lCatalogComp

                    RDReportCommon.SetNodeImage(lNode, lNode.NoChildrenImgIndex, , )
                    mTreeNodeForTextFields.Nodes.Add(lNode)
                Next

            End If
            Return mTreeNodeForTextFields
        End Get
    End Property


    Private mTreeNodeForFilterElements As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
    Public ReadOnly Property TreeNodeForFilterElements() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            If mTreeNodeForFilterElements Is Nothing Then
                mTreeNodeForFilterElements = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv()
                mTreeNodeForFilterElements.Text = Me.ToolTip
                mTreeNodeForFilterElements.Tag = Me
                RDReportCommon.SetNodeImage(mTreeNodeForFilterElements, 442) 'queryview
                Dim lCatalogComp As RDCellComponent
                Dim lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
                For Each lCatalogComp In Me.CatalogFilterElements.Values
                    ' Only filter elements are shown. Components of other types are logged.
                    If lCatalogComp.Type = RDCellComponent.eComponentType.FilterElement Then
                        lNode = lCatalogComp.GetTreenode
                        If pShowQueryId Then
                            lCatalogComp.DisplayString = "{" & Me.QueryID & "} " & lCatalogComp.DisplayString
                            lNode.Text = lCatalogComp.DisplayString
                        End If

                        RDReportCommon.SetNodeImage(lNode, lNode.NoChildrenImgIndex, , )
                        mTreeNodeForFilterElements.Nodes.Add(lNode)
                    Else
                        com.sap.bi.et.common.appl.Log.Debug.Fail("not allowed", "")
                    End If
                Next

                mTreeNodeForFilterElements.SortOrder = SortOrder.Ascending
                mTreeNodeForFilterElements.SortType = Syncfusion.Windows.Forms.Tools.TreeNodeAdvSortType.Text
                mTreeNodeForFilterElements.Nodes.Sort()
            End If
            Return mTreeNodeForFilterElements
        End Get
    End Property

    Private mTreeNodeForVariableElements As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
    Public ReadOnly Property TreeNodeForVariableElements() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            If mTreeNodeForVariableElements Is Nothing Then
                mTreeNodeForVariableElements = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv()
                mTreeNodeForVariableElements.Text = Me.ToolTip
                mTreeNodeForVariableElements.Tag = Me
                RDReportCommon.SetNodeImage(mTreeNodeForVariableElements, 442) 'queryview
                Dim lCatalogComp As RDCellComponent
                Dim lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
                For Each lCatalogComp In Me.CatalogVariableElements.Values
                    If lCatalogComp.Type = RDCellComponent.eComponentType.VariableElement Then
                        lNode = lCatalogComp.GetTreenode
                        If pShowQueryId Then
                            lCatalogComp.DisplayString = "{" & Me.QueryID & "} " & lCatalogComp.DisplayString
                            lNode.Text = lCatalogComp.DisplayString
                        End If

                        RDReportCommon.SetNodeImage(lNode, lNode.NoChildrenImgIndex, , )
                        mTreeNodeForVariableElements.Nodes.Add(lNode)
                    Else
                        com.sap.bi.et.common.appl.Log.Debug.Fail("not allowed", "")
                    End If
                Next

                mTreeNodeForVariableElements.SortOrder = SortOrder.Ascending
                mTreeNodeForVariableElements.SortType = Syncfusion.Windows.Forms.Tools.TreeNodeAdvSortType.Text
                mTreeNodeForVariableElements.Nodes.Sort()
            End If
            Return mTreeNodeForVariableElements
        End Get
    End Property


#End Region 'Toolstreeview

End Class
