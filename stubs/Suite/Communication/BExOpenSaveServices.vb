' Stand-in for the suite's open/save services com.sap.bi.et.BExOpenSaveServices: plain WinForms
' dialogs that list, pick, name, delete and publish the queries, query views and reports of the
' local server (LocalServer), with a history of the objects last used.
Imports com.sap.bi.et.common.BExObjects
Imports com.sap.bi.et.common.BExMsg
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RS_BEX_REPORT

Namespace com.sap.bi.et.BExOpenSaveServices

#Region "Types"
    ''' <summary>The kinds of open/save services.</summary>
    Public Enum OSDataProvType
        BCS_NavigationLayer
        BER_ADAPTER
    End Enum

    ''' <summary>The folders objects can be published into.</summary>
    Public Enum OSFolderView
        PERSONAL
    End Enum

    ''' <summary>An object of the server: technical name, text and type.</summary>
    Public Class OSObjectInfo
        Public ObjTechName As String = ""
        Public ObjText As String = ""
        Public ObjType As BExObjectType
    End Class

    ''' <summary>The object picked in the open dialog.</summary>
    Public Class OSOpenResult
        Public SelectedObjectInfo As New OSObjectInfo
    End Class

    ''' <summary>The name and text given in the save dialog; ObjectSelectedForOverwrite when it names an existing object.</summary>
    Public Class OSSaveAsNewResult
        Public ObjectInfo As New OSObjectInfo
        Public ObjectSelectedForOverwrite As Boolean
    End Class

    ''' <summary>The checks made before a deletion.</summary>
    Public Class OSCheckResult
        Public Authorized As Boolean
        Public WhereUsedList As New ArrayList
        Public ObjLockedByUser As Boolean
        Public OverallOK As Boolean
    End Class

    ''' <summary>The result of a deletion.</summary>
    Public Class OSDeleteResult
        Public Deleted As Boolean
        Public CheckResult As New OSCheckResult
    End Class

    ''' <summary>The open/save services.</summary>
    Public Interface IOSServicesProvider
        Function OpenObject(ByVal iObjType As BExObjectType, ByVal iAllowedTypes As BExObjectType(), ByVal iOwner As Form, ByVal iTitle As String, ByRef eMessages As BExMessages) As OSOpenResult
        Function SaveObjectAsNew(ByVal iObjType As BExObjectType, ByVal iProposedName As String, ByVal iProposedText As String, ByVal iOwner As Form, ByVal iTitle As String, ByRef eMessages As BExMessages) As OSSaveAsNewResult
        Sub PostProcessSaveAsNew(ByVal iResult As OSSaveAsNewResult, ByRef eMessages As BExMessages)
        Sub UpdateHistoryEntry(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByRef eMessages As BExMessages)
        Function DeleteObject(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByVal iForce As Boolean, ByVal iSkipWhereUsed As Boolean, ByVal iShowMessages As Boolean, ByVal iOwner As Form, ByVal iAppName As String, ByRef eMessages As BExMessages) As OSDeleteResult
        Function CreateObjectRefInFolder(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByVal iText As String, ByVal iFolderView As OSFolderView, ByVal iOwner As Form, ByVal iAppName As String, ByRef eMessages As BExMessages) As Boolean
    End Interface

    ''' <summary>Hands out the open/save services.</summary>
    Public NotInheritable Class OSServicesFactory
        ''' <summary>The services of a kind.</summary>
        Public Shared Function GetOpenSaveServicesProvider(ByVal iType As OSDataProvType) As IOSServicesProvider
            Return New OSServicesProvider
        End Function
    End Class
