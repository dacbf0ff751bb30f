' Stand-in for the server's text pool of the client library com.sap.bi.et.Communication: program
' texts, R/3 texts and message long texts, read from the Texts folder of the local server.

Namespace com.sap.bi.et.Communication

    ''' <summary>Language-dependent texts of the server. A text file Texts\NAME.tsv of the server holds
    ''' lines "key TAB language TAB text"; &amp;1..&amp;4 in a text take the parameters.</summary>
    Public NotInheritable Class BExTextPool

        Private Shared mFileLanguage As String = ""

        ''' <summary>Takes the texts in iLanguage, whatever the logon language.</summary>
        Public Shared Sub FileNameInit(ByVal iLanguage As String)
            mFileLanguage = iLanguage
        End Sub

        ''' <summary>The language texts are read in.</summary>
        Private Shared ReadOnly Property Language() As String
            Get
                If mFileLanguage <> "" Then Return mFileLanguage
                If CommunicationFactory.Connected Then Return CommunicationFactory.SAPConnection.BWLanguage
                Return "EN"
            End Get
        End Property

        ''' <summary>The text iKey of the text file iFile in the current language (else in any language), Nothing if none.</summary>
        Private Shared Function Lookup(ByVal iFile As String, ByVal iKey As String) As String
            Dim lFile As String = Path.Combine(LocalServer.SubFolder("Texts"), iFile & ".tsv")
            If Not File.Exists(lFile) Then Return Nothing
            Dim lFound As String = Nothing
            For Each lLine As String In File.ReadAllLines(lFile)
                Dim lCells() As String = lLine.Split(ControlChars.Tab)
                If lCells.Length >= 3 AndAlso lCells(0) = iKey Then
                    If lCells(1) = Language Then Return lCells(2)
                    If lFound Is Nothing Then lFound = lCells(2)
                End If
            Next
            Return lFound
        End Function

        ''' <summary>Puts the parameters into &amp;1..&amp;4 of a text.</summary>
        Private Shared Function Fill(ByVal iText As String, ByVal iParams() As String) As String
            If iParams Is Nothing Then Return iText
            For lIndex As Integer = iParams.Length To 1 Step -1
                iText = iText.Replace("&" & lIndex, iParams(lIndex - 1))
            Next
            Return iText
        End Function

        ''' <summary>The text iKey of the program iProgram; iDefault if the server has none.</summary>
        Public Shared Function BWTextReport(ByVal iProgram As String, ByVal iKey As String, ByVal iDefault As String, Optional ByVal iParams() As String = Nothing) As String
            Dim lText As String = Lookup(iProgram, iKey)
            If lText Is Nothing Then lText = iDefault
            Return Fill(lText, iParams)
        End Function

        ''' <summary>The R/3 text iId; iDefault if the server has none.</summary>
        Public Shared Function R3Text(ByVal iId As String, ByVal iDefault As String) As String
            Dim lText As String = Lookup("R3TEXTS", iId)
            If lText Is Nothing Then Return iDefault
            Return lText
        End Function

        ''' <summary>The long text of message iNumber of class iClass as an HTML page (Texts\Messages\CLASS.tsv);
        ''' iText itself if the message has no long text.</summary>
        Public Shared Function BWMessageLongText(ByVal iClass As String, ByVal iNumber As String, ByVal iText As String, ByVal iParams() As String) As String
            Dim lText As String = Lookup(Path.Combine("Messages", iClass), iNumber)
            If lText Is Nothing Then Return iText
            Return "<html><body><h3>" & System.Net.WebUtility.HtmlEncode(iText) & "</h3><p>" & _
                   System.Net.WebUtility.HtmlEncode(Fill(lText, iParams)) & "</p></body></html>"
        End Function

    End Class

End Namespace
