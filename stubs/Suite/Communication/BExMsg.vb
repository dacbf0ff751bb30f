' Stand-in for the suite's message helpers com.sap.bi.et.common.BExMsg: the messages of remote calls
' and the message box that shows them.

Namespace com.sap.bi.et.common.BExMsg

    ''' <summary>The messages of a remote call (type, class, number, text) and whether the call succeeded.</summary>
    Public Class BExMessages

        Friend mItems As New List(Of String())
        Friend mSuccess As Boolean

        ''' <summary>The messages of a report call.</summary>
        Public Sub New(ByVal iMessages As Global.com.sap.bi.et.Communication.RS_BEX_REPORT.BICS_PROV_T_MESSAGE, ByVal iSuccess As Boolean)
            mSuccess = iSuccess
            If iMessages Is Nothing Then Exit Sub
            For Each lMessage As Global.com.sap.bi.et.Communication.RS_BEX_REPORT.BICS_PROV_MESSAGE In iMessages
                mItems.Add(New String() {lMessage.MSGTY, lMessage.MSGID, lMessage.MSGNO, lMessage.TEXT})
            Next
        End Sub

        ''' <summary>The messages of a query-view call.</summary>
        Public Sub New(ByVal iMessages As Global.com.sap.bi.et.Communication.RSBOLAP_BICS_CONSUMER.BICS_PROV_MESSAGETable, ByVal iSuccess As Boolean)
            mSuccess = iSuccess
            If iMessages Is Nothing Then Exit Sub
            For Each lMessage As Global.com.sap.bi.et.Communication.RSBOLAP_BICS_CONSUMER.BICS_PROV_MESSAGE In iMessages
                mItems.Add(New String() {lMessage.MSGTY, lMessage.MSGID, lMessage.MSGNO, lMessage.TEXT})
            Next
        End Sub

        ''' <summary>A copy of other messages with a new success flag.</summary>
        Public Sub New(ByVal iMessages As BExMessages, ByVal iSuccess As Boolean)
            mSuccess = iSuccess
            If iMessages IsNot Nothing Then mItems.AddRange(iMessages.mItems)
        End Sub

    End Class

    ''' <summary>Shows messages of remote calls to the user.</summary>
    Public NotInheritable Class BExMessageGlobal

        ''' <summary>Shows iText and the messages in a message box with the application's name as title (nothing
        ''' in unit-test mode, where the text goes to Log.Trace.Unit.SomethingToSay); eHandled is True when the box was shown.</summary>
        Public Shared Sub BExMsgBox(ByVal iMessages As BExMessages, ByVal iText As String, ByVal iAppName As String, _
                                    Optional ByVal iOwner As IWin32Window = Nothing, Optional ByVal iWithMessageIds As Boolean = False, _
                                    Optional ByVal iCaption As String = "", Optional ByRef eHandled As Boolean = False)
            Dim lText As String = iText
            Dim lIcon As MessageBoxIcon = MessageBoxIcon.Information
            If iMessages IsNot Nothing Then
                If Not iMessages.mSuccess Then lIcon = MessageBoxIcon.Error
                If iMessages.mItems.Count > 0 Then lText &= vbNewLine
                For Each lItem As String() In iMessages.mItems
                    lText &= vbNewLine & lItem(0) & ": " & lItem(3)
                    If iWithMessageIds Then lText &= " (" & lItem(1) & " " & lItem(2) & ")"
                    Select Case lItem(0)
                        Case "E", "A", "X" : lIcon = MessageBoxIcon.Error
                        Case "W" : If lIcon <> MessageBoxIcon.Error Then lIcon = MessageBoxIcon.Warning
                    End Select
                Next
            End If
            Dim lCaption As String = iCaption
            If lCaption = "" Then lCaption = iAppName
            If lCaption = "" Then lCaption = BExAssertMessagePopup.ToolName
            System.Diagnostics.Trace.WriteLine(lCaption & ": " & lText.Replace(vbNewLine, " | "))
            eHandled = False
            If Global.com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode Then
                Global.com.sap.bi.et.common.appl.Log.Trace.Unit.SomethingToSay = "MESSAGES: " & lCaption & "-" & lText
                Exit Sub
            End If
            MessageBox.Show(iOwner, lText, lCaption, MessageBoxButtons.OK, lIcon)
            eHandled = True
        End Sub

    End Class

    ''' <summary>The name of the tool that messages and assertions are shown for.</summary>
    Public NotInheritable Class BExAssertMessagePopup

        Private Shared mToolName As String = ""

        ''' <summary>The tool's name as last set.</summary>
        Friend Shared ReadOnly Property ToolName() As String
            Get
                Return mToolName
            End Get
        End Property

        ''' <summary>Sets the name of the tool that now shows messages.</summary>
        Public Shared Sub ChangeToolName(ByVal iToolName As String)
            mToolName = iToolName
        End Sub

    End Class

End Namespace
