' Stand-in for the remote-call proxies of the server's client library: each call is carried out
' against the local, file-backed server (LocalServer).
Imports System.Diagnostics
Imports System.Text

Namespace com.sap.bi.et.Communication.RS_BEX_REPORT

    ''' <summary>The report calls: load and save a report, and serve the query view of a query.</summary>
    ''' <remarks>A report NAME is the folder Reports\NAME of the server with Designer.xml (the designer
    ''' XML), ReportItem.xml (the report-item XML) and Report.xml (header, description, version, text
    ''' rows, cross references).</remarks>
    Public Class RS_BEX_REPORTProxy

#Region "Helpers"
        ''' <summary>Ends a call with a message: sets the return code and the error text, adds the message.</summary>
        Private Shared Sub Fail(ByVal iSubrc As Integer, ByRef eSubrc As Integer, ByRef eErrorText As String, ByVal iMessages As BICS_PROV_T_MESSAGE, ByVal iMessage As BICS_PROV_MESSAGE)
            eSubrc = iSubrc
            eErrorText = iMessage.TEXT
            iMessages.Add(iMessage)
            Trace.WriteLine("Server: " & iMessage.TEXT)
        End Sub

        ''' <summary>The folder of a report.</summary>
        Friend Shared Function ReportFolder(ByVal iName As String) As String
            Return Path.Combine(LocalServer.SubFolder("Reports"), iName)
        End Function

        ''' <summary>True if the server holds the report.</summary>
        Friend Shared Function ReportExists(ByVal iName As String) As Boolean
            Return iName <> "" AndAlso File.Exists(Path.Combine(ReportFolder(iName), "Designer.xml"))
        End Function

        ''' <summary>True if the report may be changed: its files are not write-protected.</summary>
        Friend Shared Function ChangeAllowed(ByVal iName As String) As Boolean
            Return (File.GetAttributes(Path.Combine(ReportFolder(iName), "Designer.xml")) And FileAttributes.ReadOnly) = 0
        End Function

        ''' <summary>The description of a stored report.</summary>
        Friend Shared Function ReportText(ByVal iName As String) As String
            Dim lDoc As New XmlDocument
            lDoc.Load(Path.Combine(ReportFolder(iName), "Report.xml"))
            Return lDoc.DocumentElement.GetAttribute("TEXT")
        End Function
#End Region

#Region "Reports"
        ''' <summary>Loads a report. With CHECK_AUTH_ONLY = "X" only the authorizations are returned; with
        ''' ENQUEUE_MODE = "X" the report is locked for this session (refused while another session holds it).</summary>
        Public Sub RS_BEX_REPORT_LOAD_RFC(ByVal iIpar As RSER_IPAR_OBJGET, ByRef eXml As String, ByRef eErptName As String, _
                                          ByRef eHeader As RSER_X_HEADER, ByRef eText As RSER_X_TEXT, ByRef eErptText As String, _
                                          ByRef eTexts As RSER_X_ERPTTEXTSTable, ByRef eXref As RSER_X_ERPTXREFTable, ByRef eSubrc As Integer, _
                                          ByRef eEpar As RSER_EPAR_OBJGET, ByRef eMessages As BICS_PROV_T_MESSAGE, ByRef eErrorText As String)
            eSubrc = 0
            eErrorText = ""
            If eMessages Is Nothing Then eMessages = New BICS_PROV_T_MESSAGE
            If eEpar Is Nothing Then eEpar = New RSER_EPAR_OBJGET
            eEpar.DISPLAY_AUTH = ""
            eEpar.CHANGE_AUTH = ""
            If Not CommunicationFactory.Connected Then
                Fail(12, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("009", "E", ""))
                Exit Sub
            End If
            Dim lName As String = LocalServer.TechName(iIpar.OBJID)
            If lName = "" Then
                Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("007", "E", iIpar.OBJID))
                Exit Sub
            End If
            If Not ReportExists(lName) Then
                Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("001", "E", lName))
                Exit Sub
            End If
            eEpar.DISPLAY_AUTH = "X"
            If ChangeAllowed(lName) Then eEpar.CHANGE_AUTH = "X"
            If iIpar.CHECK_AUTH_ONLY = "X" Then Exit Sub

            If iIpar.ENQUEUE_MODE = "X" Then
                If eEpar.CHANGE_AUTH <> "X" Then
                    Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("004", "E", lName))
                    Exit Sub
                End If
                If Not LocalServer.Lock("ERPT", lName) Then
                    Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("002", "E", lName, LocalServer.SessionUser(LocalServer.LockOwner("ERPT", lName))))
                    Exit Sub
                End If
            End If

            Dim lFolder As String = ReportFolder(lName)
            Dim lDoc As New XmlDocument
            lDoc.Load(Path.Combine(lFolder, "Report.xml"))
            Dim lRoot As XmlElement = lDoc.DocumentElement
            eXml = File.ReadAllText(Path.Combine(lFolder, "Designer.xml"), Encoding.UTF8)
            eErptName = lName
            eHeader = New RSER_X_HEADER
            eHeader.REPORT_ID = lRoot.GetAttribute("REPORT_ID")
            eHeader.OBJVERS = lRoot.GetAttribute("OBJVERS")
            eText = New RSER_X_TEXT
            eText.REPORT_ID = eHeader.REPORT_ID
            eText.TEXT = lRoot.GetAttribute("TEXT")
            eErptText = lRoot.GetAttribute("VERSION")
            eTexts = New RSER_X_ERPTTEXTSTable
            For Each lNode As XmlElement In lRoot.SelectNodes("TEXTS/ROW[@LANGU='" & CommunicationFactory.SAPConnection.BWLanguage & "']")
                Dim lRow As New RSER_X_ERPTTEXTS
                lRow.REPORT_ID = eHeader.REPORT_ID
                lRow.OBJVERS = eHeader.OBJVERS
                lRow.LANGU = lNode.GetAttribute("LANGU")
                lRow.TEXT_KEY = lNode.GetAttribute("TEXT_KEY")
                lRow.TEXT_ORDNUMC = lNode.GetAttribute("TEXT_ORDNUMC")
                lRow.TEXT = lNode.InnerText
                eTexts.Add(lRow)
            Next
            eXref = New RSER_X_ERPTXREFTable
            For Each lNode As XmlElement In lRoot.SelectNodes("XREF/ROW")
                Dim lRow As New RSER_X_ERPTXREF
                lRow.COUNTER = lNode.GetAttribute("COUNTER")
                lRow.OBJNM = lNode.GetAttribute("OBJNM")
                lRow.TLOGO = lNode.GetAttribute("TLOGO")
                eXref.Add(lRow)
            Next
            Trace.WriteLine("Server: report " & lName & " loaded" & IIf(iIpar.ENQUEUE_MODE = "X", " and locked", "").ToString())
        End Sub

        ''' <summary>Saves a report under the header's technical name: designer XML, report-item XML,
        ''' description, version, the text rows of their language and the cross references numbered 1..n.
        ''' IS_NEW = "X" refuses an existing name; ENQUEUE_MODE = "X" keeps the report locked for this session.</summary>
        Public Sub RS_BEX_REPORT_SAVE_RFC(ByVal iXml As String, ByVal iRiXml As String, ByVal iHeader As RSER_X_HEADER, _
                                          ByVal iText As RSER_X_TEXT, ByVal iTexts As RSER_X_ERPTTEXTSTable, ByVal iObjSet As RSER_IPAR_OBJSET, _
                                          ByVal iVersion As String, ByRef eSubrc As Integer, ByRef eErrorText As String, _
                                          ByRef eMessages As BICS_PROV_T_MESSAGE, ByVal iXref As RSER_X_ERPTXREFTable)
            eSubrc = 0
            eErrorText = ""
            If eMessages Is Nothing Then eMessages = New BICS_PROV_T_MESSAGE
            If Not CommunicationFactory.Connected Then
                Fail(12, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("009", "E", ""))
                Exit Sub
            End If
            Dim lName As String = LocalServer.TechName(iHeader.REPORT_ID)
            If lName = "" Then
                Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("007", "E", iHeader.REPORT_ID))
                Exit Sub
            End If
            Dim lExists As Boolean = ReportExists(lName)
            If lExists AndAlso iObjSet.IS_NEW = "X" Then
                Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("003", "E", lName))
                Exit Sub
            End If
            If lExists AndAlso Not ChangeAllowed(lName) Then
                Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("004", "E", lName))
                Exit Sub
            End If
            Dim lOwner As String = LocalServer.LockOwner("ERPT", lName)
            If lOwner <> "" AndAlso lOwner <> LocalServer.Session Then
                Fail(4, eSubrc, eErrorText, eMessages, LocalServer.NewMessage("002", "E", lName, LocalServer.SessionUser(lOwner)))
                Exit Sub
            End If
            If iObjSet.ENQUEUE_MODE = "X" Then LocalServer.Lock("ERPT", lName)

            Dim lFolder As String = ReportFolder(lName)
            Directory.CreateDirectory(lFolder)
            Dim lDoc As New XmlDocument
            Dim lOldTexts As XmlNodeList = Nothing
            If File.Exists(Path.Combine(lFolder, "Report.xml")) Then
                Dim lOld As New XmlDocument
                lOld.Load(Path.Combine(lFolder, "Report.xml"))
                lOldTexts = lOld.SelectNodes("Report/TEXTS/ROW")
            End If
            Dim lRoot As XmlElement = lDoc.CreateElement("Report")
            lDoc.AppendChild(lRoot)
            lRoot.SetAttribute("REPORT_ID", lName)
            lRoot.SetAttribute("OBJVERS", IIf(String.IsNullOrEmpty(iHeader.OBJVERS), "A", iHeader.OBJVERS).ToString())
            lRoot.SetAttribute("TEXT", iText.TEXT)
            lRoot.SetAttribute("VERSION", iVersion)
            Dim lTexts As XmlElement = lDoc.CreateElement("TEXTS")
            lRoot.AppendChild(lTexts)
            ' The rows of the languages saved now replace the stored ones; the other languages stay.
            Dim lLanguages As New List(Of String)
            If iTexts IsNot Nothing Then
                For Each lRow As RSER_X_ERPTTEXTS In iTexts
                    If Not lLanguages.Contains(lRow.LANGU) Then lLanguages.Add(lRow.LANGU)
                Next
            End If
            If Not lLanguages.Contains(CommunicationFactory.SAPConnection.BWLanguage) Then lLanguages.Add(CommunicationFactory.SAPConnection.BWLanguage)
            If lOldTexts IsNot Nothing Then
                For Each lNode As XmlElement In lOldTexts
                    If Not lLanguages.Contains(lNode.GetAttribute("LANGU")) Then lTexts.AppendChild(lDoc.ImportNode(lNode, True))
                Next
            End If
            If iTexts IsNot Nothing Then
                For Each lRow As RSER_X_ERPTTEXTS In iTexts
                    Dim lNode As XmlElement = lDoc.CreateElement("ROW")
                    lNode.SetAttribute("LANGU", lRow.LANGU)
                    lNode.SetAttribute("TEXT_KEY", lRow.TEXT_KEY)
                    lNode.SetAttribute("TEXT_ORDNUMC", lRow.TEXT_ORDNUMC)
                    lNode.InnerText = lRow.TEXT
                    lTexts.AppendChild(lNode)
                Next
            End If
            Dim lXref As XmlElement = lDoc.CreateElement("XREF")
            lRoot.AppendChild(lXref)
            If iXref IsNot Nothing Then
                Dim lCounter As Integer = 0
                For Each lRow As RSER_X_ERPTXREF In iXref
                    lCounter += 1
                    Dim lNode As XmlElement = lDoc.CreateElement("ROW")
                    lNode.SetAttribute("COUNTER", lCounter.ToString())
                    lNode.SetAttribute("OBJNM", lRow.OBJNM)
                    lNode.SetAttribute("TLOGO", lRow.TLOGO)
                    lXref.AppendChild(lNode)
                Next
            End If
            File.WriteAllText(Path.Combine(lFolder, "Designer.xml"), iXml, Encoding.UTF8)
            File.WriteAllText(Path.Combine(lFolder, "ReportItem.xml"), iRiXml, Encoding.UTF8)
            lDoc.Save(Path.Combine(lFolder, "Report.xml"))
            Trace.WriteLine("Server: report " & lName & " saved (version " & iVersion & ")")
        End Sub