#End Region

    ''' <summary>The open/save services on the local server.</summary>
    Friend Class OSServicesProvider
        Implements IOSServicesProvider

#Region "Catalogue and history"
        ''' <summary>The objects of the given types the server holds, the last used first, then by name.</summary>
        Private Shared Function Catalogue(ByVal iTypes As BExObjectType()) As List(Of OSObjectInfo)
            Dim lList As New List(Of OSObjectInfo)
            For Each lType As BExObjectType In iTypes
                Select Case lType
                    Case BExObjectType.Report, BExObjectType.ReportDesigner
                        For Each lDir As String In Directory.GetDirectories(LocalServer.SubFolder("Reports"))
                            Dim lName As String = Path.GetFileName(lDir)
                            If RS_BEX_REPORTProxy.ReportExists(lName) Then lList.Add(Info(lName, RS_BEX_REPORTProxy.ReportText(lName), BExObjectType.Report))
                        Next
                    Case BExObjectType.Query
                        AddQueryViews(lList, "Queries", "BICS_VIEW/QUERY", BExObjectType.Query)
                    Case BExObjectType.QueryView, BExObjectType.View
                        AddQueryViews(lList, "QueryViews", "BICS_VIEW/QUERY_VIEW", BExObjectType.QueryView)
                End Select
            Next
            Dim lHistory As List(Of String) = History()
            lList.Sort(Function(iA As OSObjectInfo, iB As OSObjectInfo)
                           Dim lA As Integer = lHistory.IndexOf(iA.ObjType.ToString() & ControlChars.Tab & iA.ObjTechName)
                           Dim lB As Integer = lHistory.IndexOf(iB.ObjType.ToString() & ControlChars.Tab & iB.ObjTechName)
                           If lA < 0 Then lA = Integer.MaxValue
                           If lB < 0 Then lB = Integer.MaxValue
                           If lA <> lB Then Return lA.CompareTo(lB)
                           Return String.CompareOrdinal(iA.ObjTechName, iB.ObjTechName)
                       End Function)
            Return lList
        End Function

        ''' <summary>Adds the query views of a server folder; the text is the text attribute of iTextNode.</summary>
        Private Shared Sub AddQueryViews(ByVal iList As List(Of OSObjectInfo), ByVal iFolder As String, ByVal iTextNode As String, ByVal iType As BExObjectType)
            For Each lFile As String In Directory.GetFiles(LocalServer.SubFolder(iFolder), "*.xml")
                Dim lDoc As New XmlDocument
                Dim lText As String = ""
                Try
                    lDoc.Load(lFile)
                    lText = CType(lDoc.SelectSingleNode(iTextNode), XmlElement).GetAttribute("text")
                Catch ex As Exception
                    System.Diagnostics.Trace.WriteLine("Server: " & lFile & ": " & ex.Message)
                End Try
                iList.Add(Info(Path.GetFileNameWithoutExtension(lFile), lText, iType))
            Next
        End Sub

        Private Shared Function Info(ByVal iName As String, ByVal iText As String, ByVal iType As BExObjectType) As OSObjectInfo
            Dim lInfo As New OSObjectInfo
            lInfo.ObjTechName = iName
            lInfo.ObjText = iText
            lInfo.ObjType = iType
            Return lInfo
        End Function

        Private Shared Function HistoryFile() As String
            Return Path.Combine(LocalServer.Folder, "History_" & Environment.UserName & ".tsv")
        End Function

        ''' <summary>The user's last used objects ("type TAB name"), the latest first.</summary>
        Private Shared Function History() As List(Of String)
            If Not File.Exists(HistoryFile()) Then Return New List(Of String)
            Return New List(Of String)(File.ReadAllLines(HistoryFile()))
        End Function

        ''' <summary>Puts an object at the top of the history (iAdd False: takes it out).</summary>
        Private Shared Sub SetHistory(ByVal iType As BExObjectType, ByVal iName As String, ByVal iAdd As Boolean)
            If iType = BExObjectType.ReportDesigner Then iType = BExObjectType.Report
            Dim lEntry As String = iType.ToString() & ControlChars.Tab & LocalServer.TechName(iName)
            Dim lHistory As List(Of String) = History()
            lHistory.Remove(lEntry)
            If iAdd Then lHistory.Insert(0, lEntry)
            If lHistory.Count > 30 Then lHistory.RemoveRange(30, lHistory.Count - 30)
            File.WriteAllLines(HistoryFile(), lHistory.ToArray())
        End Sub

        ''' <summary>Messages of the server in the form the callers take.</summary>
        Private Shared Function Messages(ByVal iSuccess As Boolean, ByVal ParamArray iMessages() As BICS_PROV_MESSAGE) As BExMessages
            Dim lTable As New BICS_PROV_T_MESSAGE
            lTable.AddRange(iMessages)
            Return New BExMessages(lTable, iSuccess)
        End Function
