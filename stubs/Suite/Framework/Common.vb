' Stand-in for the suite's shared client library (com.sap.bi.et.common): object types, ids, colour conversion,
' file, directory and registry helpers, trace switch, XML helpers.
Imports System.Text
Imports Microsoft.Win32

Namespace com.sap.bi.et.common.BExObjects

    ''' <summary>Kinds of objects of the data warehouse.</summary>
    Public Enum BExObjectType
        Query
        QueryView
        QueryView_AllOLAPContext
        Report
        ReportDesigner
        View
    End Enum

End Namespace

Namespace com.sap.bi.et.common

#Region "Ids"
    ''' <summary>Unique ids of 25 characters.</summary>
    Public NotInheritable Class BExGUID

        ''' <summary>A new GUID written in base 36 (digits and upper-case letters), 25 characters long.</summary>
        Public Shared Function GetGuid25() As String
            Dim lBytes() As Byte = Guid.NewGuid().ToByteArray()
            Dim lDigits As New StringBuilder
            For lDigit As Integer = 1 To 25
                ' divide the 128-bit number by 36; the remainder is the next digit from the right
                Dim lRest As Integer = 0
                For lIndex As Integer = lBytes.Length - 1 To 0 Step -1
                    Dim lValue As Integer = lRest * 256 + lBytes(lIndex)
                    lBytes(lIndex) = CByte(lValue \ 36)
                    lRest = lValue Mod 36
                Next
                lDigits.Insert(0, "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"(lRest))
            Next
            Return lDigits.ToString()
        End Function

    End Class
#End Region

#Region "Conversions"
    ''' <summary>Type conversions.</summary>
    Public NotInheritable Class BExTypeConversions

        ''' <summary>Colour conversions.</summary>
        Public NotInheritable Class ColorConversion

            ''' <summary>An HTML colour: "#RRGGBB", or "transparent" for a colour without opacity. For display
            ''' (iForMarkup False) a named colour gives its name.</summary>
            Public Shared Function ColorToHTMLColor(ByVal iColor As Color, Optional ByVal iForMarkup As Boolean = False) As String
                If iColor.A = 0 Then Return "transparent"
                If Not iForMarkup AndAlso iColor.IsNamedColor Then Return iColor.Name
                Return String.Format("#{0:X2}{1:X2}{2:X2}", iColor.R, iColor.G, iColor.B)
            End Function

        End Class

    End Class

    ''' <summary>Services of the chart customizing.</summary>
    Public NotInheritable Class BExCAServices

        ''' <summary>Writes every character outside ASCII as a numeric character entity (&amp;#NNN;).</summary>
        Public Shared Function UCChars2UCNumberEntities(ByVal iText As String) As String
            If iText Is Nothing Then Return Nothing
            Dim lResult As New StringBuilder(iText.Length)
            Dim lIndex As Integer = 0
            While lIndex < iText.Length
                Dim lChar As Char = iText(lIndex)
                If AscW(lChar) < 128 AndAlso AscW(lChar) >= 0 Then
                    lResult.Append(lChar)
                ElseIf Char.IsHighSurrogate(lChar) AndAlso lIndex + 1 < iText.Length AndAlso Char.IsLowSurrogate(iText(lIndex + 1)) Then
                    lResult.Append("&#").Append(Char.ConvertToUtf32(lChar, iText(lIndex + 1))).Append(";"c)
                    lIndex += 1
                Else
                    lResult.Append("&#").Append(AscW(lChar) And &HFFFF).Append(";"c)
                End If
                lIndex += 1
            End While
            Return lResult.ToString()
        End Function

    End Class
#End Region

#Region "Files"
    ''' <summary>File helpers.</summary>
    Public NotInheritable Class BExFileServices

        ''' <summary>The suite's temporary folder (no trailing separator), with its subfolders tt and bw.</summary>
        Public Shared Function GetTempPathFN() As String
            Dim lFolder As String = Path.Combine(Path.GetTempPath(), "BEx")
            Directory.CreateDirectory(Path.Combine(lFolder, "tt"))
            Directory.CreateDirectory(Path.Combine(lFolder, "bw"))
            Return lFolder
        End Function

        ''' <summary>Makes sure the folder exists.</summary>
        Public Shared Sub CreatePathFN(ByVal iFolder As String)
            Directory.CreateDirectory(iFolder)
        End Sub

        ''' <summary>The text of a file.</summary>
        Public Shared Function FileToStringFN(ByVal iPath As String) As String
            Return File.ReadAllText(iPath)
        End Function

        ''' <summary>Writes the text to a file.</summary>
        Public Shared Sub StringToFileFN(ByVal iPath As String, ByVal iText As String)
            File.WriteAllText(iPath, iText)
        End Sub

        ''' <summary>Starts a command; when asked, waits up to the timeout (ms). Returns its exit code, -1 when it
        ''' could not be started or did not end in time.</summary>
        Public Shared Function ExecuteBatchFN(ByVal iCommand As String, ByVal iArguments As String, ByVal iWait As Boolean, ByVal iTimeout As Integer) As Integer
            Try
                appl.Log.Push(appl.Log.Level.Info, "Execute: " & iCommand & " " & iArguments)
                Dim lInfo As New System.Diagnostics.ProcessStartInfo(iCommand, iArguments)
                lInfo.UseShellExecute = False
                Using lProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(lInfo)
                    If Not iWait Then Return 0
                    If lProcess.WaitForExit(iTimeout) Then Return lProcess.ExitCode
                End Using
            Catch lException As Exception
                appl.Log.Trace.Exception(lException, "Execute " & iCommand)
            End Try
            Return -1
        End Function

    End Class

    ''' <summary>Directory helpers.</summary>
    Public NotInheritable Class BExDirectoryServices

        ''' <summary>The paths of the files in the folder that fit the pattern; with iRecursive also those of the
        ''' subfolders, down to iMaxDepth levels (0 = all).</summary>
        Public Shared Function GetFiles(ByVal iFolder As String, ByVal iPattern As String, ByVal iRecursive As Boolean, ByVal iMaxDepth As Integer) As ArrayList
            Dim lFiles As New ArrayList
            If Not Directory.Exists(iFolder) Then Return lFiles
            lFiles.AddRange(Directory.GetFiles(iFolder, iPattern))
            If iRecursive AndAlso iMaxDepth <> 1 Then
                For Each lSubFolder As String In Directory.GetDirectories(iFolder)
                    lFiles.AddRange(GetFiles(lSubFolder, iPattern, True, Math.Max(iMaxDepth - 1, 0)))
                Next
            End If
            Return lFiles
        End Function

    End Class
#End Region

#Region "Registry"
    ''' <summary>Settings in the registry, under HKEY_CURRENT_USER\Software\BEx\&lt;section&gt;.</summary>
    Public Module BExRegistryServices

        Private Const cSuiteKey As String = "Software\BEx\"

        ''' <summary>A Boolean value (True, X, or a non-zero number count as true); the default when absent.</summary>
        Public Function RegistryGetBool(ByVal iSection As String, ByVal iKey As String, ByVal iDefault As Boolean) As Boolean
            Try
                Using lKey As RegistryKey = Registry.CurrentUser.OpenSubKey(cSuiteKey & iSection)
                    If lKey Is Nothing Then Return iDefault
                    Dim lValue As Object = lKey.GetValue(iKey)
                    If lValue Is Nothing Then Return iDefault
                    Select Case lValue.ToString().Trim().ToUpperInvariant()
                        Case "TRUE", "X", "YES" : Return True
                        Case "FALSE", "", "NO" : Return False
                    End Select
                    Dim lNumber As Double
                    If Double.TryParse(lValue.ToString(), lNumber) Then Return lNumber <> 0
                    Return iDefault
                End Using
            Catch lException As Exception
                appl.Log.Trace.Exception(lException, "Registry " & iSection & "\" & iKey)
                Return iDefault
            End Try
        End Function

        ''' <summary>An application setting of the suite (the same registry place as RegistryGetBool).</summary>
        Public Function GetRegAppSettingBool(ByVal iSection As String, ByVal iKey As String, ByVal iDefault As Boolean) As Boolean
            Return RegistryGetBool(iSection, iKey, iDefault)
        End Function

    End Module