#End Region

#Region "Query views"
        ''' <summary>The query-view XML (root BICS_VIEW) of a query (iKind "QUERY") or a query view ("VIEW")
        ''' the server holds; for an unknown name Nothing with a message.</summary>
        Friend Shared Function ReadQueryView(ByVal iName As String, ByVal iKind As String, ByRef eErrorText As String, ByVal iMessages As BICS_PROV_T_MESSAGE) As XmlDocument
            Dim lSubrc As Integer
            eErrorText = ""
            If Not CommunicationFactory.Connected Then
                Fail(12, lSubrc, eErrorText, iMessages, LocalServer.NewMessage("009", "E", ""))
                Return Nothing
            End If
            Dim lIsView As Boolean = (iKind = "VIEW")
            Dim lName As String = LocalServer.TechName(iName)
            Dim lFile As String = Path.Combine(LocalServer.SubFolder(CStr(IIf(lIsView, "QueryViews", "Queries"))), lName & ".xml")
            If lName = "" OrElse Not File.Exists(lFile) Then
                Fail(4, lSubrc, eErrorText, iMessages, LocalServer.NewMessage(CStr(IIf(lIsView, "006", "005")), "E", iName))
                Return Nothing
            End If
            Dim lDoc As New XmlDocument
            lDoc.Load(lFile)
            Trace.WriteLine("Server: query view of " & iKind & " " & lName & " served")
            Return lDoc
        End Function

        ''' <summary>Serves the query-view XML of a query or query view.</summary>
        Public Function GET_Serialized_Queryview(ByVal iName As String, ByVal iKind As String, ByRef eErrorText As String, _
                                                 ByRef eMessages As BICS_PROV_T_MESSAGE, ByVal iWithTexts As Boolean) As XmlDocument
            If eMessages Is Nothing Then eMessages = New BICS_PROV_T_MESSAGE
            Return ReadQueryView(iName, iKind, eErrorText, eMessages)
        End Function
#End Region

    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RSBOLAP_BICS_CONSUMER

    ''' <summary>The query-view call of older servers.</summary>
    Public Class RSBOLAP_BICS_CONSUMERProxy

        ''' <summary>Serves the query-view XML of a query or query view; eHasVariables tells whether it has
        ''' variables.</summary>
        Public Function BICS_GET_Serialized_Queryview(ByVal iName As String, ByVal iKind As String, ByRef eErrorText As String, _
                                                      ByRef eMessages As BICS_PROV_MESSAGETable, ByVal iWithTexts As Boolean, _
                                                      ByRef eHasVariables As Boolean, ByRef eMemoryError As Boolean) As XmlDocument
            Dim lMessages As New RS_BEX_REPORT.BICS_PROV_T_MESSAGE
            Dim lDoc As XmlDocument = RS_BEX_REPORT.RS_BEX_REPORTProxy.ReadQueryView(iName, iKind, eErrorText, lMessages)
            If eMessages Is Nothing Then eMessages = New BICS_PROV_MESSAGETable
            For Each lMessage As RS_BEX_REPORT.BICS_PROV_MESSAGE In lMessages
                Dim lRow As New BICS_PROV_MESSAGE
                lRow.MSGID = lMessage.MSGID
                lRow.MSGNO = lMessage.MSGNO
                lRow.MSGTY = lMessage.MSGTY
                lRow.MSGV1 = lMessage.MSGV1
                lRow.MSGV2 = lMessage.MSGV2
                lRow.TEXT = lMessage.TEXT
                eMessages.Add(lRow)
            Next
            eMemoryError = False
            eHasVariables = lDoc IsNot Nothing AndAlso lDoc.SelectSingleNode("BICS_VIEW/VARIABLES/VARIABLE") IsNot Nothing
            Return lDoc
        End Function

    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RZX2

    ''' <summary>The lock release call.</summary>
    Public Class RZX2Proxy

        ''' <summary>Creates the table of objects to release.</summary>
        Public Sub RZX2_OBJECT_DEQUEUE_CreateTables(ByRef eObjects As RSZW_IPAR_OBJDEQUEUETable)
            eObjects = New RSZW_IPAR_OBJDEQUEUETable
        End Sub

        ''' <summary>Releases this session's locks on the given objects (a lock of another session stays).
        ''' Return code 8 for an empty table or name, 12 without logon.</summary>
        Public Sub RZX2_OBJECT_DEQUEUE(ByRef eSubrc As Integer, ByVal iObjects As RSZW_IPAR_OBJDEQUEUETable)
            eSubrc = 0
            If Not CommunicationFactory.Connected Then
                eSubrc = 12
                Exit Sub
            End If
            If iObjects Is Nothing OrElse iObjects.Count = 0 Then
                eSubrc = 8
                Exit Sub
            End If
            For Each lRow As RSZW_IPAR_OBJDEQUEUE In iObjects
                Dim lName As String = LocalServer.TechName(lRow.OBJID)
                If lName = "" Then
                    eSubrc = 8
                Else
                    LocalServer.Unlock(lRow.OBJTYPE, lName)
                    Trace.WriteLine("Server: " & lRow.OBJTYPE & " " & lName & " unlocked")
                End If
            Next
        End Sub

    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RZX0

    ''' <summary>The hierarchy level call.</summary>
    Public Class RZX0Proxy

        ''' <summary>Returns the child nodes of the requested nodes (empty NODEKEY: the top level) of a
        ''' hierarchy, read from Hierarchies\HIENM.txt of the server (lines NODEKEY, parent NODEKEY, CHAVL,
        ''' text, InfoObject, folder flag, tab-separated). eErrorHandle is 4 if the hierarchy is unknown.</summary>
        Public Sub rszxHierlevelGet(ByVal iRequests As RSZX_IPAR_HLVL_GETTable, ByVal iExport As RSZX_EPAR_HLVL_GETTable, _
                                    ByVal eValues As RSZX_HVALUESTable, ByRef eErrorHandle As Integer)
            eErrorHandle = 0
            For Each lRequest As RSZX_IPAR_HLVL_GET In iRequests
                Dim lFile As String = Path.Combine(LocalServer.SubFolder("Hierarchies"), LocalServer.TechName(lRequest.HIENM) & ".txt")
                If Not File.Exists(lFile) Then
                    eErrorHandle = 4
                    Exit Sub
                End If
                For Each lLine As String In File.ReadAllLines(lFile)
                    Dim lCells() As String = lLine.Split(ControlChars.Tab)
                    If lCells.Length >= 6 AndAlso lCells(1) = lRequest.NODEKEY Then
                        Dim lNode As New RSZX_HVALUES
                        lNode.NODEKEY = lCells(0)
                        lNode.RELATKEY = lCells(1)
                        lNode.CHAVL = lCells(2)
                        ' The external form is a plain copy of the internal value in this stub, so
                        ' no conversion exit (such as ALPHA, which drops leading zeros) is
                        ' applied, whereas a real BW server returns the converted external form in
                        ' CHAVL_EXT.
                        lNode.CHAVL_EXT = lCells(2)
                        lNode.TXTLG = lCells(3)
                        lNode.NIOBJNM = lCells(4)
                        lNode.IS_FOLDER = lCells(5)
                        eValues.Add(lNode)
                    End If
                Next
            Next
        End Sub

    End Class

End Namespace