#End Region

#Region "Services"
        ''' <summary>Lets the user pick an object of iObjType (or of the allowed types) in a dialog; Nothing on cancel.</summary>
        Public Function OpenObject(ByVal iObjType As BExObjectType, ByVal iAllowedTypes As BExObjectType(), ByVal iOwner As Form, ByVal iTitle As String, ByRef eMessages As BExMessages) As OSOpenResult Implements IOSServicesProvider.OpenObject
            Dim lTypes As BExObjectType() = iAllowedTypes
            If lTypes Is Nothing Then lTypes = New BExObjectType() {iObjType}
            Using lDialog As New OSObjectDialog(iTitle, Catalogue(lTypes), False)
                If lDialog.ShowDialog(iOwner) <> DialogResult.OK Then Return Nothing
                Dim lResult As New OSOpenResult
                lResult.SelectedObjectInfo = lDialog.SelectedObject
                SetHistory(lResult.SelectedObjectInfo.ObjType, lResult.SelectedObjectInfo.ObjTechName, True)
                Return lResult
            End Using
        End Function

        ''' <summary>Lets the user name a new object (technical name and text) in a dialog that lists the existing
        ''' ones; naming an existing one asks to overwrite it. Nothing on cancel.</summary>
        Public Function SaveObjectAsNew(ByVal iObjType As BExObjectType, ByVal iProposedName As String, ByVal iProposedText As String, ByVal iOwner As Form, ByVal iTitle As String, ByRef eMessages As BExMessages) As OSSaveAsNewResult Implements IOSServicesProvider.SaveObjectAsNew
            Using lDialog As New OSObjectDialog(iTitle, Catalogue(New BExObjectType() {iObjType}), True)
                lDialog.Proposal(iProposedName, iProposedText)
                If lDialog.ShowDialog(iOwner) <> DialogResult.OK Then Return Nothing
                Dim lResult As New OSSaveAsNewResult
                lResult.ObjectInfo = lDialog.SelectedObject
                lResult.ObjectInfo.ObjType = iObjType
                lResult.ObjectSelectedForOverwrite = lDialog.Overwrite
                Return lResult
            End Using
        End Function

        ''' <summary>Enters a newly saved object into the history.</summary>
        Public Sub PostProcessSaveAsNew(ByVal iResult As OSSaveAsNewResult, ByRef eMessages As BExMessages) Implements IOSServicesProvider.PostProcessSaveAsNew
            If iResult Is Nothing Then Exit Sub
            SetHistory(iResult.ObjectInfo.ObjType, iResult.ObjectInfo.ObjTechName, True)
        End Sub

        ''' <summary>Moves a saved object to the top of the history.</summary>
        Public Sub UpdateHistoryEntry(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByRef eMessages As BExMessages) Implements IOSServicesProvider.UpdateHistoryEntry
            SetHistory(iObjType, iTechName, True)
        End Sub

        ''' <summary>Deletes a report of the server after checking that it exists, may be changed and is not
        ''' locked by another session; with iShowMessages a refusal is shown to the user.</summary>
        Public Function DeleteObject(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByVal iForce As Boolean, ByVal iSkipWhereUsed As Boolean, ByVal iShowMessages As Boolean, ByVal iOwner As Form, ByVal iAppName As String, ByRef eMessages As BExMessages) As OSDeleteResult Implements IOSServicesProvider.DeleteObject
            Dim lResult As New OSDeleteResult
            Dim lName As String = LocalServer.TechName(iTechName)
            Dim lMessage As BICS_PROV_MESSAGE = Nothing
            If Not RS_BEX_REPORTProxy.ReportExists(lName) Then
                lMessage = LocalServer.NewMessage("001", "E", iTechName)
            Else
                lResult.CheckResult.Authorized = RS_BEX_REPORTProxy.ChangeAllowed(lName)
                Dim lOwner As String = LocalServer.LockOwner("ERPT", lName)
                lResult.CheckResult.ObjLockedByUser = (lOwner <> "" AndAlso lOwner <> LocalServer.Session)
                If Not lResult.CheckResult.Authorized Then
                    lMessage = LocalServer.NewMessage("004", "E", lName)
                ElseIf lResult.CheckResult.ObjLockedByUser Then
                    lMessage = LocalServer.NewMessage("002", "E", lName, LocalServer.SessionUser(lOwner))
                End If
            End If
            If lMessage IsNot Nothing Then
                eMessages = Messages(False, lMessage)
                If iShowMessages Then BExMessageGlobal.BExMsgBox(eMessages, "The report was not deleted.", iAppName, iOwner)
                Return lResult
            End If
            Directory.Delete(RS_BEX_REPORTProxy.ReportFolder(lName), True)
            LocalServer.Unlock("ERPT", lName)
            SetHistory(BExObjectType.Report, lName, False)
            System.Diagnostics.Trace.WriteLine("Server: report " & lName & " deleted")
            lResult.Deleted = True
            lResult.CheckResult.OverallOK = True
            eMessages = Messages(True)
            Return lResult
        End Function

        ''' <summary>Publishes an object of the server into a folder of the user (Folders\VIEW_user.tsv of the
        ''' server, lines "type TAB name TAB text") and tells the user.</summary>
        Public Function CreateObjectRefInFolder(ByVal iObjType As BExObjectType, ByVal iTechName As String, ByVal iText As String, ByVal iFolderView As OSFolderView, ByVal iOwner As Form, ByVal iAppName As String, ByRef eMessages As BExMessages) As Boolean Implements IOSServicesProvider.CreateObjectRefInFolder
            Dim lName As String = LocalServer.TechName(iTechName)
            If Not RS_BEX_REPORTProxy.ReportExists(lName) Then
                eMessages = Messages(False, LocalServer.NewMessage("001", "E", iTechName))
                BExMessageGlobal.BExMsgBox(eMessages, "The report was not published.", iAppName, iOwner)
                Return False
            End If
            Dim lFile As String = Path.Combine(LocalServer.SubFolder("Folders"), iFolderView.ToString() & "_" & Environment.UserName & ".tsv")
            Dim lLines As New List(Of String)
            If File.Exists(lFile) Then lLines.AddRange(File.ReadAllLines(lFile))
            Dim lKey As String = iObjType.ToString() & ControlChars.Tab & lName & ControlChars.Tab
            lLines.RemoveAll(Function(iLine As String) iLine.StartsWith(lKey))
            lLines.Add(lKey & iText)
            File.WriteAllLines(lFile, lLines.ToArray())
            System.Diagnostics.Trace.WriteLine("Server: " & lName & " published into folder " & iFolderView.ToString())
            eMessages = Messages(True)
            BExMessageGlobal.BExMsgBox(eMessages, "Report " & lName & " (" & iText & ") was published into the folder " & iFolderView.ToString() & ".", iAppName, iOwner)
            Return True
        End Function
#End Region

    End Class

    ''' <summary>The dialog that lists objects of the server and takes a technical name (and, to save, a text).</summary>
    Friend Class OSObjectDialog
        Inherits Form

#Region "Fields"
        Private mObjects As List(Of OSObjectInfo)
        Private mSave As Boolean
        Private mList As New ListView
        Private mName As New TextBox
        Private mText As New TextBox
        Private mSelected As OSObjectInfo
        Private mOverwrite As Boolean
#End Region

        ''' <summary>A dialog on iObjects; iSave adds the text field and the checks of a new name.</summary>
        Public Sub New(ByVal iTitle As String, ByVal iObjects As List(Of OSObjectInfo), ByVal iSave As Boolean)
            mObjects = iObjects
            mSave = iSave
            Text = iTitle
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(560, 400)
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False

            mList.View = View.Details
            mList.FullRowSelect = True
            mList.MultiSelect = False
            mList.HideSelection = False
            mList.SetBounds(8, 8, 544, CInt(IIf(iSave, 280, 308)))
            mList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            mList.Columns.Add("Technical Name", 200)
            mList.Columns.Add("Description", 240)
            mList.Columns.Add("Type", 90)
            For Each lInfo As OSObjectInfo In iObjects
                mList.Items.Add(New ListViewItem(New String() {lInfo.ObjTechName, lInfo.ObjText, lInfo.ObjType.ToString()}))
            Next
            AddHandler mList.SelectedIndexChanged, AddressOf ListSelected
            AddHandler mList.DoubleClick, AddressOf OkClicked
            Controls.Add(mList)

            AddField("Technical Name:", mName, CInt(IIf(iSave, 298, 326)))
            If iSave Then AddField("Description:", mText, 326)

            Dim lOk As New Button
            lOk.Text = "OK"
            lOk.SetBounds(388, 364, 80, 26)
            lOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            AddHandler lOk.Click, AddressOf OkClicked
            Dim lCancel As New Button
            lCancel.Text = "Cancel"
            lCancel.DialogResult = DialogResult.Cancel
            lCancel.SetBounds(472, 364, 80, 26)
            lCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.Add(lOk)
            Controls.Add(lCancel)
            AcceptButton = lOk
            CancelButton = lCancel
        End Sub

        Private Sub AddField(ByVal iLabel As String, ByVal iBox As TextBox, ByVal iTop As Integer)
            Dim lLabel As New Label
            lLabel.Text = iLabel
            lLabel.SetBounds(8, iTop + 3, 110, 20)
            lLabel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            iBox.SetBounds(120, iTop, 432, 22)
            iBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            Controls.Add(lLabel)
            Controls.Add(iBox)
        End Sub

        ''' <summary>Puts a proposed name and text into the fields.</summary>
        Public Sub Proposal(ByVal iName As String, ByVal iText As String)
            mName.Text = iName
            mText.Text = iText
        End Sub

        ''' <summary>The object picked or named.</summary>
        Public ReadOnly Property SelectedObject() As OSObjectInfo
            Get
                Return mSelected
            End Get
        End Property

        ''' <summary>True if the name given to save is that of an existing object the user chose to overwrite.</summary>
        Public ReadOnly Property Overwrite() As Boolean
            Get
                Return mOverwrite
            End Get
        End Property

        Private Function Find(ByVal iName As String) As OSObjectInfo
            For Each lInfo As OSObjectInfo In mObjects
                If lInfo.ObjTechName = iName Then Return lInfo
            Next
            Return Nothing
        End Function

        Private Sub ListSelected(ByVal sender As Object, ByVal e As EventArgs)
            If mList.SelectedIndices.Count = 0 Then Exit Sub
            Dim lInfo As OSObjectInfo = mObjects(mList.SelectedIndices(0))
            mName.Text = lInfo.ObjTechName
            If mSave Then mText.Text = lInfo.ObjText
        End Sub

        ''' <summary>Checks the name: to open, an object that exists; to save, a valid name and a text, and
        ''' for an existing name the user's consent to overwrite it.</summary>
        Private Sub OkClicked(ByVal sender As Object, ByVal e As EventArgs)
            Dim lName As String = LocalServer.TechName(mName.Text)
            If lName = "" Then
                MessageBox.Show(Me, "Enter a technical name of up to 30 letters, digits or underscores.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            Dim lFound As OSObjectInfo = Find(lName)
            If Not mSave Then
                If lFound Is Nothing Then
                    MessageBox.Show(Me, "There is no object " & lName & " on the server.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                mSelected = lFound
            Else
                If mText.Text.Trim() = "" Then
                    MessageBox.Show(Me, "Enter a description.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                If lFound IsNot Nothing Then
                    Dim lOwner As String = LocalServer.LockOwner("ERPT", lName)
                    If lOwner <> "" AndAlso lOwner <> LocalServer.Session Then
                        MessageBox.Show(Me, LocalServer.NewMessage("002", "E", lName, LocalServer.SessionUser(lOwner)).TEXT, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If MessageBox.Show(Me, lName & " already exists. Do you want to overwrite it?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
                    mOverwrite = True
                End If
                mSelected = New OSObjectInfo
                mSelected.ObjTechName = lName
                mSelected.ObjText = mText.Text.Trim()
            End If
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
