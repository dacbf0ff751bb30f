' Holds one text format (font family, size, style, weight, text and background colors, wrapping)
' and tracks, per value, whether a user set it. Each value setter raises its UserDefined flag only
' while the inherited UserChangesActive switch is on. The constructor, Clone, SwitchTheme and both
' deserializers turn that switch off while they write values. A format can name a template through
' DefaultStyle, looked up in RDReportCommon.RDFormats: the writers then emit only the values that
' differ, and the short-form reader fills omitted values from the template. So a template must be
' registered before any format that depends on it is read.
Option Explicit On 

Imports SC = System.ComponentModel
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Xml = System.Xml

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTypeConversions

Partial Public Class RDTextStyle
    Inherits RDbFormat
    ' The properties UserDefined... are set to true, if the user modify a value
    Private pFontFamily As String
    ''' <summary>
    ''' The constructor and the deserializers write these backing fields directly, bypassing the
    ''' setters, so they never touch the UserDefined flags below.
    ''' </summary>
    Private pFontSize As Short
    Private pFontStyle As eFontStyle
    Private pFontWeight As eFontWeight
    ''' <summary>
    ''' Color.Empty in either color field means no color: Description and appendPropXml leave it
    ''' out, while both serializers still write it through ColorToHTML.
    ''' </summary>
    Private pTextColor As System.Drawing.Color
    Private pBackgroundColor As System.Drawing.Color
    Private pWrapping As Boolean

    ''' <summary>
    ''' There is one flag per value property. A value setter raises its flag only while
    ''' UserChangesActive is on, ClearUserChanges lowers all seven, and SerializeFullTags writes
    ''' them as RD attributes when merged formatting is on.
    ''' </summary>
    Private mUserDefinedFontFamily As Boolean
    Private mUserDefinedFontSize As Boolean
    Private mUserDefinedFontStyle As Boolean
    Private mUserDefinedFontWeight As Boolean
    Private mUserDefinedTextColor As Boolean
    Private mUserDefinedBackgroundColor As Boolean
    Private mUserDefinedWrapping As Boolean

    ''' <summary>
    ''' This flag is only stored and returned by OwnerElementCreatedManually; nothing else in this
    ''' class reads it.
    ''' </summary>
    Private mOwnerElementCreatedManually As Boolean = False
    ''' <summary>
    ''' Constructor 
    ''' </summary>
    ''' <remarks>Should only be called through the RDFormatCollection when a new unique ID is created
    ''' Like that guid mangement is done in one place only</remarks>
    Public Sub New(Optional ByVal iDefault As Boolean = False, Optional ByVal iContext As RDbFormat.eStyleContext = eStyleContext.Head, Optional ByVal iName As String = "")
        ' The base constructor runs first with the default flag, context and name; the settings
        ' values below then replace this format's font defaults.
        MyBase.New(iDefault, iContext, iName)
        ' The fields below are assigned directly, so no UserDefined flag is raised either way.
        ' Ending with UserChangesActive True means every later setter call is recorded as a user
        ' change.
        Me.UserChangesActive = False
        Me.pFontFamily = RDReportCommon.Settings.DefaultFontFamily
        Me.pFontStyle = RDReportCommon.Settings.DefaultFontStyle
        Me.pFontWeight = RDReportCommon.Settings.DefaultFontWeight
        Me.pFontSize = RDReportCommon.Settings.DefaultFontSize
        ' Neither color is assigned here, so both start as Color.Empty.
        Me.pWrapping = RDReportCommon.Settings.DefaultWordWrapping
        Me.UserChangesActive = True
    End Sub

    ''' <summary>
    ''' set mUserDefinedFontFamily to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated
    ''' </summary>
    ''' <value>Returns/sets the Font Family</value>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Property FontFamily() As String
        Get
            Return pFontFamily
        End Get
        Set(ByVal Value As String)
            ' The value is stored even while UserChangesActive is off; only the flag depends on
            ' the switch. FontSize, FontStyle, FontWeight, TextColor, BackgroundColor and Wrapping
            ' follow the same pattern.
            Me.pFontFamily = Value
            If Me.UserChangesActive Then
                Me.UserDefinedFontFamily = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' set mUserDefinedFontSize to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated
    ''' </summary>
    ''' <value>Returns/sets the Font Size</value>
    ''' <returns></returns>
    ''' <remarks>Integer value measured in pixels</remarks>
    Public Property FontSize() As Short
        Get
            Return Me.pFontSize
        End Get
        Set(ByVal Value As Short)
            ' There is no range check. A zero or negative size is stored as given; Font then fails
            ' to build it and falls back to GenerateRestrictedFont, which replaces only a zero
            ' size with the settings default.
            Me.pFontSize = Value
            If Me.UserChangesActive Then
                Me.UserDefinedFontSize = True
            End If
        End Set
    End Property

    ''' <Summary>
    ''' <para>set mUserDefinedFontStyle to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated</para>
    ''' </Summary>
    Public Property FontStyle() As eFontStyle
        Get
            Return Me.pFontStyle
        End Get
        Set(ByVal Value As eFontStyle)
            Me.pFontStyle = Value
            If Me.UserChangesActive Then
                Me.UserDefinedFontStyle = True
            End If
        End Set
    End Property

    ''' <Summary>
    ''' <para>set mUserDefinedFontWeight to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated</para>
    ''' </Summary>
    Public Property FontWeight() As eFontWeight
        Get
            Return Me.pFontWeight
        End Get
        Set(ByVal Value As eFontWeight)
            Me.pFontWeight = Value
            If Me.UserChangesActive Then
                Me.UserDefinedFontWeight = True
            End If
        End Set
    End Property

    ''' <Summary>
    ''' <para>set mUserDefinedTextColor to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated</para>
    ''' </Summary>
    Public Property TextColor() As System.Drawing.Color
        Get
            Return Me.pTextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' System.Drawing.Color is a structure, so the stored color is a copy of the value
            ' passed in.
            Me.pTextColor = Value
            If Me.UserChangesActive Then
                Me.UserDefinedTextColor = True
            End If
        End Set
    End Property

    ''' <Summary>
    ''' <para>set mUserDefinedBackgroundColor to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated</para>
    ''' </Summary>
    Public Property BackgroundColor() As System.Drawing.Color
        Get
            Return Me.pBackgroundColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.pBackgroundColor = Value
            If Me.UserChangesActive Then
                Me.UserDefinedBackgroundColor = True
            End If
        End Set
    End Property

    ''' <Summary>
    ''' <para>set mUserDefinedWrapping to true and set value due user has changed the value 
    ''' but apply changes only if changes are activated</para>
    ''' <para>True if you should implement wordwrapping for text</para>
    ''' </Summary>
    Public Property Wrapping() As Boolean
        Get
            Return Me.pWrapping
        End Get
        Set(ByVal Value As Boolean)
            ' Text reports wrapping as " WR" and Description as on or off. The short XML form
            ' writes it via Boolean.ToString and reads it back by comparing with the exact text
            ' "True".
            Me.pWrapping = Value
            If Me.UserChangesActive Then
                Me.UserDefinedWrapping = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds a new System.Drawing.Font from the family, size and the two enums on every call; the
    ''' caller receives the new object and it is not disposed here. A positive iSize overrides
    ''' FontSize, and -1 keeps it.
    ''' </summary>
    Public ReadOnly Property Font(Optional ByVal iSize As Short = -1) As System.Drawing.Font
        Get
            Try
                Log.Trace.Assert((iSize = -1 OrElse iSize > 0), "No information provided")

                Dim lFont As System.Drawing.Font = Nothing
                ' lStyle starts as FontStyle.Regular (zero), so the And Not branches leave this
                ' fresh value unchanged. The result is Regular, Bold, Italic or Bold Or Italic;
                ' for example, FontWeight Bold with FontStyle Normal yields Bold.
                Dim lStyle As Drawing.FontStyle
                If Me.FontWeight = eFontWeight.Bold Then
                    lStyle = lStyle Or Drawing.FontStyle.Bold
                Else
                    lStyle = lStyle And (Not Drawing.FontStyle.Bold)
                End If
                If Me.FontStyle = eFontStyle.Italic Then
                    lStyle = lStyle Or Drawing.FontStyle.Italic
                Else
                    lStyle = lStyle And (Not Drawing.FontStyle.Italic)
                End If
                ' iSize -1 means use this format's own size. For example, Font(12) on a 10-point
                ' style returns a 12-point font in the same family and style.
                If iSize = -1 Then
                    lFont = New System.Drawing.Font(Me.FontFamily, Me.FontSize, lStyle)
                Else
                    lFont = New System.Drawing.Font(Me.FontFamily, iSize, lStyle)
                End If
                Return lFont
            Catch
                Return Me.GenerateRestrictedFont(iSize)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the same construction as Font but does not recover. It returns Nothing when the font
    ''' can be built and the raised exception otherwise, so a setting can be tested without the
    ''' silent fallback.
    ''' </summary>
    Public ReadOnly Property CanGenerateFont(Optional ByVal iSize As Short = -1) As Exception
        Get
            Try
                Log.Trace.Assert((iSize = -1 OrElse iSize > 0), "No information provided")
                Dim lFont As System.Drawing.Font = Nothing
                Dim lStyle As Drawing.FontStyle
                If Me.FontWeight = eFontWeight.Bold Then
                    lStyle = lStyle Or Drawing.FontStyle.Bold
                Else
                    lStyle = lStyle And (Not Drawing.FontStyle.Bold)
                End If
                If Me.FontStyle = eFontStyle.Italic Then
                    lStyle = lStyle Or Drawing.FontStyle.Italic
                Else
                    lStyle = lStyle And (Not Drawing.FontStyle.Italic)
                End If
                If iSize = -1 Then
                    lFont = New System.Drawing.Font(Me.FontFamily, Me.FontSize, lStyle)
                Else
                    lFont = New System.Drawing.Font(Me.FontFamily, iSize, lStyle)
                End If
                ' The probe font is released at once; only success or failure matters.
                lFont.Dispose()
                Return Nothing
            Catch e As Exception
                Return e
            End Try
        End Get
    End Property

    ''' <Summary>
    ''' Returns the styles that are supported by the font
    ''' </Summary>
    Public ReadOnly Property GetSupportedStyles() As String
        Get
            ' Probes the four style combinations at the current FontSize in a fixed order and
            ' appends each localized name in single quotes with a leading space. For example, a
            ' family with only Regular and Bold gives " 'Regular' 'Bold'" with the fallback texts.
            ' Each probe has its own Try, so one failing style does not hide the others; if every
            ' probe fails, the result is an empty string.
            Try
                Dim lFont As System.Drawing.Font = Nothing
                Dim lStrRet As String = ""
                'Check Regular style
                Try
                    lFont = New System.Drawing.Font(Me.FontFamily, Me.FontSize)
                    lFont.Dispose()
                    lStrRet &= " '" & RDCommon.GetTextFromBW("310", "Regular", "", "", "", "") & "'"
                Catch ex As Exception
                End Try
                'Check Bold style
                Try
                    lFont = New System.Drawing.Font(Me.FontFamily, Me.FontSize, System.Drawing.FontStyle.Bold)
                    lFont.Dispose()
                    lStrRet &= " '" & RDCommon.GetTextFromBW("333", "Bold", "", "", "", "") & "'"
                Catch ex As Exception
                End Try
                'Check Italic style
                Try
                    lFont = New System.Drawing.Font(Me.FontFamily, Me.FontSize, System.Drawing.FontStyle.Italic)
                    lFont.Dispose()
                    lStrRet &= " '" & RDCommon.GetTextFromBW("334", "Italic", "", "", "", "") & "'"
                Catch ex As Exception
                End Try
                'Check Bold Italic style
                Try
                    ' Bold Italic reuses the Bold and Italic texts joined by a space, so it
                    ' appears as one quoted entry.
                    lFont = New System.Drawing.Font(Me.FontFamily, Me.FontSize, System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Bold)
                    lFont.Dispose()
                    lStrRet &= " '" & RDCommon.GetTextFromBW("333", "Bold", "", "", "", "") & " " & RDCommon.GetTextFromBW("334", "Italic", "", "", "", "") & "'"
                Catch ex As Exception
                End Try


                Return lStrRet
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Builds a font in the first style the family accepts, trying Regular, Bold, Italic, then Bold
    ''' Italic, and ignoring this format's own style and weight. iFontStyle and iFontWeight are
    ''' ByRef outputs that receive the chosen combination. With iAdjust True they are also written
    ''' through the FontWeight and FontStyle setters, which raise the UserDefined flags when
    ''' UserChangesActive is on.
    ''' </summary>
    Public Function GenerateRestrictedFont(Optional ByVal iSize As Short = -1, Optional ByVal iAdjust As Boolean = False, Optional ByRef iFontStyle As eFontStyle = Nothing, Optional ByRef iFontWeight As eFontWeight = Nothing) As System.Drawing.Font
        Dim lRegular As Boolean = False
        Dim lBold As Boolean = False
        Dim lItalic As Boolean = False
        Dim lBoldItalic As Boolean = False
        Dim lFont As System.Drawing.Font = Nothing
        Dim lFontSize As Short = Me.FontSize

        Log.Trace.Assert((iSize = -1 OrElse iSize > 0), "No information provided")

        ' A positive iSize wins, otherwise FontSize is used, and a resulting zero becomes the
        ' settings default. Example: iSize -1 with FontSize 0 yields the default size, while iSize
        ' 14 yields 14 whatever FontSize holds.
        If iSize > 0 Then lFontSize = iSize
        If lFontSize = 0 Then lFontSize = RDReportCommon.Settings.DefaultFontSize
        Dim lstrStyles As String = ""

        'Check Regular style
        Try
            ' Each probe constructs and disposes a font only to see whether the constructor
            ' throws; the four flags set here decide the final choice below.
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize)
            lFont.Dispose()
            lRegular = True
            lstrStyles &= " '" & RDCommon.GetTextFromBW("310", "Regular", "", "", "", "") & "'"
        Catch ex As Exception
        End Try
        'Check Bold style
        Try
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize, System.Drawing.FontStyle.Bold)
            lFont.Dispose()
            lBold = True
            lstrStyles &= " '" & RDCommon.GetTextFromBW("333", "Bold", "", "", "", "") & "'"
        Catch ex As Exception
        End Try
        'Check Italic style
        Try
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize, System.Drawing.FontStyle.Italic)
            lFont.Dispose()
            lItalic = True
            lstrStyles &= " '" & RDCommon.GetTextFromBW("334", "Italic", "", "", "", "") & "'"
        Catch ex As Exception
        End Try
        'Check Bold Italic style
        Try
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize, System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Bold)
            lFont.Dispose()
            lBoldItalic = True
            lstrStyles &= " '" & RDCommon.GetTextFromBW("333", "Bold", "", "", "", "") & " " & RDCommon.GetTextFromBW("334", "Italic", "", "", "", "") & "'"
        Catch ex As Exception
        End Try

        'Create the final Font
        If lRegular Then
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize)
            iFontWeight = eFontWeight.Normal
            iFontStyle = eFontStyle.Normal
        ElseIf lBold Then
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize, System.Drawing.FontStyle.Bold)
            iFontWeight = eFontWeight.Bold
            iFontStyle = eFontStyle.Normal
        ElseIf lItalic Then
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize, System.Drawing.FontStyle.Italic)
            iFontWeight = eFontWeight.Normal
            iFontStyle = eFontStyle.Italic
        ElseIf lBoldItalic Then
            lFont = New System.Drawing.Font(Me.FontFamily, lFontSize, System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Bold)
            iFontWeight = eFontWeight.Bold
            iFontStyle = eFontStyle.Italic
        Else
            ' No combination could be built, so lFont is still Nothing and is returned as such.
            ' The ByRef outputs keep whatever the caller passed in.
            Log.Debug.Fail("GenerateRestrictedFont", "")
        End If

        If iAdjust Then
            Me.FontWeight = iFontWeight
            Me.FontStyle = iFontStyle
        End If

        Return lFont

    End Function


    ''' <Summary>
    ''' The element which has created this text style
    ''' </Summary>
    Public Property OwnerElement() As IRD_Element
        Get
            ' The owner reference is kept in the base class field mOwnerElement; this property
            ' exposes it typed as IRD_Element.
            Return MyBase.mOwnerElement
        End Get
        Set(ByVal Value As IRD_Element)
            MyBase.mOwnerElement = Value
        End Set
    End Property

    ''' <summary>
    ''' This flag has no effect inside this class, and Clone copies neither it nor the owner
    ''' element.
    ''' </summary>
    Public Property OwnerElementCreatedManually() As Boolean
        Get
            Return Me.mOwnerElementCreatedManually
        End Get
        Set(ByVal value As Boolean)
            Me.mOwnerElementCreatedManually = value
        End Set
    End Property

    ''' <summary>
    ''' returns a string that contains most important parameters as a String
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Joins the seven values in field order, each preceded by "|". For example, family X, size
        ' 10, style Normal, weight Bold, no colors and no wrapping give "|X|10|Normal|Bold|Color
        ' [Empty]|Color [Empty]|False". Name, Guid and the UserDefined flags are not included.
        Dim lstr As String
        lstr = ""
        lstr = lstr & "|" & pFontFamily.ToString
        lstr = lstr & "|" & pFontSize.ToString
        lstr = lstr & "|" & pFontStyle.ToString
        lstr = lstr & "|" & pFontWeight.ToString
        lstr = lstr & "|" & pTextColor.ToString
        lstr = lstr & "|" & pBackgroundColor.ToString
        lstr = lstr & "|" & pWrapping.ToString
        Return lstr
    End Function

    ''' <summary>
    ''' clone current object 
    ''' but without a GUID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' used by appl template
    ''' 
    ''' default value for DefaultFormat is not considered
    ''' SerializeXMLFormatForAppl will take care 
    ''' default values assume default formats
    ''' default styling assumes defaultformat
    ''' assume structure comp raw template with TextProperty "master text 1 font family ""verdana"" font size ""10"" etc 
    '''</remarks>
    Public Function Clone() As RDTextStyle

        'Prevent changes during clone
        Clone = New RDTextStyle
        ' The new instance starts with constructor defaults, iDefault False and no name. With
        ' UserChangesActive off, the value copies below raise no flags, and the source's flags are
        ' then copied as they are.
        Clone.UserChangesActive = False

        Clone.FontFamily = Me.pFontFamily
        Clone.FontSize = Me.pFontSize
        Clone.FontStyle = Me.pFontStyle
        Clone.FontWeight = Me.pFontWeight
        Clone.TextColor = Me.pTextColor
        Clone.BackgroundColor = Me.pBackgroundColor
        Clone.Wrapping = Me.pWrapping
        Clone.UserDefinedFontFamily = Me.UserDefinedFontFamily
        Clone.UserDefinedFontSize = Me.UserDefinedFontSize
        Clone.UserDefinedFontStyle = Me.UserDefinedFontStyle
        Clone.UserDefinedFontWeight = Me.UserDefinedFontWeight
        Clone.UserDefinedTextColor = Me.UserDefinedTextColor
        Clone.UserDefinedBackgroundColor = Me.UserDefinedBackgroundColor
        Clone.UserDefinedWrapping = Me.UserDefinedWrapping

        ' The clone is never a default format itself. If the source is one, the clone uses the
        ' source's Guid as its template; otherwise it takes over the source's template key, if
        ' any.
        If Me.isDefaultFormat Then
            Clone.DefaultStyle = Me.Guid
        ElseIf Me.DefaultStyle <> String.Empty Then
            Clone.DefaultStyle = Me.DefaultStyle
        End If
        Clone.UserChangesActive = True

    End Function

    ''' <summary>
    ''' Lowers all seven flags and leaves the values as they are, so the current values remain but
    ''' no longer count as user-set.
    ''' </summary>
    Public Sub ClearUserChanges()
        Me.UserDefinedFontFamily = False
        Me.UserDefinedFontSize = False
        Me.UserDefinedFontStyle = False
        Me.UserDefinedFontWeight = False
        Me.UserDefinedTextColor = False
        Me.UserDefinedBackgroundColor = False
        Me.UserDefinedWrapping = False
    End Sub

    ''' <summary>
    ''' string only used to display as text values
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            ' Builds a compact label: the family, the size in brackets, then " B", " I" and " WR"
            ' as they apply. Example: family X, size 10, bold, not italic, wrapping on gives "X
            ' [10] B WR". An enum value other than its two members is reported through
            ' Log.Debug.Fail and adds nothing.
            Dim lStr As String
            lStr = Me.FontFamily & " [" & CStr(Me.FontSize) & "]"
            Select Case Me.FontWeight
                Case eFontWeight.Bold
                    lStr &= " B"
                Case eFontWeight.Normal
                Case Else
                    Log.Debug.Fail("Weight?", "")
            End Select
            Select Case Me.FontStyle
                Case eFontStyle.Italic
                    lStr &= " I"
                Case eFontStyle.Normal
                Case Else
                    Log.Debug.Fail("Style?", "")
            End Select

            If Me.Wrapping Then lStr &= " WR"
            Text = lStr
        End Get
    End Property

    ''' <summary>
    ''' Builds a long localized form from GetTextFromBW texts with their fallback words, for example
    ''' "Font: X, 10 pt, Bold, Wrapping: off". Each color is added only when it is not Color.Empty
    ''' and is formatted by ColorConversion.ColorToHTMLColor.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Dim lStr As String

            lStr = ""

            'Text
            lStr &= RDCommon.GetTextFromBW("331", "Font", "", "", "", "") & ": "
            lStr &= Me.FontFamily
            lStr &= ", " & CStr(Me.FontSize) & " pt"

            Select Case Me.FontWeight
                Case eFontWeight.Bold
                    lStr &= ", " & RDCommon.GetTextFromBW("333", "Bold", "", "", "", "")
                Case eFontWeight.Normal
                Case Else
                    Log.Debug.Fail("Weight?", "")
            End Select
            Select Case Me.FontStyle
                Case eFontStyle.Italic
                    lStr &= ", " & RDCommon.GetTextFromBW("334", "Italic", "", "", "", "")
                Case eFontStyle.Normal
                Case Else
                    Log.Debug.Fail("Style?", "")
            End Select
            'Text Color
            If Me.TextColor.IsEmpty = False Then
                lStr &= ", " & RDCommon.GetTextFromBW("362", "Color", "", "", "", "") & ": "
                lStr &= ColorConversion.ColorToHTMLColor(Me.TextColor, False)
            End If
            'Background Color
            If Me.BackgroundColor.IsEmpty = False Then
                lStr &= ", " & RDCommon.GetTextFromBW("378", "Background", "", "", "", "") & ": "
                lStr &= ColorConversion.ColorToHTMLColor(Me.BackgroundColor, False)
            End If
            'Wrapping
            lStr &= ", " & RDCommon.GetTextFromBW("369", "Wrapping", "", "", "", "") & ": "
            If Me.Wrapping Then
                lStr &= RDCommon.GetTextFromBW("371", "on", "", "", "", "")
            Else
                lStr &= RDCommon.GetTextFromBW("372", "off", "", "", "", "")
            End If
            Return lStr
        End Get
    End Property

    ''' <summary>
    ''' Switches the format from an old to a new theme
    ''' the system has no roll if the format is used as default style in other format
    ''' </summary>
    ''' <param name="iOldStyle">The old theme, nothing if the format had no theme defined</param>
    ''' <param name="iNewStyle">The new theme to which the format shall be switched</param>
    ''' <remarks></remarks>
    Public Overrides Sub SwitchTheme(ByVal iOldStyle As BExSemanticStyle, ByVal iNewStyle As BExSemanticStyle)
        '20060315; if no old style available, different code fragment has to be used

        MyBase.UserChangesActive = False

        ' A value is replaced only when it still equals the old theme's value, that is, when
        ' nobody changed it after the old theme was applied. With no old theme, every value is
        ' taken from the new one. Colors are compared by their ToString text, and
        ' UserChangesActive is off, so these setter calls raise no flags.
        If iOldStyle Is Nothing OrElse Me.TextColor.ToString = iOldStyle.Font.ForeColor.SystemColor.ToString Then
            Me.TextColor = iNewStyle.Font.ForeColor.SystemColor
        End If

        If iOldStyle Is Nothing OrElse Me.FontFamily = iOldStyle.Font.FontName Then
            Me.FontFamily = iNewStyle.Font.FontName
        End If

        ' Size follows the same rule, but a new theme size of zero or less keeps the current size.
        ' Example: old theme 10, current 10 and new theme 12 give 12, while a current 11 stays 11.
        If iOldStyle Is Nothing OrElse Me.FontSize = iOldStyle.Font.Size Then
            If iNewStyle.Font.Size > 0 Then
                Me.FontSize = CShort(iNewStyle.Font.Size)
            End If
        End If

        ' The enum cannot be compared directly with the theme, so it is mapped to the old theme's
        ' Italic flag. Current Italic with an italic old theme, or current Normal with a
        ' non-italic one, counts as unchanged and takes the new theme's setting. Example: an
        ' italic old theme with a style the user set to Normal keeps Normal.
        Dim lbNewStyle As Boolean = False
        If iOldStyle IsNot Nothing Then
            Select Case Me.FontStyle
                Case eFontStyle.Italic
                    If iOldStyle.Font.Italic = True Then lbNewStyle = True
                Case eFontStyle.Normal
                    If iOldStyle.Font.Italic = False Then lbNewStyle = True
                Case Else
                    Log.Trace.Fail("ns", "")
            End Select
        Else
            lbNewStyle = True
        End If
        If lbNewStyle = True Then
            If iNewStyle.Font.Italic = True Then
                Me.FontStyle = eFontStyle.Italic
            Else
                Me.FontStyle = eFontStyle.Normal
            End If
        End If

        ' Weight uses the same mapping, against the old theme's Bold flag.
        Dim lbNewFontWeight As Boolean = False
        If iOldStyle IsNot Nothing Then
            Select Case Me.FontWeight
                Case eFontWeight.Bold
                    If iOldStyle.Font.Bold = True Then lbNewFontWeight = True
                Case eFontWeight.Normal
                    If iOldStyle.Font.Bold = False Then lbNewFontWeight = True
                Case Else
                    Log.Trace.Fail("ns", "")
            End Select
        Else
            lbNewFontWeight = True
        End If
        If lbNewFontWeight = True Then
            If iNewStyle.Font.Bold = True Then
                Me.FontWeight = eFontWeight.Bold
            Else
                Me.FontWeight = eFontWeight.Normal
            End If
        End If

        ' Switching back on makes later setter calls count as user changes again.
        MyBase.UserChangesActive = True

    End Sub

    ''' <summary>
    ''' append xml
    ''' </summary>
    ''' <param name="iXMLTextStyles"></param>
    ''' <remarks></remarks>
    Public Sub appendXML(ByVal iXMLTextStyles As Xml.XmlElement, Optional ByVal iStyleRef As Boolean = False)
        ' Elements are created by the shared RDReportCommon.RIXMLDocument, so iXMLTextStyles must
        ' belong to that document, or XmlNode.AppendChild throws.
        Dim lXMLDocument As Xml.XmlDocument = RDReportCommon.RIXMLDocument
        Dim lXMLTextStyle As Xml.XmlElement = lXMLDocument.CreateElement("textstyle")
        iXMLTextStyles.AppendChild(lXMLTextStyle)
        ' Without iStyleRef, the style is written with a name attribute and its properties. With
        ' iStyleRef, a default format is written only as a ref to its name, and any other format
        ' gets its properties but no name attribute.
        If iStyleRef = False Then
            lXMLTextStyle.SetAttribute("name", Me.Name)
            appendPropXml(lXMLTextStyle)
        Else
            If Me.isDefaultFormat Then
                lXMLTextStyle.SetAttribute("ref", Me.Name)
            Else
                appendPropXml(lXMLTextStyle)
            End If
        End If
        lXMLDocument = Nothing
    End Sub

    ''' <summary>
    ''' Writes the values as child elements, each with a value attribute. A non-default format that
    ''' has a DefaultStyle gets a ref attribute naming that template, plus only the values that
    ''' differ from it. Default formats and formats without a template get every value.
    ''' </summary>
    Private Sub appendPropXml(ByVal iXMLParent As Xml.XmlElement)
        'RIXMLCreateScreenProps
        Dim lTemplateTextStyleNotFound As Boolean = False
        Dim lcRDTextStyle As RDTextStyle = Nothing
        If Me.isDefaultFormat Then
            lTemplateTextStyleNotFound = True
        Else
            If Me.DefaultStyle <> String.Empty Then
                ' The template is looked up in RDFormats by the DefaultStyle key and cast through
                ' cRDTextStyle.
                lcRDTextStyle = RDReportCommon.cRDTextStyle(RDReportCommon.RDFormats.Item(Me.DefaultStyle))
                If lcRDTextStyle Is Nothing Then Log.Debug.Fail("default is nothing", "")
            Else
                lcRDTextStyle = Nothing
            End If
        End If

        Dim lXMLDocument As Xml.XmlDocument = RDReportCommon.RIXMLDocument

        If Not Me.isDefaultFormat AndAlso lcRDTextStyle IsNot Nothing Then
            iXMLParent.SetAttribute("ref", lcRDTextStyle.Name)
        End If

        'Unique Properties
        If lcRDTextStyle IsNot Nothing Then
            If Not Me.isDefaultFormat Then
                If Not Me.TextColor.Equals(lcRDTextStyle.TextColor) Then
                    ' A color that differs from the template but is Color.Empty is not written.
                    ' Example: with a red template and no text color here, no textcolor element
                    ' appears.
                    If Me.TextColor.IsEmpty = False Then
                        Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("textcolor")
                        iXMLParent.AppendChild(lElem)
                        lElem.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.TextColor, True))
                    End If
                End If
            End If

            If Not Me.isDefaultFormat Then
                If Not Me.BackgroundColor.Equals(lcRDTextStyle.BackgroundColor) Then
                    If Me.BackgroundColor.IsEmpty = False Then
                        Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("backgroundcolor")
                        iXMLParent.AppendChild(lElem)
                        lElem.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BackgroundColor, True))
                    End If
                End If
            End If

            If Not Me.isDefaultFormat AndAlso Not Me.FontWeight.Equals(lcRDTextStyle.FontWeight) Then
                Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("fontweight")
                iXMLParent.AppendChild(lElem)
                lElem.SetAttribute("value", Me.FontWeight.ToString.ToLower)
            End If

            If Not Me.isDefaultFormat AndAlso Not Me.FontStyle.Equals(lcRDTextStyle.FontStyle) Then
                Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("fontstyle")
                iXMLParent.AppendChild(lElem)
                lElem.SetAttribute("value", Me.FontStyle.ToString.ToLower)
            End If

            If Not Me.isDefaultFormat Then
                ' The size element comes from GetFontSizeXML, which may convert points to pixels;
                ' the comparison itself uses the stored values.
                If Not Me.FontSize.Equals(lcRDTextStyle.FontSize) Then
                    iXMLParent.AppendChild(Me.GetFontSizeXML)
                End If
            End If

            If Not Me.isDefaultFormat AndAlso Not Me.FontFamily.Equals(lcRDTextStyle.FontFamily) Then
                Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("fontfamily")
                iXMLParent.AppendChild(lElem)
                lElem.SetAttribute("value", Me.FontFamily)
            End If

            If Not Me.isDefaultFormat Then
                If Not Me.Wrapping.Equals(lcRDTextStyle.Wrapping) Then
                    Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("wrapping")
                    iXMLParent.AppendChild(lElem)
                    lElem.SetAttribute("value", Me.Wrapping.ToString.ToLower)
                End If
            End If

            '-------------------------------------------------------------------------------------------------------------------------

        Else
            'Unique Properties
            If Me.TextColor.IsEmpty = False Then
                Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("textcolor")
                iXMLParent.AppendChild(lElem)
                lElem.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.TextColor, True))
            End If
            If Me.BackgroundColor.IsEmpty = False Then
                Dim lElem As Xml.XmlElement = lXMLDocument.CreateElement("backgroundcolor")
                iXMLParent.AppendChild(lElem)
                lElem.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BackgroundColor, True))
            End If

            ' In this branch weight, style, size, family and wrapping are always written. Enum
            ' names and Booleans are lower-cased, for example "bold", "normal" and "true".
            Dim lXMLElem As Xml.XmlElement = lXMLDocument.CreateElement("fontweight")
            iXMLParent.AppendChild(lXMLElem)
            lXMLElem.SetAttribute("value", Me.FontWeight.ToString.ToLower)

            lXMLElem = lXMLDocument.CreateElement("fontstyle")
            iXMLParent.AppendChild(lXMLElem)
            lXMLElem.SetAttribute("value", Me.FontStyle.ToString.ToLower)

            iXMLParent.AppendChild(Me.GetFontSizeXML)

            lXMLElem = lXMLDocument.CreateElement("fontfamily")
            iXMLParent.AppendChild(lXMLElem)
            lXMLElem.SetAttribute("value", Me.FontFamily)

            lXMLElem = lXMLDocument.CreateElement("wrapping")
            iXMLParent.AppendChild(lXMLElem)
            lXMLElem.SetAttribute("value", Me.Wrapping.ToString.ToLower)
        End If

        'remove reference to lDoc -> let it be destroyed
        lXMLDocument = Nothing
    End Sub

    ''' <summary>
    ''' Returns an element that the caller must append. Its value is the raw FontSize, or the
    ''' ConvertPointToPixel result when Info.Backend.isMinimumSP10 returns True.
    ''' </summary>
    Private Function GetFontSizeXML() As Xml.XmlElement
        Dim lXMLDocument As Xml.XmlDocument = RDReportCommon.RIXMLDocument
        Dim XMLElem As Xml.XmlElement = lXMLDocument.CreateElement("fontsize")
        Dim lSize As Short
        If Info.Backend.isMinimumSP10() Then
            lSize = ConvertPointToPixel(Me.FontSize)
        Else
            lSize = Me.FontSize
        End If
        XMLElem.SetAttribute("value", lSize.ToString)
        Return XMLElem
    End Function

    ''' <summary>
    ''' Scales by ScreenResolution / 72 and converts with CShort, which rounds to the nearest whole
    ''' number with ties going to even. Example: a resolution of 96 and size 10 give 13.33, written
    ''' as 13; size 9 gives exactly 12.
    ''' </summary>
    Private Function ConvertPointToPixel(ByVal iFontSize As Short) As Short
        Dim lPerFontSA As Double = RDReportCommon.ScreenResolution / 72
        Return CShort(iFontSize * lPerFontSA)
    End Function

    ''' <summary>
    ''' compare object with RDTextstyle
    ''' </summary>
    ''' <param name="iObject"></param>
    ''' <returns></returns>
    ''' <remarks>Compares the Values but not the Properties (UserDefined) or TaggingInfo YET</remarks>
    Public Overloads Function Equals(ByVal iObject As Object) As Boolean
        ' Compares only the seven values; Name, Guid, UserDefined flags, owner and template are
        ' ignored, so styles with different Guids can be equal. Color.Equals also compares the
        ' color's name, so a named color and the same ARGB from Color.FromArgb differ. Any object
        ' that is not an RDTextStyle gives False.
        If iObject Is Nothing Then
            Return False
        End If
        '  check fields
        If TypeOf iObject Is RDTextStyle Then
            Dim lTextStyle As RDTextStyle = CType(iObject, RDTextStyle)
            If Me.pFontFamily <> lTextStyle.FontFamily Then
                Return False
            End If

            If Me.pFontSize <> lTextStyle.FontSize Then
                Return False
            End If

            If Me.pFontStyle <> lTextStyle.FontStyle Then
                Return False
            End If

            If Me.pFontWeight <> lTextStyle.FontWeight Then
                Return False
            End If

            If Not Me.pTextColor.Equals(lTextStyle.TextColor) Then
                Return False
            End If

            If Not Me.pBackgroundColor.Equals(lTextStyle.BackgroundColor) Then
                Return False
            End If

            If Me.pWrapping <> lTextStyle.Wrapping Then
                Return False
            End If

            Return True
        End If

        Return False
    End Function

    '20060829 The following MEMBERS don't belong to the class Style
    '---------------------------------------------------------------

    ' 20070516 
    ' DEPENDEND ON BI VERSION SERIALIZE DIFFERENT
    Public Overrides Function Serialize() As Xml.XmlElement
        ' RDReportCommon.Version picks the form: 26 and above get the attribute-based short form,
        ' lower versions the element-based full form. Deserialize makes the same test, so a node
        ' must be read under the version it was written with.
        If RDReportCommon.Version >= 26 Then
            Return Me.SerializeShortNotation()
        Else
            Return Me.SerializeFullTags()
        End If
    End Function

    ' 20070516 
    'ShortNotationVerion
    'only diff wrt template is written
    'undef diff is default value is defined but no difference
    Public Function SerializeShortNotation() As Xml.XmlElement
        ' The Guid is a child element while the values are attributes. The name attribute is left
        ' out for an empty name, and isDef appears only on default formats, as "True" from
        ' Boolean.ToString.
        Dim lXMLFormat As Xml.XmlElement = RDReportCommon.CreateXmlNode("TextStyle")
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("Guid", Me.Guid))

        If Me.Name <> String.Empty Then lXMLFormat.SetAttribute("name", Me.Name)
        If Me.isDefaultFormat Then lXMLFormat.SetAttribute("isDef", Me.isDefaultFormat.ToString)


        Dim lcRDTextStyle As RDTextStyle = Nothing

        ' ContainsKey guards the lookup. An exception from the lookup or from cRDTextStyle is
        ' logged and treated as no template, which leads to the full attribute set below.
        If Me.DefaultStyle <> String.Empty AndAlso RDReportCommon.RDFormats.ContainsKey(Me.DefaultStyle) Then
            Try
                lcRDTextStyle = RDReportCommon.cRDTextStyle(RDReportCommon.RDFormats.Item(Me.DefaultStyle))
            Catch e As Exception
                Log.Trace.Exception(e, "Inconsistency in Text Styles")
            End Try
        End If
        If lcRDTextStyle Is Nothing Then

        Else
            ' With a template, DefSt records its key and only the differing values become
            ' attributes (ff, fsi, fst, fw, tc, bgc, wr); the reader fills the rest from the same
            ' template. Example: a 10-point template and a 12-point style that is otherwise equal
            ' write only fsi="12".
            If Me.DefaultStyle <> String.Empty Then lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("DefSt", Me.DefaultStyle))
            If Not Me.isDefaultFormat AndAlso Me.FontFamily <> lcRDTextStyle.FontFamily Then lXMLFormat.SetAttribute("ff", Me.pFontFamily)
            If Not Me.isDefaultFormat AndAlso Me.FontSize <> lcRDTextStyle.FontSize Then lXMLFormat.SetAttribute("fsi", CStr(Me.pFontSize))
            If Not Me.isDefaultFormat AndAlso Me.FontStyle <> lcRDTextStyle.FontStyle Then lXMLFormat.SetAttribute("fst", Me.pFontStyle.ToString)
            If Not Me.isDefaultFormat AndAlso Me.FontWeight <> lcRDTextStyle.FontWeight Then lXMLFormat.SetAttribute("fw", Me.pFontWeight.ToString)
            If Not Me.isDefaultFormat Then
                If Not Me.TextColor.Equals(lcRDTextStyle.TextColor) Then lXMLFormat.SetAttribute("tc", RDReportCommon.ColorToHTML(Me.pTextColor))
            End If
            If Not Me.isDefaultFormat Then
                If Not Me.BackgroundColor.Equals(lcRDTextStyle.BackgroundColor) Then lXMLFormat.SetAttribute("bgc", RDReportCommon.ColorToHTML(Me.pBackgroundColor))
            End If
            If Not Me.isDefaultFormat AndAlso Me.Wrapping <> lcRDTextStyle.Wrapping Then lXMLFormat.SetAttribute("wr", Me.pWrapping.ToString)
        End If

        'undefined diff in case
        If lcRDTextStyle Is Nothing Then
            ' Without a template, all seven attributes are written so the node stands alone. DefSt
            ' is not written, so a DefaultStyle whose key is missing from RDFormats is not saved.
            lXMLFormat.SetAttribute("ff", Me.pFontFamily)
            lXMLFormat.SetAttribute("fsi", CStr(Me.pFontSize))
            lXMLFormat.SetAttribute("fst", Me.pFontStyle.ToString)
            lXMLFormat.SetAttribute("fw", Me.pFontWeight.ToString)
            lXMLFormat.SetAttribute("tc", RDReportCommon.ColorToHTML(Me.pTextColor))
            lXMLFormat.SetAttribute("bgc", RDReportCommon.ColorToHTML(Me.pBackgroundColor))
            lXMLFormat.SetAttribute("wr", Me.pWrapping.ToString)
        End If

        ' The short form has no encoding for the UserDefined flags, so merged formatting only
        ' records a trace failure here.
        If RDReportCommon.UseMergedFormating Then
            Log.Trace.Fail("not implemented", "")
        End If

        Return lXMLFormat

    End Function

    ''' <summary>
    ''' Writes every value and the identity fields as child elements, including DefaultStyle even
    ''' when it is empty. With merged formatting, each value element also gets an RD attribute
    ''' holding its UserDefined flag, which DeserializeFullTags reads back.
    ''' </summary>
    Public Function SerializeFullTags() As Xml.XmlElement
        Dim lXMLFormat As Xml.XmlElement = RDReportCommon.CreateXmlNode("TextStyle")
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("DefaultStyle", Me.DefaultStyle))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("Name", Me.Name))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("Guid", Me.Guid))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("IsDefaultFormat", Me.isDefaultFormat.ToString))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("FontFamily", Me.pFontFamily))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("FontSize", CStr(Me.pFontSize)))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("FontStyle", Me.pFontStyle.ToString))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("FontWeight", Me.pFontWeight.ToString))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("TextColor", RDReportCommon.ColorToHTML(Me.pTextColor)))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("BackgroundColor", RDReportCommon.ColorToHTML(Me.pBackgroundColor)))
        lXMLFormat.AppendChild(RDReportCommon.CreateXmlNode("Wrapping", Me.pWrapping.ToString))
        If RDReportCommon.UseMergedFormating Then
            ' SelectSingleNode with a bare name finds the direct child appended above, so these
            ' lines depend on those elements being created first.
            lXMLFormat.SelectSingleNode("FontFamily").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedFontFamily.ToString))
            lXMLFormat.SelectSingleNode("FontSize").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedFontSize.ToString))
            lXMLFormat.SelectSingleNode("FontStyle").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedFontStyle.ToString))
            lXMLFormat.SelectSingleNode("FontWeight").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedFontWeight.ToString))
            lXMLFormat.SelectSingleNode("TextColor").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedTextColor.ToString))
            lXMLFormat.SelectSingleNode("BackgroundColor").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedBackgroundColor.ToString))
            lXMLFormat.SelectSingleNode("Wrapping").Attributes.Append(RDReportCommon.CreateXmlAttribute("RD", Me.UserDefinedWrapping.ToString))
        End If
        Return lXMLFormat
    End Function

    ''' <summary>
    ''' deserialize
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlNode)

        ' This test must match the one in Serialize for a round trip to work.
        If RDReportCommon.Version >= 26 Then
            Me.DeserializeShortNotation(iNode)
        Else
            Me.DeserializeFullTags(iNode)
        End If

    End Sub

    ' 20070516 Short Tagging Version
    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Loads data from xml node
    ''' </summary>
    ''' <param name="iNode">xml node which contains the data</param>
    ''' <remarks></remarks>
    ''' ----------------------------------------------------------------------------------------------------
    Public Sub DeserializeShortNotation(ByVal iNode As System.Xml.XmlNode)
        Dim lsValue As String
        Dim lsInfo As String = ""

        ' The fields are written directly anyway, and all seven flags are forced True at the end.
        Me.UserChangesActive = False

        ' The entry under the current Guid is removed from RDFormats before the Guid is replaced
        ' by the one in the node; this method does not register the object under its new Guid.
        RDReportCommon.RDFormats.RemoveFormat(Me.Guid)

        ' The Guid child is mandatory: if it is missing, SelectSingleNode returns Nothing and the
        ' InnerText access throws a NullReferenceException.
        Me.SetGuid(iNode.SelectSingleNode("Guid").InnerText)

        If iNode.Attributes.GetNamedItem("name") IsNot Nothing Then
            Me.SetName(iNode.Attributes.GetNamedItem("name").Value)
        Else
            Me.SetName("")
        End If

        'is default format 
        If iNode.Attributes.GetNamedItem("isDef") IsNot Nothing Then
            ' Only the exact text "True" marks a default format, matching Boolean.ToString on the
            ' writing side. A default format's context comes from its name; any name other than
            ' the three listed is reported and leaves the context unchanged.
            If iNode.Attributes.GetNamedItem("isDef").Value = "True" Then
                Me.SetDefaultFormat(True)
                Select Case Me.Name
                    Case "DefaultHeadText"
                        Me.StyleContext = RDbFormat.eStyleContext.Head
                    Case "DefaultDetailText"
                        Me.StyleContext = RDbFormat.eStyleContext.Detail
                    Case "DefaultFootText"
                        Me.StyleContext = RDbFormat.eStyleContext.Foot
                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select
            Else
                Me.SetDefaultFormat(False)
                Me.StyleContext = RDbFormat.eStyleContext.Custom
                ' A non-default format gets the Custom context and takes its template key from
                ' DefSt when that element is present and not empty; otherwise DefaultStyle keeps
                ' its previous value.
                If iNode.SelectSingleNode("DefSt") IsNot Nothing Then
                    If iNode.SelectSingleNode("DefSt").InnerText <> String.Empty Then
                        Me.DefaultStyle = iNode.SelectSingleNode("DefSt").InnerText
                    End If
                End If
            End If
        Else
            'generated node are only non default nodes
            Me.SetDefaultFormat(False)
            ' A node without isDef is read as a non-default format, the same as isDef with any
            ' value other than "True".
            Me.StyleContext = RDbFormat.eStyleContext.Custom
            If iNode.SelectSingleNode("DefSt") IsNot Nothing Then
                'Not exists only in templateformats
                If iNode.SelectSingleNode("DefSt").InnerText <> String.Empty Then
                    Me.DefaultStyle = iNode.SelectSingleNode("DefSt").InnerText
                End If
            End If
        End If

        Dim lcRDTextStyle As RDTextStyle = Nothing
        ' The template must already be in RDFormats under this key. If it is not, each attribute
        ' missing from the node leaves its field at its previous value, normally the constructor
        ' default, and logs a trace failure.
        If Me.DefaultStyle <> String.Empty AndAlso RDReportCommon.RDFormats.ContainsKey(Me.DefaultStyle) Then
            Try
                lcRDTextStyle = RDReportCommon.cRDTextStyle(RDReportCommon.RDFormats.Item(Me.DefaultStyle))
            Catch e As Exception
                Log.Trace.Exception(e, "Inconsistency in Text Styles")
            End Try
        End If


        'fontfamily
        If iNode.Attributes.GetNamedItem("ff") IsNot Nothing Then
            ' Each value is resolved the same way: the node's attribute first, then the template,
            ' then the field is left unchanged.
            Me.pFontFamily = iNode.Attributes.GetNamedItem("ff").Value
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pFontFamily = lcRDTextStyle.FontFamily
        Else
            Log.Trace.Fail("Missing Property", "")
        End If

        'fontsize
        If iNode.Attributes.GetNamedItem("fsi") IsNot Nothing Then
            ' CShort on the attribute text throws on a non-numeric or out-of-range value, and
            ' nothing here catches it.
            Me.pFontSize = CShort(iNode.Attributes.GetNamedItem("fsi").Value)
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pFontSize = lcRDTextStyle.FontSize
        Else
            Log.Trace.Fail("Missing Property", "")
        End If

        'fontstyle
        If iNode.Attributes.GetNamedItem("fst") IsNot Nothing Then
            lsValue = iNode.Attributes.GetNamedItem("fst").Value
            ' Enum.IsDefined with a string matches member names exactly and case-sensitively, so
            ' only "Italic" and "Normal" are accepted, the forms ToString writes. Any other text
            ' is reported and leaves the current style.
            If System.Enum.IsDefined(GetType(eFontStyle), lsValue) Then
                Me.pFontStyle = CType(System.Enum.Parse(GetType(eFontStyle), lsValue), eFontStyle)
            Else
                Log.Debug.Fail("undfined FontStyle: " & lsValue, "")
            End If
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pFontStyle = lcRDTextStyle.FontStyle
        Else
            Log.Trace.Fail("Missing Property", "")
        End If

        'fontweight
        If iNode.Attributes.GetNamedItem("fw") IsNot Nothing Then
            lsValue = iNode.Attributes.GetNamedItem("fw").Value
            If System.Enum.IsDefined(GetType(eFontWeight), lsValue) Then
                Me.pFontWeight = CType(System.Enum.Parse(GetType(eFontWeight), lsValue), eFontWeight)
            Else
                Log.Debug.Fail("undfined FontWeight: " & lsValue, "")
            End If
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pFontWeight = lcRDTextStyle.FontWeight
        Else
            Log.Trace.Fail("Missing Property", "")
        End If

        'textcolor
        If iNode.Attributes.GetNamedItem("tc") IsNot Nothing Then
            Me.pTextColor = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("tc").Value)
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pTextColor = lcRDTextStyle.TextColor
        Else
            Log.Trace.Fail("Missing Property", "")
        End If

        'backgroundcolor
        If iNode.Attributes.GetNamedItem("bgc") IsNot Nothing Then
            Me.pBackgroundColor = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("bgc").Value)
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pBackgroundColor = lcRDTextStyle.BackgroundColor
        Else
            Log.Trace.Fail("Missing Property", "")
        End If

        'boolean wrapping
        If iNode.Attributes.GetNamedItem("wr") IsNot Nothing Then
            ' Any text other than exactly "True" reads as False.
            Me.pWrapping = iNode.Attributes.GetNamedItem("wr").Value = "True"
        ElseIf lcRDTextStyle IsNot Nothing Then
            Me.pWrapping = lcRDTextStyle.Wrapping
        Else
            Log.Trace.Fail("Missing Property", "")
        End If


        ' Every flag ends up True, including those whose values came from the template, so a style
        ' freshly read from the short form reports all values as user-defined until
        ' ClearUserChanges runs.
        Me.UserDefinedFontFamily = True
        Me.UserDefinedFontSize = True
        Me.UserDefinedFontStyle = True
        Me.UserDefinedFontWeight = True
        Me.UserDefinedTextColor = True
        Me.UserDefinedBackgroundColor = True
        Me.UserDefinedWrapping = True

        Me.UserChangesActive = True
    End Sub

    ''' <summary>
    ''' Reads the element-based form, with no template fallback: every value comes from the node.
    ''' Name, Guid, IsDefaultFormat and all seven value elements must be present, because each is
    ''' read through InnerText without a null check; DefaultStyle is optional.
    ''' </summary>
    Public Sub DeserializeFullTags(ByVal iNode As System.Xml.XmlNode)
        Dim lsValue As String
        Dim lsInfo As String = ""

        Me.UserChangesActive = False

        ' As in DeserializeShortNotation, the old Guid key is removed and the object is not
        ' registered under the new one here.
        RDReportCommon.RDFormats.RemoveFormat(Me.Guid)

        Me.SetName(iNode.SelectSingleNode("Name").InnerText)
        Me.SetGuid(iNode.SelectSingleNode("Guid").InnerText)

        'is default format 
        If iNode.SelectSingleNode("IsDefaultFormat").InnerText = "True" Then
            Me.SetDefaultFormat(True)
            Select Case Me.Name
                Case "DefaultHeadText"
                    Me.StyleContext = RDbFormat.eStyleContext.Head
                Case "DefaultDetailText"
                    Me.StyleContext = RDbFormat.eStyleContext.Detail
                Case "DefaultFootText"
                    Me.StyleContext = RDbFormat.eStyleContext.Foot
                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select
        Else
            Me.SetDefaultFormat(False)
            Me.StyleContext = RDbFormat.eStyleContext.Custom
            If iNode.SelectSingleNode("DefaultStyle") IsNot Nothing Then
                'Not exists only in templateformats
                If iNode.SelectSingleNode("DefaultStyle").InnerText <> String.Empty Then
                    Me.DefaultStyle = iNode.SelectSingleNode("DefaultStyle").InnerText
                End If
            End If
        End If


        Me.pFontFamily = iNode.SelectSingleNode("FontFamily").InnerText
        ' The FontSize text goes through CShort, so an empty or non-numeric value throws here.
        Me.pFontSize = CShort(iNode.SelectSingleNode("FontSize").InnerText)
        lsValue = iNode.SelectSingleNode("FontStyle").InnerText
        If System.Enum.IsDefined(GetType(eFontStyle), lsValue) Then
            Me.pFontStyle = CType(System.Enum.Parse(GetType(eFontStyle), lsValue), eFontStyle)
        Else
            Log.Debug.Fail("undfined FontStyle: " & lsValue, "")
        End If
        lsValue = iNode.SelectSingleNode("FontWeight").InnerText
        If System.Enum.IsDefined(GetType(eFontWeight), lsValue) Then
            Me.pFontWeight = CType(System.Enum.Parse(GetType(eFontWeight), lsValue), eFontWeight)
        Else
            Log.Debug.Fail("undfined FontWeight: " & lsValue, "")
        End If
        Me.pTextColor = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("TextColor").InnerText)
        Me.pBackgroundColor = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("BackgroundColor").InnerText)
        Me.pWrapping = iNode.SelectSingleNode("Wrapping").InnerText = "True"
        ' A missing RD attribute counts as user defined.
        If iNode.SelectSingleNode("FontFamily").Attributes.GetNamedItem("RD") IsNot Nothing Then
            ' When an RD attribute is present, only "True" raises the flag; any other text lowers
            ' it.
            Me.UserDefinedFontFamily = iNode.SelectSingleNode("FontFamily").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedFontFamily = True
        End If
        If iNode.SelectSingleNode("FontSize").Attributes.GetNamedItem("RD") IsNot Nothing Then
            Me.UserDefinedFontSize = iNode.SelectSingleNode("FontSize").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedFontSize = True
        End If
        If iNode.SelectSingleNode("FontStyle").Attributes.GetNamedItem("RD") IsNot Nothing Then
            Me.UserDefinedFontStyle = iNode.SelectSingleNode("FontStyle").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedFontStyle = True
        End If
        If iNode.SelectSingleNode("FontWeight").Attributes.GetNamedItem("RD") IsNot Nothing Then
            Me.UserDefinedFontWeight = iNode.SelectSingleNode("FontWeight").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedFontWeight = True
        End If
        If iNode.SelectSingleNode("TextColor").Attributes.GetNamedItem("RD") IsNot Nothing Then
            Me.UserDefinedTextColor = iNode.SelectSingleNode("TextColor").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedTextColor = True
        End If
        If iNode.SelectSingleNode("BackgroundColor").Attributes.GetNamedItem("RD") IsNot Nothing Then
            Me.UserDefinedBackgroundColor = iNode.SelectSingleNode("BackgroundColor").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedBackgroundColor = True
        End If
        If iNode.SelectSingleNode("Wrapping").Attributes.GetNamedItem("RD") IsNot Nothing Then
            Me.UserDefinedWrapping = iNode.SelectSingleNode("Wrapping").Attributes.GetNamedItem("RD").Value = "True"
        Else
            Me.UserDefinedWrapping = True
        End If
        Me.UserChangesActive = True

    End Sub

    ''' <summary>
    ''' provide Context Menu
    ''' </summary>
    Private pContextMenu As PopupMenu = Nothing
    ''' <summary>
    ''' Both menu fields are replaced on every read of getContextMenu, so they hold only the most
    ''' recently built menu.
    ''' </summary>
    Private pContextMenuItem As ParentBarItem = Nothing
    Public Overrides ReadOnly Property getContextMenu() As PopupMenu
        Get
            ' A new menu tree is built on each call, so the check marks reflect the current
            ' values. A single Text Format parent item hangs under the menu's root ParentBarItem
            ' and holds all entries.
            pContextMenu = New PopupMenu
            pContextMenu.ParentBarItem = New ParentBarItem("")
            pContextMenuItem = New ParentBarItem
            pContextMenuItem.Text = RDCommon.GetTextFromBW("452", "Text Format", "", "", "", "")

            Dim lContextMenuSubItem1 As New BarItem
            lContextMenuSubItem1.Text = RDCommon.GetTextFromBW("362", "Text Color", "", "", "", "") & "..."
            lContextMenuSubItem1.ImageList = RDCommon.GlobalImageList
            lContextMenuSubItem1.ImageIndex = 144
            ' The handlers are bound to this instance, so a click acts on the style whose menu was
            ' built.
            AddHandler lContextMenuSubItem1.Click, AddressOf contextMenuSetTextColor
            pContextMenuItem.Items.Add(lContextMenuSubItem1)

            lContextMenuSubItem1 = New BarItem
            lContextMenuSubItem1.Text = RDCommon.GetTextFromBW("378", "Text Background Color", "", "", "", "") & "..."
            AddHandler lContextMenuSubItem1.Click, AddressOf contextMenuSetTextBackgroundColor
            pContextMenuItem.Items.Add(lContextMenuSubItem1)

            lContextMenuSubItem1 = New BarItem
            lContextMenuSubItem1.Text = RDCommon.GetTextFromBW("333", "Bold", "", "", "", "")
            lContextMenuSubItem1.ImageList = RDCommon.GlobalImageList
            lContextMenuSubItem1.ImageIndex = 137
            ' The Bold and Italic entries are checked according to the current enum values.
            If Me.FontWeight = eFontWeight.Bold Then
                lContextMenuSubItem1.Checked = True
            Else
                lContextMenuSubItem1.Checked = False
            End If
            AddHandler lContextMenuSubItem1.Click, AddressOf contextMenuSetTextFontBold
            pContextMenuItem.Items.Add(lContextMenuSubItem1)

            lContextMenuSubItem1 = New BarItem
            lContextMenuSubItem1.Text = RDCommon.GetTextFromBW("334", "Italic", "", "", "", "")
            lContextMenuSubItem1.ImageList = RDCommon.GlobalImageList
            lContextMenuSubItem1.ImageIndex = 138
            If Me.FontStyle = eFontStyle.Italic Then
                lContextMenuSubItem1.Checked = True
            Else
                lContextMenuSubItem1.Checked = False
            End If
            AddHandler lContextMenuSubItem1.Click, AddressOf contextMenuSetTextFontItalic
            pContextMenuItem.Items.Add(lContextMenuSubItem1)

            Dim lSizeMenu As New ParentBarItem
            Dim lBarItem As BarItem
            lSizeMenu.Text = RDCommon.GetTextFromBW("332", "Size", "", "", "", "")
            ' The current size is shown checked; a size missing from the standard list is inserted
            ' so that it can still be checked.
            Dim lFontSize As Int32 = Me.FontSize
            Dim sizes As New System.Collections.ArrayList
            sizes.Add(6)
            sizes.Add(8)
            sizes.Add(9)
            sizes.Add(10)
            sizes.Add(11)
            sizes.Add(12)
            sizes.Add(14)
            sizes.Add(16)
            sizes.Add(18)
            sizes.Add(20)
            sizes.Add(22)
            sizes.Add(24)
            sizes.Add(26)
            sizes.Add(28)
            sizes.Add(32)
            sizes.Add(48)
            sizes.Add(72)

            ' lSizeMarked ensures exactly one checked entry, and a listed size simply checks its
            ' own item. For an unlisted size, the current size is added right after the first
            ' larger standard item: FontSize 13 gives 12, 14, 13, 16, and FontSize 5 gives 6, 5,
            ' 8.
            Dim lSizeMarked As Boolean = False
            For Each lSize As Int32 In sizes
                lBarItem = New BarItem
                lBarItem.Text = "" & CStr(lSize)
                ' All size items share one handler and differ only in their text.
                AddHandler lBarItem.Click, AddressOf contextMenuSetTextSize
                lSizeMenu.Items.Add(lBarItem)
                If Not lSizeMarked Then
                    If lSize = lFontSize Then
                        lBarItem.Checked = True
                        lSizeMarked = True
                    ElseIf lSize >= lFontSize Then
                        If lSize > lFontSize Then
                            lBarItem = New BarItem
                            lBarItem.Text = "" & CStr(lFontSize)
                            AddHandler lBarItem.Click, AddressOf contextMenuSetTextSize
                            lSizeMenu.Items.Add(lBarItem)
                            lBarItem.Checked = True
                            lSizeMarked = True
                        End If
                    End If
                End If
            Next

            ' This is reached only when FontSize exceeds 72, the largest listed size, so the
            ' current size is appended at the end.
            If Not lSizeMarked Then
                lBarItem = New BarItem
                lBarItem.Text = "" & CStr(lFontSize)
                AddHandler lBarItem.Click, AddressOf contextMenuSetTextSize
                lSizeMenu.Items.Add(lBarItem)
                lBarItem.Checked = True
            End If

            pContextMenuItem.Items.Add(lSizeMenu)

            lContextMenuSubItem1 = New BarItem
            lContextMenuSubItem1.Text = RDCommon.GetTextFromBW("368", "Word Wrapping", "", "", "", "")
            If Me.Wrapping Then
                lContextMenuSubItem1.Checked = True
            Else
                lContextMenuSubItem1.Checked = False
            End If
            AddHandler lContextMenuSubItem1.Click, AddressOf contextMenuWrappingText
            pContextMenuItem.Items.Add(lContextMenuSubItem1)

            pContextMenu.ParentBarItem.Items.Add(pContextMenuItem)


            Return pContextMenu
        End Get
    End Property

    'UserDefinedFontFamily
    Public Property UserDefinedFontFamily() As Boolean
        Get
            ' These are plain accessors with no side effects. Unlike the value setters they ignore
            ' UserChangesActive, which lets Clone, ClearUserChanges and the deserializers set the
            ' flags directly.
            Return mUserDefinedFontFamily
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedFontFamily = Value
        End Set
    End Property


    'UserDefinedFontSize
    Public Property UserDefinedFontSize() As Boolean
        Get
            Return mUserDefinedFontSize
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedFontSize = Value
        End Set
    End Property

    'UserDefinedFontStyle
    Public Property UserDefinedFontStyle() As Boolean
        Get
            Return mUserDefinedFontStyle
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedFontStyle = Value
        End Set
    End Property

    'UserDefinedFontWeight
    Public Property UserDefinedFontWeight() As Boolean
        Get
            Return mUserDefinedFontWeight
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedFontWeight = Value
        End Set
    End Property

    'UserDefinedTextColor
    Public Property UserDefinedTextColor() As Boolean
        Get
            Return mUserDefinedTextColor
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedTextColor = Value
        End Set
    End Property

    'UserDefinedBackgroundColor
    Public Property UserDefinedBackgroundColor() As Boolean
        Get
            Return mUserDefinedBackgroundColor
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBackgroundColor = Value
        End Set
    End Property

    'UserDefinedWrapping
    Public Property UserDefinedWrapping() As Boolean
        Get
            Return mUserDefinedWrapping
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedWrapping = Value
        End Set
    End Property

    ''' <summary>
    ''' Members start at 1, so zero, the default of an unset variable, is not a member. Text and
    ''' Description report such a value through Log.Debug.Fail, and GenerateRestrictedFont's
    ''' optional ByRef arguments start there.
    ''' </summary>
    Public Enum eFontStyle
        Italic = 1
        Normal = 2
    End Enum
    ''' <summary>
    ''' Numbered the same way as eFontStyle. The short and full forms write the member names "Bold"
    ''' and "Normal"; appendPropXml writes them in lower case.
    ''' </summary>
    Public Enum eFontWeight
        Bold = 1
        Normal = 2
    End Enum

End Class