#End Region

#Region "Trace"
    ''' <summary>The suite's trace switches.</summary>
    Public NotInheritable Class BExTrace

        ''' <summary>Trace level of the application (configured as switch "TrcApp").</summary>
        Public Shared ReadOnly TrcApp As New System.Diagnostics.TraceSwitch("TrcApp", "Trace level of the application")

    End Class
#End Region

End Namespace

Namespace com.sap.bi.et.common.BExXMLServices

    ''' <summary>The suite's XML document.</summary>
    Public Class BExXMLDoc
        Inherits XmlDocument
    End Class

    ''' <summary>XML helpers.</summary>
    Public NotInheritable Class BExXMLShared

        ''' <summary>The document as indented text (UTF-8 declaration).</summary>
        Public Shared Function IndentString(ByVal iDocument As XmlDocument) As String
            Dim lSettings As New XmlWriterSettings
            lSettings.Indent = True
            lSettings.Encoding = New UTF8Encoding(False)
            ' A parsed copy, so that namespace declarations set as plain attributes are written as such.
            Dim lCopy As New XmlDocument
            lCopy.LoadXml(iDocument.OuterXml)
            Using lStream As New MemoryStream
                Using lWriter As XmlWriter = XmlWriter.Create(lStream, lSettings)
                    lCopy.Save(lWriter)
                End Using
                Return Encoding.UTF8.GetString(lStream.ToArray())
            End Using
        End Function

    End Class

End Namespace
