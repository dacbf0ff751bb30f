' Stand-in for the suite's themes (com.sap.bi.et.common BExThemes, BExTheme, BExSemanticStyle): named sets of
' semantic styles, read from the server stand-in's folder or from a file, in one plain XML format:
' <BExThemes default="name"><Theme name="..."><Style name="C_Style" backColor="#RRGGBB" foreColor="#RRGGBB"
'   fontName="Arial" fontSize="9" bold="true" italic="false" verticalAlignment="MIDDLE" horizontalAlignment="LEFT"/>
Imports System.Globalization

Namespace com.sap.bi.et.common

    ''' <summary>Colours, font and alignments of one kind of report content.</summary>
    Public Class BExSemanticStyle

#Region "Types"
        ''' <summary>Vertical alignment of a style.</summary>
        Public Enum BExVerticalAlignment
            TOP
            MIDDLE
            BOTTOM
        End Enum

        ''' <summary>Horizontal alignment of a style.</summary>
        Public Enum BExHorizontalAlignment
            LEFT
            CENTER
            RIGHT
        End Enum

        ''' <summary>A colour of a style.</summary>
        Public Class BExStyleColor
            ''' <summary>The colour.</summary>
            Public SystemColor As Color = Color.Empty
        End Class

        ''' <summary>The font of a style; FontName is Nothing when the theme defines no font.</summary>
        Public Class BExStyleFont
            Public FontName As String
            Public Size As Single
            Public Bold As Boolean
            Public Italic As Boolean
            Public ForeColor As New BExStyleColor
        End Class
#End Region

        Public BackColor As New BExStyleColor
        Public Font As New BExStyleFont
        Public VerticalAlignment As BExVerticalAlignment = BExVerticalAlignment.MIDDLE
        Public HorizontalAlignment As BExHorizontalAlignment = BExHorizontalAlignment.LEFT

    End Class

    ''' <summary>A named theme: one semantic style per BExStyle.</summary>
    Public Class BExTheme

        ''' <summary>Kinds of report content a theme styles.</summary>
        Public Enum BExStyle
            C_Style
            O_Style
            MR_Left_Style
            HeadCell
            DetailCell
            FootCell
            ReportHeader
            ReportMain
            ReportFooter
        End Enum

        Public Name As String

        ''' <summary>The styles of the theme, one for every BExStyle.</summary>
        Public ReadOnly Styles As New Dictionary(Of BExStyle, BExSemanticStyle)

        ''' <summary>The style of the given kind.</summary>
        Public Function get_Styles(ByVal iStyle As BExStyle) As BExSemanticStyle
            Return Styles(iStyle)
        End Function

    End Class

    ''' <summary>The themes known to the application.</summary>
    Public NotInheritable Class BExThemes

#Region "Fields"
        Private Const cServerFile As String = "BExThemes.xml"
        Private Const cOfflineFile As String = "BExThemesOffline.xml"
        Private Shared mThemes As Dictionary(Of String, BExTheme)
        Private Shared mDefaultTheme As String
#End Region

#Region "Access"
        ''' <summary>The theme of that name, Nothing if unknown.</summary>
        Public Shared Function Theme(ByVal iName As String) As BExTheme
            If mThemes Is Nothing OrElse iName Is Nothing OrElse Not mThemes.ContainsKey(iName) Then Return Nothing
            Return mThemes(iName)
        End Function

        ''' <summary>The names of the loaded themes; Nothing before any were loaded.</summary>
        Public Shared ReadOnly Property Themes() As IEnumerable(Of String)
            Get
                If mThemes Is Nothing Then Return Nothing
                Return New List(Of String)(mThemes.Keys)
            End Get
        End Property

        ''' <summary>The name of the default theme.</summary>
        Public Shared ReadOnly Property DefaultTheme() As String
            Get
                Return mDefaultTheme
            End Get
        End Property
#End Region

