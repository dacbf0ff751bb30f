''' <summary>
''' Shows a dialog for a lost server connection. Init stores the exception and localizes every
''' caption through BExTextPool.R3Text. It then either fills the list view with the exception's
''' messages or, when there are none, shows only the exception text. Each list row keeps its
''' BExMessage in Tag. A double-click reads that message back, has GetLongText write its long text
''' to a temporary HTML file and opens that file with the shell. Init must run after
''' InitializeComponent, since it writes to the designer-created controls.
''' </summary>
Public Class BExServerError

    Private pException As com.sap.bi.et.analyzer.api.BExApplication.BExConnectionLostException

    Public Sub New(ByVal iException As com.sap.bi.et.analyzer.api.BExApplication.BExConnectionLostException)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init(iException)
    End Sub

    ''' <summary>
    ''' Pairs a hidden key with display text; ToString returns the text, so a list control shows the
    ''' text rather than the key.
    ''' </summary>
    Private Class ListBoxEntry
        Private pKey As Object
        Private pText As String
        Public ReadOnly Property Key() As Object
            Get
                Return pKey
            End Get
        End Property

        Public Sub New(ByVal iKey As Object, ByVal iText As String)
            pKey = iKey
            pText = iText
        End Sub

        Public Overrides Function ToString() As String
            ToString = pText
        End Function

    End Class

    Private Sub AddMessageToList()
        Dim lState As Integer
        Dim lLvi As System.Windows.Forms.ListViewItem
        Dim oMessage As com.sap.bi.et.analyzer.api.BExMessage

        For Each oMessage In pException.MessageCollection

            Select Case oMessage.MsgTy
                Case analyzer.api.BExMessage.MessageType.E
                    lState = 2
                Case analyzer.api.BExMessage.MessageType.W
                    lState = 0
                Case analyzer.api.BExMessage.MessageType.I
                    lState = 1
                Case analyzer.api.BExMessage.MessageType.A
                    lState = 2
                Case analyzer.api.BExMessage.MessageType.S
                    lState = 3
                Case analyzer.api.BExMessage.MessageType.X
                    lState = 2
                Case Else
                    common.appl.Log.Debug.Fail("Case Else", "")
            End Select

            ' The first column stays blank so the type column shows only the icon; the other three
            ' fill the message class, number and description columns in that order.
            lLvi = New System.Windows.Forms.ListViewItem(New String() {"", oMessage.Arbgb, oMessage.TextNR, oMessage.Text}, lState)
            ' The double-click handler reads the message back from Tag to build its long text.
            lLvi.Tag = oMessage
            ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {lLvi})
        Next

    End Sub

    ''' <summary>
    ''' Returns the path of a new temporary HTML file holding the message long text, or an empty
    ''' string when the message has no Arbgb or the long text equals the short text, since then
    ''' there is nothing more to show.
    ''' </summary>
    Private Shared Function GetLongText(ByVal iMessage As com.sap.bi.et.analyzer.api.BExMessage) As String
        Dim lFileName As String
        Dim lFile As IO.StreamWriter
        Dim lText As String

        If iMessage.Arbgb = "" Then
            Return ""
        End If

        lText = Communication.BExTextPool.BWMessageLongText(iMessage.Arbgb, iMessage.TextNR, iMessage.Text, New String() {iMessage.MSGV1, iMessage.MSGV2, iMessage.MSGV3, iMessage.MSGV4})
        If lText = iMessage.Text Then
            Return ""
        End If

        ' The GUID part keeps each call's file name distinct, so files already opened by the shell
        ' are not overwritten.
        lFileName = common.BExFileServices.GetTempPathFN + "\BExError_" + common.BExGUID.GetGuid25 + ".html"

        lFile = New System.IO.StreamWriter(lFileName)
        lFile.Write(lText)
        lFile.Close()

        Return lFileName
    End Function

#Region "Private Properties"
    Private Sub Init(ByVal iException As com.sap.bi.et.analyzer.api.BExApplication.BExConnectionLostException)
        pException = iException
        lblConnectionClosed.Text = Communication.BExTextPool.R3Text("ConnectionClosed", lblConnectionClosed.Text)
        lblDetailedDescription.Text = Communication.BExTextPool.R3Text("DetailedDescription", lblDetailedDescription.Text)
        lblServerError.Text = Communication.BExTextPool.R3Text("ServerError", lblServerError.Text)
        cmdOk.Text = Communication.BExTextPool.R3Text("Ok", cmdOk.Text)
        clhType.Text = Communication.BExTextPool.R3Text("Type", clhType.Text)
        clhMsgClass.Text = Communication.BExTextPool.R3Text("MessageClass", clhMsgClass.Text)
        clhNumber.Text = Communication.BExTextPool.R3Text("MessageNumber", clhNumber.Text)
        clhDescription.Text = Communication.BExTextPool.R3Text("Description", clhDescription.Text)
        ' Set before the branch below, which decides whether this text or the message list is the
        ' visible one.
        tbxErrorText.Text = iException.Message

        If pException.MessageCollection.Count > 0 Then
            AddMessageToList()
            tbxErrorText.Visible = False
        Else
            ListView1.Visible = False
            tbxErrorText.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Opens the long text of the first selected message with the program associated with its file
    ''' type; any exception from the lookup, the file writing or the launch is only logged.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim lMessage As com.sap.bi.et.analyzer.api.BExMessage
        Dim lFileName As String

        Try
            If ListView1.SelectedItems.Item(0) Is Nothing Then
                Return
            End If
            lMessage = CType(ListView1.SelectedItems.Item(0).Tag, com.sap.bi.et.analyzer.api.BExMessage)
            lFileName = GetLongText(lMessage)
            'If the messagetext and the message long text is the same file name will be empty, no need to open the file 
            If lFileName <> "" Then
                System.Diagnostics.Process.Start(lFileName)
            End If
        Catch Ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(Ex, Nothing)
            'That something doesnt work is not something that should matter to the user
        End Try
    End Sub

    Private Function StringToBytes(ByVal iString As String) As Byte()
        Dim lBytes() As Byte = Nothing
        Dim i As Integer
        For i = 0 To Len(iString) - 1
            ReDim Preserve lBytes(i)
            lBytes(i) = Asc(Mid(iString, i + 1, 1))
        Next

        Return lBytes

    End Function

#End Region

End Class