#Region "Load and save"
        ''' <summary>Loads the themes of the server (once: loaded themes stay).</summary>
        Public Shared Sub LoadFromBackend()
            If mThemes IsNot Nothing Then Exit Sub
            Load(Path.Combine(Communication.LocalServer.Folder, cServerFile))
        End Sub

        ''' <summary>Loads the themes from the themes file in the folder (or from the .xml file given); False when
        ''' there is none or it holds no theme.</summary>
        Public Shared Function LoadFromFile(ByVal iPath As String) As Boolean
            Return Load(FileOf(iPath))
        End Function

        ''' <summary>Writes the loaded themes to the themes file in the folder (or to the .xml file given).</summary>
        Public Shared Sub SaveToFile(ByVal iPath As String)
            If mThemes Is Nothing Then Exit Sub
            Dim lDoc As New XmlDocument
            Dim lRoot As XmlElement = lDoc.CreateElement("BExThemes")
            lDoc.AppendChild(lRoot)
            If mDefaultTheme IsNot Nothing Then lRoot.SetAttribute("default", mDefaultTheme)
            For Each lTheme As BExTheme In mThemes.Values
                Dim lThemeNode As XmlElement = lDoc.CreateElement("Theme")
                lThemeNode.SetAttribute("name", lTheme.Name)
                lRoot.AppendChild(lThemeNode)
                For Each lPair As KeyValuePair(Of BExTheme.BExStyle, BExSemanticStyle) In lTheme.Styles
                    Dim lStyle As BExSemanticStyle = lPair.Value
                    Dim lNode As XmlElement = lDoc.CreateElement("Style")
                    lNode.SetAttribute("name", lPair.Key.ToString())
                    lNode.SetAttribute("backColor", ColorTranslator.ToHtml(lStyle.BackColor.SystemColor))
                    lNode.SetAttribute("foreColor", ColorTranslator.ToHtml(lStyle.Font.ForeColor.SystemColor))
                    If lStyle.Font.FontName IsNot Nothing Then lNode.SetAttribute("fontName", lStyle.Font.FontName)
                    lNode.SetAttribute("fontSize", lStyle.Font.Size.ToString(CultureInfo.InvariantCulture))
                    lNode.SetAttribute("bold", lStyle.Font.Bold.ToString().ToLowerInvariant())
                    lNode.SetAttribute("italic", lStyle.Font.Italic.ToString().ToLowerInvariant())
                    lNode.SetAttribute("verticalAlignment", lStyle.VerticalAlignment.ToString())
                    lNode.SetAttribute("horizontalAlignment", lStyle.HorizontalAlignment.ToString())
                    lThemeNode.AppendChild(lNode)
                Next
            Next
            Dim lFile As String = FileOf(iPath)
            Directory.CreateDirectory(Path.GetDirectoryName(lFile))
            lDoc.Save(lFile)
        End Sub

        ''' <summary>The themes file meant by a folder or file path.</summary>
        Private Shared Function FileOf(ByVal iPath As String) As String
            If iPath.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then Return iPath
            If iPath.EndsWith("\") OrElse iPath.EndsWith("/") Then Return iPath & cOfflineFile
            Return iPath & Path.DirectorySeparatorChar & cOfflineFile
        End Function

        ''' <summary>Reads a themes file; a style the file lacks stays without font (an inconsistent theme).</summary>
        Private Shared Function Load(ByVal iFile As String) As Boolean
            Try
                If Not File.Exists(iFile) Then
                    appl.Log.Push(appl.Log.Level.Warning, "No themes file: " & iFile)
                    Return False
                End If
                Dim lDoc As New XmlDocument
                lDoc.XmlResolver = Nothing
                lDoc.Load(iFile)
                Dim lThemes As New Dictionary(Of String, BExTheme)
                For Each lThemeNode As XmlElement In lDoc.SelectNodes("/BExThemes/Theme")
                    Dim lTheme As New BExTheme
                    lTheme.Name = lThemeNode.GetAttribute("name")
                    For Each lKind As BExTheme.BExStyle In [Enum].GetValues(GetType(BExTheme.BExStyle))
                        lTheme.Styles(lKind) = New BExSemanticStyle
                    Next
                    For Each lNode As XmlElement In lThemeNode.SelectNodes("Style")
                        Dim lStyle As BExSemanticStyle = lTheme.Styles([Enum].Parse(GetType(BExTheme.BExStyle), lNode.GetAttribute("name")))
                        lStyle.BackColor.SystemColor = ColorTranslator.FromHtml(lNode.GetAttribute("backColor"))
                        lStyle.Font.ForeColor.SystemColor = ColorTranslator.FromHtml(lNode.GetAttribute("foreColor"))
                        If lNode.HasAttribute("fontName") Then lStyle.Font.FontName = lNode.GetAttribute("fontName")
                        If lNode.HasAttribute("fontSize") Then lStyle.Font.Size = Single.Parse(lNode.GetAttribute("fontSize"), CultureInfo.InvariantCulture)
                        lStyle.Font.Bold = lNode.GetAttribute("bold") = "true"
                        lStyle.Font.Italic = lNode.GetAttribute("italic") = "true"
                        If lNode.HasAttribute("verticalAlignment") Then lStyle.VerticalAlignment = [Enum].Parse(GetType(BExSemanticStyle.BExVerticalAlignment), lNode.GetAttribute("verticalAlignment"))
                        If lNode.HasAttribute("horizontalAlignment") Then lStyle.HorizontalAlignment = [Enum].Parse(GetType(BExSemanticStyle.BExHorizontalAlignment), lNode.GetAttribute("horizontalAlignment"))
                    Next
                    lThemes(lTheme.Name) = lTheme
                Next
                If lThemes.Count = 0 Then Return False
                mThemes = lThemes
                mDefaultTheme = lDoc.DocumentElement.GetAttribute("default")
                If Not mThemes.ContainsKey(mDefaultTheme) Then mDefaultTheme = lDoc.SelectSingleNode("/BExThemes/Theme/@name").Value
                Return True
            Catch lException As Exception
                appl.Log.Trace.Exception(lException, "Loading themes from " & iFile)
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
