' Holds the formatting of one report cell: horizontal and vertical alignment, word wrapping,
' background colour, and the border colour, style, width and padding of each side. For each of
' these values it also records whether the value was set while UserChangesActive was on. The value
' setters raise those UserDefined flags whenever UserChangesActive is True, so construction,
' cloning, theme switching and both readers switch it off while they assign values and back on
' afterwards. A style may point through DefaultStyle to another format held in
' RDReportCommon.RDFormats; the XML writers then emit only the values that differ from that
' reference, and the short-notation reader fills every absent value back from it. The XML layout
' used by Serialize and Deserialize depends on the global RDReportCommon.Version, and the style
' can also build a context menu whose click handlers are bound to the instance that built it.
Option Strict Off

Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTypeConversions

#Region " Imports from .NET "

#End Region '--- Imports from .NET ---

#Region " Imports from other SAP Assemblies "

#End Region '--- Imports from other SAP Assemblies ---

#Region "RDCellStyle Class: Beinhaltet die entsprechenden Daten. Spiegelt die Formatfarbe für ein Zellenformatrahmen wieder"

''' <summary>
''' Lead and Trail are the sides that DefineBorder and SetBorder map from eBorderOrientation.Left
''' and Right, that Text abbreviates as L and R, and that Description labels Left and Right. Every
''' per-side value exists four times (Top, Bottom, Lead, Trail), and each method below handles the
''' four copies in that same order.
''' </summary>
Public Class RDCellStyle
    Inherits RDbFormat

#Region "Enumerations"

#Region "Rahmendefinitionen"


    ''' <summary>
    ''' Numbering starts at 1, so the zero value of an unassigned field matches no member; the
    ''' constructor therefore sets every side explicitly. Text counts only Solid as a drawn border,
    ''' while Description lists every side whose style is anything other than None.
    ''' </summary>
    Public Enum eBorderStyle
        None = 1
        Solid = 2
        Dashed = 3
        Dotted = 4
    End Enum
#End Region '--- Rahmendefinitionen ---

#Region "Ausrichtung"

    ''' <summary>
    ''' BeginOfLine/EndOfLine and Left/Right are separate members. SwitchTheme maps a theme's LEFT
    ''' and RIGHT to BeginOfLine and EndOfLine, while the context menu checks its Left and Right
    ''' items only for the Left and Right members themselves. Member names are what gets written to
    ''' XML and parsed back with Enum.Parse, so renaming one changes the stored format.
    ''' </summary>
    Public Enum eHAlignVal
        BeginOfLine = 1
        EndOfLine = 2
        Center = 3
        Left = 4
        Right = 5
    End Enum

    ''' <summary>
    ''' Values are stored by member name (short and full notation) or by lowercased member name
    ''' (appendXML), so these names are part of the stored format. SwitchTheme maps each theme
    ''' vertical alignment onto exactly one of these three members.
    ''' </summary>
    Public Enum eVAlignVal
        Middle = 1
        Top = 2
        Bottom = 3
    End Enum


#End Region '--- Ausrichtung ---

#End Region '--- Enumerations ---

    Private Const cBorderWidth As Int32 = 2

    ''' <summary>
    ''' The backing fields are read and written directly by ToString, Equals, the constructor and
    ''' both readers. That route bypasses the setters, so it never touches the UserDefined flags.
    ''' </summary>
    Private pHorizontalAlign As RDCellStyle.eHAlignVal
    Private pVerticalAlign As RDCellStyle.eVAlignVal
    Private pWrapping As Boolean

    ''' <summary>
    ''' The constructor never assigns this field, so a fresh style holds the default Color
    ''' structure, whose IsEmpty is True; Description leaves out the background part in that case.
    ''' </summary>
    Private pBackgroundColor As Color


    ''' <summary>
    ''' Per-side border colours start as black. When a reference style exists, the writers emit each
    ''' colour only when Color.Equals reports a difference from the reference.
    ''' </summary>
    Private pBorderColorTop As Color
    Private pBorderColorBottom As Color
    Private pBorderColorLead As Color
    Private pBorderColorTrail As Color

    ''' <summary>
    ''' Per-side border styles start as None on all four sides, which means Description lists no
    ''' border and Text prints no BR part.
    ''' </summary>
    Private pBorderStyleTop As RDCellStyle.eBorderStyle
    Private pBorderStyleBottom As RDCellStyle.eBorderStyle
    Private pBorderStyleLead As RDCellStyle.eBorderStyle
    Private pBorderStyleTrail As RDCellStyle.eBorderStyle

    ''' <summary>
    ''' Border widths per side, which Description prints with " px". No range is enforced, so zero
    ''' or negative values are stored and written exactly as given.
    ''' </summary>
    Private pBorderWidthTop As Int32
    Private pBorderWidthBottom As Int32
    Private pBorderWidthLead As Int32
    Private pBorderWidthTrail As Int32

    ''' <summary>
    ''' Inner padding per side, also unchecked. DefineBorder sets it together with the border of the
    ''' same side.
    ''' </summary>
    Private pPaddingTop As Int32
    Private pPaddingBottom As Int32
    Private pPaddingLead As Int32
    Private pPaddingTrail As Int32

    ''' <summary>
    ''' One flag per styled value. The matching setter raises it while UserChangesActive is True.
    ''' Within this class it is lowered only by ClearUserChanges, by Clone copying a False flag, or
    ''' by DeserializeFullTags reading a UD attribute of False; DeserializeShortNotation sets all
    ''' flags to True.
    ''' </summary>
    Private mUserDefinedHorizontalAlign As Boolean
    Private mUserDefinedVerticalAlign As Boolean
    Private mUserDefinedWrapping As Boolean

    Private mUserDefinedBackgroundColor As Boolean

    Private mUserDefinedBorderColorTop As Boolean
    Private mUserDefinedBorderColorBottom As Boolean
    Private mUserDefinedBorderColorLead As Boolean
    Private mUserDefinedBorderColorTrail As Boolean

    Private mUserDefinedBorderStyleTop As Boolean
    Private mUserDefinedBorderStyleBottom As Boolean
    Private mUserDefinedBorderStyleLead As Boolean
    Private mUserDefinedBorderStyleTrail As Boolean

    Private mUserDefinedBorderWidthTop As Boolean
    Private mUserDefinedBorderWidthBottom As Boolean
    Private mUserDefinedBorderWidthLead As Boolean
    Private mUserDefinedBorderWidthTrail As Boolean

    Private mUserDefinedPaddingTop As Boolean
    Private mUserDefinedPaddingBottom As Boolean
    Private mUserDefinedPaddingLead As Boolean
    Private mUserDefinedPaddingTrail As Boolean

    ''' <summary>
    ''' The base constructor receives the default flag, the style context and the name. Every field
    ''' is then given its starting value directly rather than through the setters, so all
    ''' UserDefined flags stay False. Starting values are BeginOfLine, Middle, wrapping taken from
    ''' the global settings, no border on any side, black border colours of width 1, padding 3 above
    ''' and below, and padding 6 at the lead and trail sides.
    ''' </summary>
    Public Sub New(Optional ByVal iDefault As Boolean = False, Optional ByVal iContext As RDbFormat.eStyleContext = RDbFormat.eStyleContext.Custom, Optional ByVal iName As String = "")
        MyBase.New(iDefault, iContext, iName)
        ' Switched off while the defaults are applied and back on at the end, so a setter used in
        ' this block would not mark its value as user-defined.
        UserChangesActive = False
        ' The starting horizontal alignment is BeginOfLine rather than Left; SwitchTheme maps a
        ' theme's LEFT to the same member.
        pHorizontalAlign = eHAlignVal.BeginOfLine
        pVerticalAlign = eVAlignVal.Middle
        ' Wrapping is the only starting value that is not a constant. It follows
        ' RDReportCommon.Settings.DefaultCellWrapping at construction time, so two styles created
        ' under different settings start differently.
        pWrapping = RDReportCommon.Settings.DefaultCellWrapping
        pBorderStyleTop = eBorderStyle.None
        pBorderStyleBottom = eBorderStyle.None
        pBorderStyleLead = eBorderStyle.None
        pBorderStyleTrail = eBorderStyle.None

        ' Black colour and width 1 are prepared on every side even though every style is None.
        ' SetBorder changes only the style, so switching a side to Solid yields a black border of
        ' width 1 without any further assignment.
        pBorderColorTop = Drawing.Color.Black
        pBorderColorBottom = Drawing.Color.Black
        pBorderColorLead = Drawing.Color.Black
        pBorderColorTrail = Drawing.Color.Black
        pBorderWidthTop = 1
        pBorderWidthBottom = 1
        pBorderWidthLead = 1
        pBorderWidthTrail = 1
        pPaddingTop = 3
        pPaddingBottom = 3
        pPaddingLead = 6
        pPaddingTrail = 6
        UserChangesActive = True
    End Sub

#Region "Properties"

#Region "Alignment"
    ''' <summary>
    ''' Every styled property follows the same pattern. The getter returns the backing field. The
    ''' setter stores the value and, only while UserChangesActive is True, raises the matching
    ''' UserDefined flag. Assigning the value that is already stored still raises the flag, and the
    ''' setter never lowers it.
    ''' </summary>
    Public Property HorizontalAlign() As RDCellStyle.eHAlignVal
        Get
            Return pHorizontalAlign
        End Get
        Set(ByVal Value As RDCellStyle.eHAlignVal)
            pHorizontalAlign = Value
            If UserChangesActive Then UserDefinedHorizontalAlign = True
        End Set
    End Property

    Public Property VerticalAlign() As RDCellStyle.eVAlignVal
        Get
            Return pVerticalAlign
        End Get
        Set(ByVal Value As RDCellStyle.eVAlignVal)
            pVerticalAlign = Value
            If UserChangesActive Then UserDefinedVerticalAlign = True
        End Set
    End Property

    Public Property Wrapping() As Boolean
        Get
            Return pWrapping
        End Get
        Set(ByVal Value As Boolean)
            pWrapping = Value
            If UserChangesActive Then UserDefinedWrapping = True
        End Set
    End Property


#End Region '--- Alignment ---

#Region "Background Properties"

    Public Property BackgroundColor() As Color
        Get
            Return pBackgroundColor
        End Get
        Set(ByVal Value As Color)
            pBackgroundColor = Value
            If UserChangesActive Then UserDefinedBackgroundColor = True
        End Set
    End Property

#End Region '--- Background ---

#Region "Border Properties"

    ''' <summary>
    ''' The four border colours are independent. DefineBorder writes them through these setters, so
    ''' a call made while UserChangesActive is on marks them as user-defined.
    ''' </summary>
    Public Property BorderColorTop() As Color
        Get
            Return pBorderColorTop
        End Get
        Set(ByVal Value As Color)
            pBorderColorTop = Value
            If UserChangesActive Then UserDefinedBorderColorTop = True
        End Set
    End Property

    Public Property BorderColorBottom() As Color
        Get
            Return pBorderColorBottom
        End Get
        Set(ByVal Value As Color)
            pBorderColorBottom = Value
            If UserChangesActive Then UserDefinedBorderColorBottom = True
        End Set
    End Property

    Public Property BorderColorLead() As Color
        Get
            Return pBorderColorLead
        End Get
        Set(ByVal Value As Color)
            pBorderColorLead = Value
            If UserChangesActive Then UserDefinedBorderColorLead = True
        End Set
    End Property

    Public Property BorderColorTrail() As Color
        Get
            Return pBorderColorTrail
        End Get
        Set(ByVal Value As Color)
            pBorderColorTrail = Value
            If UserChangesActive Then UserDefinedBorderColorTrail = True
        End Set
    End Property

    'Border Styles
    Public Property BorderStyleTop() As RDCellStyle.eBorderStyle
        Get
            ' SetBorder changes only these four style properties and leaves widths and colours as
            ' they were. appendXML and both Serialize formats write the member name, lowercased
            ' only in appendXML.
            Return pBorderStyleTop
        End Get
        Set(ByVal Value As RDCellStyle.eBorderStyle)
            pBorderStyleTop = Value
            If UserChangesActive Then UserDefinedBorderStyleTop = True
        End Set
    End Property

    Public Property BorderStyleBottom() As RDCellStyle.eBorderStyle
        Get
            Return pBorderStyleBottom
        End Get
        Set(ByVal Value As RDCellStyle.eBorderStyle)
            pBorderStyleBottom = Value
            If UserChangesActive Then UserDefinedBorderStyleBottom = True
        End Set
    End Property

    Public Property BorderStyleLead() As RDCellStyle.eBorderStyle
        Get
            Return pBorderStyleLead
        End Get
        Set(ByVal Value As RDCellStyle.eBorderStyle)
            pBorderStyleLead = Value
            If UserChangesActive Then UserDefinedBorderStyleLead = True
        End Set
    End Property

    Public Property BorderStyleTrail() As RDCellStyle.eBorderStyle
        Get
            Return pBorderStyleTrail
        End Get
        Set(ByVal Value As RDCellStyle.eBorderStyle)
            pBorderStyleTrail = Value
            If UserChangesActive Then UserDefinedBorderStyleTrail = True
        End Set
    End Property

    'Border Widths
    Public Property BorderWidthTop() As Int32
        Get
            ' Widths are plain integers with no range check. Description prints them followed by "
            ' px" for every side whose style is not None.
            Return pBorderWidthTop
        End Get
        Set(ByVal Value As Int32)
            pBorderWidthTop = Value
            If UserChangesActive Then UserDefinedBorderWidthTop = True
        End Set
    End Property

    Public Property BorderWidthBottom() As Int32
        Get
            Return pBorderWidthBottom
        End Get
        Set(ByVal Value As Int32)
            pBorderWidthBottom = Value
            If UserChangesActive Then UserDefinedBorderWidthBottom = True
        End Set
    End Property

    Public Property BorderWidthLead() As Int32
        Get
            Return pBorderWidthLead
        End Get
        Set(ByVal Value As Int32)
            pBorderWidthLead = Value
            If UserChangesActive Then UserDefinedBorderWidthLead = True
        End Set
    End Property

    Public Property BorderWidthTrail() As Int32
        Get
            Return pBorderWidthTrail
        End Get
        Set(ByVal Value As Int32)
            pBorderWidthTrail = Value
            If UserChangesActive Then UserDefinedBorderWidthTrail = True
        End Set
    End Property

    'Paddings
    Public Property PaddingTop() As Int32
        Get
            ' Padding values are unchecked integers as well. The constructor starts top and bottom
            ' at 3 and lead and trail at 6.
            Return pPaddingTop
        End Get
        Set(ByVal Value As Int32)
            pPaddingTop = Value
            If UserChangesActive Then UserDefinedPaddingTop = True
        End Set
    End Property

    Public Property PaddingBottom() As Int32
        Get
            Return pPaddingBottom
        End Get
        Set(ByVal Value As Int32)
            pPaddingBottom = Value
            If UserChangesActive Then UserDefinedPaddingBottom = True
        End Set
    End Property

    Public Property PaddingLead() As Int32
        Get
            Return pPaddingLead
        End Get
        Set(ByVal Value As Int32)
            pPaddingLead = Value
            If UserChangesActive Then UserDefinedPaddingLead = True
        End Set
    End Property

    Public Property PaddingTrail() As Int32
        Get
            Return pPaddingTrail
        End Get
        Set(ByVal Value As Int32)
            pPaddingTrail = Value
            If UserChangesActive Then UserDefinedPaddingTrail = True
        End Set
    End Property

#End Region '--- Border ---

    'A Cell styles owner element is used determine whether frame properties can be changed by the GUI
    Public Property OwnerElement() As IRD_Element
        Get
            ' getContextMenu reads this owner: the Outer Borders submenu is built only when an
            ' owner is set, OwnerElementCreatedManually is False, and the owner's CanBorder is
            ' True. Clone does not copy the owner, so a cloned style has none until one is
            ' assigned.
            Return mOwnerElement
        End Get
        Set(ByVal Value As IRD_Element)
            mOwnerElement = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. When True, the context menu omits the border submenu whatever the owner
    ''' element allows.
    ''' </summary>
    Dim mOwnerElementCreatedManually As Boolean = False
    Public Property OwnerElementCreatedManually() As Boolean
        Get
            Return mOwnerElementCreatedManually
        End Get
        Set(ByVal Value As Boolean)
            mOwnerElementCreatedManually = Value
        End Set
    End Property

#Region "ToString"
    ''' <summary>
    ''' Builds a pipe-separated dump of all 20 values in a fixed order, each value preceded by "|",
    ''' so the result starts with a separator and has no trailing one. Colours use Color.ToString,
    ''' enums their member names, and booleans True or False. Name, Guid, the default-style
    ''' reference and the UserDefined flags are not included, so two styles with equal values give
    ''' the same string. A new style with wrapping off begins "|BeginOfLine|Middle|False|Color
    ''' [Empty]|Color [Black]".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim tString As String = ""
        'Alignment
        tString &= "|" & pHorizontalAlign.ToString
        tString &= "|" & pVerticalAlign.ToString
        tString &= "|" & pWrapping.ToString
        tString &= "|" & pBackgroundColor.ToString
        tString &= "|" & pBorderColorTop.ToString
        tString &= "|" & pBorderColorBottom.ToString
        tString &= "|" & pBorderColorLead.ToString
        tString &= "|" & pBorderColorTrail.ToString
        tString &= "|" & pBorderStyleTop.ToString
        tString &= "|" & pBorderStyleBottom.ToString
        tString &= "|" & pBorderStyleLead.ToString
        tString &= "|" & pBorderStyleTrail.ToString
        tString &= "|" & pBorderWidthTop.ToString
        tString &= "|" & pBorderWidthBottom.ToString
        tString &= "|" & pBorderWidthLead.ToString
        tString &= "|" & pBorderWidthTrail.ToString
        tString &= "|" & pPaddingTop.ToString
        tString &= "|" & pPaddingBottom.ToString
        tString &= "|" & pPaddingLead.ToString
        tString &= "|" & pPaddingTrail.ToString
        Return tString
    End Function

#End Region

#End Region '--- Properties ---

#Region "Functions"

    ''' <summary>
    ''' Creates a new unnamed custom style and copies every value and every UserDefined flag from
    ''' this one. The owner element and OwnerElementCreatedManually are not copied.
    ''' </summary>
    Public Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As RDCellStyle
        ' The new style is built as a non-default custom style whatever kind this style is, so a
        ' clone of a default format is never itself a default format.
        Dim tNewFormat As New RDCellStyle(False, RDbFormat.eStyleContext.Custom, "")

        ' This must come before the assignments below. With it on, each setter would raise the
        ' clone's flag, every flag would end up True, and the clone would no longer show which
        ' values the source had marked.
        tNewFormat.UserChangesActive = False

        tNewFormat.HorizontalAlign = Me.pHorizontalAlign
        tNewFormat.VerticalAlign = Me.pVerticalAlign
        tNewFormat.Wrapping = Me.pWrapping

        tNewFormat.BackgroundColor = Me.pBackgroundColor

        tNewFormat.BorderColorTop = Me.pBorderColorTop
        tNewFormat.BorderColorBottom = Me.pBorderColorBottom
        tNewFormat.BorderColorLead = Me.pBorderColorLead
        tNewFormat.BorderColorTrail = Me.pBorderColorTrail

        tNewFormat.BorderStyleTop = Me.pBorderStyleTop
        tNewFormat.BorderStyleBottom = Me.pBorderStyleBottom
        tNewFormat.BorderStyleLead = Me.pBorderStyleLead
        tNewFormat.BorderStyleTrail = Me.pBorderStyleTrail

        tNewFormat.BorderWidthTop = Me.pBorderWidthTop
        tNewFormat.BorderWidthBottom = Me.pBorderWidthBottom
        tNewFormat.BorderWidthLead = Me.pBorderWidthLead
        tNewFormat.BorderWidthTrail = Me.pBorderWidthTrail

        tNewFormat.PaddingTop = Me.pPaddingTop
        tNewFormat.PaddingBottom = Me.pPaddingBottom
        tNewFormat.PaddingLead = Me.pPaddingLead
        tNewFormat.PaddingTrail = Me.pPaddingTrail

        ' The flags are copied after the values, so the clone reports exactly the same
        ' user-defined set as the source.
        tNewFormat.UserDefinedHorizontalAlign = Me.UserDefinedHorizontalAlign
        tNewFormat.UserDefinedVerticalAlign = Me.UserDefinedVerticalAlign
        tNewFormat.UserDefinedWrapping = Me.UserDefinedWrapping
        tNewFormat.UserDefinedBackgroundColor = Me.UserDefinedBackgroundColor
        tNewFormat.UserDefinedBorderColorTop = Me.UserDefinedBorderColorTop
        tNewFormat.UserDefinedBorderColorBottom = Me.UserDefinedBorderColorBottom
        tNewFormat.UserDefinedBorderColorLead = Me.UserDefinedBorderColorLead
        tNewFormat.UserDefinedBorderColorTrail = Me.UserDefinedBorderColorTrail
        tNewFormat.UserDefinedBorderStyleTop = Me.UserDefinedBorderStyleTop
        tNewFormat.UserDefinedBorderStyleBottom = Me.UserDefinedBorderStyleBottom
        tNewFormat.UserDefinedBorderStyleLead = Me.UserDefinedBorderStyleLead
        tNewFormat.UserDefinedBorderStyleTrail = Me.UserDefinedBorderStyleTrail
        tNewFormat.UserDefinedBorderWidthTop = Me.UserDefinedBorderWidthTop
        tNewFormat.UserDefinedBorderWidthBottom = Me.UserDefinedBorderWidthBottom
        tNewFormat.UserDefinedBorderWidthLead = Me.UserDefinedBorderWidthLead
        tNewFormat.UserDefinedBorderWidthTrail = Me.UserDefinedBorderWidthTrail
        tNewFormat.UserDefinedPaddingTop = Me.UserDefinedPaddingTop
        tNewFormat.UserDefinedPaddingBottom = Me.UserDefinedPaddingBottom
        tNewFormat.UserDefinedPaddingLead = Me.UserDefinedPaddingLead
        tNewFormat.UserDefinedPaddingTrail = Me.UserDefinedPaddingTrail

        ' The copy is left nameless whatever this style is called; cloning a named default style
        ' therefore gives an anonymous custom style.
        tNewFormat.Name = ""

        'Inheritance
        If Me.isDefaultFormat = True Then
            ' A clone of a default format inherits from the original through its Guid. A clone of
            ' a custom style shares the original's reference instead, and gets none if the
            ' original has none. Example: cloning the default style with Guid G gives DefaultStyle
            ' = G, and cloning a custom style whose DefaultStyle is G gives G again.
            tNewFormat.DefaultStyle = Me.Guid
        Else
            If Me.DefaultStyle <> String.Empty Then tNewFormat.DefaultStyle = Me.DefaultStyle
        End If

        ' Restored last, so that later changes made to the clone through its setters are tracked
        ' again.
        tNewFormat.UserChangesActive = True
        Return tNewFormat
    End Function


    ''' <summary>
    ''' Lowers all 20 UserDefined flags without touching any value. Afterwards no property counts as
    ''' user-set until its setter runs again with UserChangesActive on. UserChangesActive itself is
    ''' left unchanged.
    ''' </summary>
    Public Sub ClearUserChanges()
        UserDefinedHorizontalAlign = False
        UserDefinedVerticalAlign = False
        UserDefinedWrapping = False

        UserDefinedBackgroundColor = False

        UserDefinedBorderColorTop = False
        UserDefinedBorderColorBottom = False
        UserDefinedBorderColorLead = False
        UserDefinedBorderColorTrail = False

        UserDefinedBorderStyleTop = False
        UserDefinedBorderStyleBottom = False
        UserDefinedBorderStyleLead = False
        UserDefinedBorderStyleTrail = False

        UserDefinedBorderWidthTop = False
        UserDefinedBorderWidthBottom = False
        UserDefinedBorderWidthLead = False
        UserDefinedBorderWidthTrail = False

        UserDefinedPaddingTop = False
        UserDefinedPaddingBottom = False
        UserDefinedPaddingLead = False
        UserDefinedPaddingTrail = False
    End Sub

    ''' <summary>
    ''' gets a short textual reresentation of this object. Derived classes should overwrite this property.
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            ' Builds a compact summary such as "HA=C VA=T WR BR=TL". It gives a code for each
            ' alignment, adds " WR" only when wrapping is on, and adds " BR=" followed by the
            ' sides whose style is Solid, in the order top, bottom, lead (L), trail (R). Dashed
            ' and dotted sides are left out, and when no side is Solid the BR part is dropped
            ' entirely.
            Dim tText As String = ""
            Dim tBorder As String

            tText &= "HA="
            Select Case HorizontalAlign
                Case RDCellStyle.eHAlignVal.BeginOfLine
                    tText &= "BoL"
                Case RDCellStyle.eHAlignVal.Center
                    tText &= "C"
                Case RDCellStyle.eHAlignVal.EndOfLine
                    tText &= "EoL"
                Case RDCellStyle.eHAlignVal.Left
                    tText &= "L"
                Case RDCellStyle.eHAlignVal.Right
                    tText &= "R"
                Case Else
                    ' Reached only for a number that is not a named member, which is possible
                    ' because an enum field can hold any integer. The debug failure leaves the
                    ' code empty, so the text reads for example "HA= VA=M".
                    Log.Debug.Fail("Align?", "")
            End Select

            tText &= " VA="
            Select Case VerticalAlign
                Case RDCellStyle.eVAlignVal.Bottom
                    tText &= "B"
                Case RDCellStyle.eVAlignVal.Middle
                    tText &= "M"
                Case RDCellStyle.eVAlignVal.Top
                    tText &= "T"
                Case Else
                    Log.Debug.Fail("Align?", "")
            End Select

            If Wrapping = True Then tText &= " WR"

            ' Example: with only bottom and trail Solid, tBorder becomes "BR" and is appended as "
            ' BR=BR".
            tBorder = ""
            If Me.BorderStyleTop = RDCellStyle.eBorderStyle.Solid Then tBorder &= "T"
            If Me.BorderStyleBottom = RDCellStyle.eBorderStyle.Solid Then tBorder &= "B"
            If Me.BorderStyleLead = RDCellStyle.eBorderStyle.Solid Then tBorder &= "L"
            If Me.BorderStyleTrail = RDCellStyle.eBorderStyle.Solid Then tBorder &= "R"
            If tBorder.Length > 0 Then tText &= " BR=" & tBorder

            Return tText
        End Get
    End Property

    ''' <summary>
    ''' gets a detailed description of this object. Derived classes should overwrite this property.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            ' Builds a readable text of the form "Cell: [background part, ]Horizontal Alignment:
            ' ..., Vertical Alignment: ..., Word wrapping: on/off[, Borders: ...]". Unlike Text,
            ' it describes every side whose style is not None, giving that side's style name,
            ' width and colour name.
            Dim tDescription As String = ""
            Dim tDescriptionBorder As String
            Dim tBorderWidth As Int32
            Dim tBorderColor As System.Drawing.Color

            ' Every label comes from RDCommon.GetTextFromBW with a numeric key and an English
            ' fallback text; the comment at the end of each line gives the English wording.
            tDescription &= RDCommon.GetTextFromBW("018", "Cell") & ": " ' "Cell: "

            'Background
            tBorderColor = BackgroundColor
            ' tBorderColor is reused here to hold the background colour. An empty Color, which is
            ' the state a new style starts in, suppresses the background part completely.
            If Not tBorderColor.IsEmpty Then
                tDescription &= RDCommon.GetTextFromBW("360", "BackgroundColor") & ": " ' Background color: 
                ' The colour text comes from ColorConversion.ColorToHTMLColor and is followed by
                ' ", ", so the horizontal alignment label can follow directly.
                tDescription &= ColorConversion.ColorToHTMLColor(BackgroundColor, False) & ", "
            End If

            'Horizontal Alignment
            tDescription &= RDCommon.GetTextFromBW("364", "Horizontal Alignment") & ": " '"Horizontal Alignment: "
            Select Case HorizontalAlign
                Case RDCellStyle.eHAlignVal.BeginOfLine
                    tDescription &= RDCommon.GetTextFromBW("366", "Begin of Line") ' "Begin of Line"
                Case RDCellStyle.eHAlignVal.Center
                    tDescription &= RDCommon.GetTextFromBW("337", "Center") ' "Center"
                Case RDCellStyle.eHAlignVal.EndOfLine
                    tDescription &= RDCommon.GetTextFromBW("367", "End of Line") ' "End of Line"
                Case RDCellStyle.eHAlignVal.Left
                    tDescription &= RDCommon.GetTextFromBW("447", "Left") ' "Left"
                Case RDCellStyle.eHAlignVal.Right
                    tDescription &= RDCommon.GetTextFromBW("448", "Right") ' "Right"
                Case Else
                    Log.Debug.Fail("Align?", "")
            End Select

            'Vertical Alignment
            tDescription &= ", " & RDCommon.GetTextFromBW("365", ", Vertical Alignment") & ": " ' ", Vertical Alignment: "
            Select Case VerticalAlign
                Case RDCellStyle.eVAlignVal.Bottom
                    tDescription &= RDCommon.GetTextFromBW("450", "Bottom") ' "Bottom"
                Case RDCellStyle.eVAlignVal.Middle
                    tDescription &= RDCommon.GetTextFromBW("340", "Middle") '"Middle"
                Case RDCellStyle.eVAlignVal.Top
                    tDescription &= RDCommon.GetTextFromBW("449", "Top") ' "Top"
                Case Else
                    Log.Debug.Fail("Align?", "")
            End Select

            'Wrapping Marker
            tDescription &= ", " & RDCommon.GetTextFromBW("368", "Word Wrapping") & ": " ' ", Word wrapping: "
            ' Wrapping is always reported here, as on or off, whereas Text mentions it only when
            ' it is on.
            If Wrapping = True Then
                tDescription &= RDCommon.GetTextFromBW("371", "on") '"on"
            Else
                tDescription &= RDCommon.GetTextFromBW("372", "off") ' "off"
            End If

            'Borders
            tDescriptionBorder = ""
            'Top
            If BorderStyleTop <> RDCellStyle.eBorderStyle.None Then
                ' Each side adds "Label (Style, N px, ColorName)"; with the English texts, a solid
                ' black top border of width 1 reads "Top (Solid, 1 px, Black)". Later sides add ",
                ' " first only when something is already listed, so the list never starts with a
                ' separator.
                tBorderWidth = BorderWidthTop
                tBorderColor = BorderColorTop
                tDescriptionBorder &= RDCommon.GetTextFromBW("449", "Top") & " (" & BorderStyleTop.ToString & ", " & tBorderWidth.ToString & " px, " & tBorderColor.Name & ")" ' "Top"
            End If

            'Bottom
            If BorderStyleBottom <> RDCellStyle.eBorderStyle.None Then
                If tDescriptionBorder.Length > 0 Then tDescriptionBorder &= ", "
                tBorderWidth = BorderWidthBottom
                tBorderColor = BorderColorBottom
                tDescriptionBorder &= RDCommon.GetTextFromBW("450", "Bottom") & " (" & BorderStyleBottom.ToString & ", " & tBorderWidth.ToString & " px, " & tBorderColor.Name & ")" ' "Bottom"
            End If

            'Left
            If BorderStyleLead <> RDCellStyle.eBorderStyle.None Then
                If tDescriptionBorder.Length > 0 Then tDescriptionBorder &= ", "
                tBorderWidth = BorderWidthLead
                tBorderColor = BorderColorLead
                tDescriptionBorder &= RDCommon.GetTextFromBW("447", "Left") & " (" & BorderStyleLead.ToString & ", " & tBorderWidth.ToString & " px, " & tBorderColor.Name & ")" ' "Left"
            End If

            'Right
            If BorderStyleTrail <> RDCellStyle.eBorderStyle.None Then
                If tDescriptionBorder.Length > 0 Then tDescriptionBorder &= ", "
                tBorderWidth = BorderWidthTrail
                tBorderColor = BorderColorTrail
                tDescriptionBorder &= RDCommon.GetTextFromBW("448", "Right") & " (" & BorderStyleTrail.ToString & ", " & tBorderWidth.ToString & " px, " & tBorderColor.Name & ")" ' "Right"
            End If

            ' The whole borders clause is left out when all four sides are None, which is the
            ' state the constructor sets.
            If tDescriptionBorder.Length > 0 Then tDescription &= ", " & RDCommon.GetTextFromBW("344", "Borders") & ": " & tDescriptionBorder '  ", Borders: "

            Return tDescription
        End Get
    End Property

    ''' <summary>
    ''' Moves the style from one theme to another, treating a value that still equals the old
    ''' theme's value as theme-driven. The background is replaced when there is no old theme or when
    ''' its ToString text matches that of the old theme's back colour. Vertical alignment is
    ''' replaced under the same kind of rule, and horizontal alignment is set only when there is no
    ''' old theme. The UserDefined flags are not consulted.
    ''' </summary>
    Public Overrides Sub SwitchTheme(ByVal iOldStyle As com.sap.bi.et.common.BExSemanticStyle, ByVal iNewStyle As common.BExSemanticStyle)
        ' Switched off for the whole method so the theme-driven assignments below are not recorded
        ' as user-defined, and restored on the last line.
        UserChangesActive = False
        ' The comparison uses ToString text, so a known colour and an ARGB colour with the same
        ' channels ("Color [Black]" versus "Color [A=255, R=0, G=0, B=0]") count as different. A
        ' colour the user chose to be equal to the old theme colour is replaced as well.
        If iOldStyle Is Nothing OrElse Me.BackgroundColor.ToString = iOldStyle.BackColor.SystemColor.ToString Then
            ' iNewStyle is used here and below without a check, so it must not be Nothing, even
            ' when iOldStyle is Nothing.
            BackgroundColor = iNewStyle.BackColor.SystemColor
        End If

        If iOldStyle IsNot Nothing Then
            ' This is only a debug assertion. An old theme with any other vertical alignment
            ' simply leaves IsValueDefault False below, so the current vertical alignment is kept.
            Log.Debug.Assert(iOldStyle.VerticalAlignment = common.BExSemanticStyle.BExVerticalAlignment.BOTTOM Or iOldStyle.VerticalAlignment = common.BExSemanticStyle.BExVerticalAlignment.TOP Or iOldStyle.VerticalAlignment = common.BExSemanticStyle.BExVerticalAlignment.MIDDLE, "No information provided")
        End If

        ' Example: current Bottom, old theme BOTTOM and new theme TOP set IsValueDefault True, and
        ' the style becomes Top. Current Middle with old theme BOTTOM keeps Middle.
        Dim IsValueDefault As Boolean = False
        If iOldStyle Is Nothing Then
            IsValueDefault = True
        Else
            If Me.VerticalAlign = eVAlignVal.Bottom AndAlso iOldStyle.VerticalAlignment = common.BExSemanticStyle.BExVerticalAlignment.BOTTOM Then
                IsValueDefault = True
            ElseIf Me.VerticalAlign = eVAlignVal.Top AndAlso iOldStyle.VerticalAlignment = common.BExSemanticStyle.BExVerticalAlignment.TOP Then
                IsValueDefault = True
            ElseIf Me.VerticalAlign = eVAlignVal.Middle AndAlso iOldStyle.VerticalAlignment = common.BExSemanticStyle.BExVerticalAlignment.MIDDLE Then
                IsValueDefault = True
            End If
        End If

        ' A new-theme value outside BOTTOM, MIDDLE and TOP logs a debug failure and leaves the
        ' vertical alignment unchanged.
        If IsValueDefault Then
            Select Case iNewStyle.VerticalAlignment
                Case common.BExSemanticStyle.BExVerticalAlignment.BOTTOM
                    Me.VerticalAlign = eVAlignVal.Bottom
                Case common.BExSemanticStyle.BExVerticalAlignment.MIDDLE
                    Me.VerticalAlign = eVAlignVal.Middle
                Case common.BExSemanticStyle.BExVerticalAlignment.TOP
                    Me.VerticalAlign = eVAlignVal.Top
                Case Else
                    Log.Debug.Fail("not supported")
            End Select
        End If

        ' Horizontal alignment is applied only on the first theme assignment, when there is no old
        ' theme: LEFT becomes BeginOfLine, CENTER becomes Center, and RIGHT becomes EndOfLine.
        ' Later theme switches never change it.
        If iOldStyle Is Nothing Then
            Select Case iNewStyle.HorizontalAlignment
                Case common.BExSemanticStyle.BExHorizontalAlignment.LEFT
                    Me.HorizontalAlign = eHAlignVal.BeginOfLine
                Case common.BExSemanticStyle.BExHorizontalAlignment.CENTER
                    Me.HorizontalAlign = eHAlignVal.Center
                Case common.BExSemanticStyle.BExHorizontalAlignment.RIGHT
                    Me.HorizontalAlign = eHAlignVal.EndOfLine
                Case Else
                    Log.Debug.Fail("not supported")
            End Select
        End If

        UserChangesActive = True
    End Sub

    ''' <summary>
    ''' Sets the style, width, colour and padding of one side. Each optional flag decides whether
    ''' its value is written at all, so passing False for lUserDefinedBorderColor keeps the current
    ''' colour. Values go through the public setters, so while UserChangesActive is on each written
    ''' value is marked user-defined. Example: All, Solid, width 2, padding 4 with the colour flag
    ''' False gives four solid sides of width 2 with padding 4 and unchanged colours.
    ''' </summary>
    Public Sub DefineBorder(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                            ByVal lStyle As RDCellStyle.eBorderStyle, _
                            ByVal lWidth As Int32, _
                            ByVal lColor As Color, _
                            ByVal lPadding As Int32, _
                            Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                            Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                            Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                            Optional ByVal lUserDefinedPadding As Boolean = True)
        ' Any orientation other than the six handled here only logs a debug failure and changes
        ' nothing.
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Top
                If lUserDefinedBorderStyle = True Then Me.BorderStyleTop = lStyle
                If lUserDefinedBorderWidth = True Then Me.BorderWidthTop = lWidth
                If lUserDefinedBorderColor = True Then Me.BorderColorTop = lColor
                If lUserDefinedPadding = True Then Me.PaddingTop = lPadding
            Case RDReportCommon.eBorderOrientation.Bottom
                If lUserDefinedBorderStyle = True Then Me.BorderStyleBottom = lStyle
                If lUserDefinedBorderWidth = True Then Me.BorderWidthBottom = lWidth
                If lUserDefinedBorderColor = True Then Me.BorderColorBottom = lColor
                If lUserDefinedPadding = True Then Me.PaddingBottom = lPadding
            Case RDReportCommon.eBorderOrientation.Left
                If lUserDefinedBorderStyle = True Then Me.BorderStyleLead = lStyle
                If lUserDefinedBorderWidth = True Then Me.BorderWidthLead = lWidth
                If lUserDefinedBorderColor = True Then Me.BorderColorLead = lColor
                If lUserDefinedPadding = True Then Me.PaddingLead = lPadding
            Case RDReportCommon.eBorderOrientation.Right
                If lUserDefinedBorderStyle = True Then Me.BorderStyleTrail = lStyle
                If lUserDefinedBorderWidth = True Then Me.BorderWidthTrail = lWidth
                If lUserDefinedBorderColor = True Then Me.BorderColorTrail = lColor
                If lUserDefinedPadding = True Then Me.PaddingTrail = lPadding
            Case RDReportCommon.eBorderOrientation.All, RDReportCommon.eBorderOrientation.None
                ' All and None both give the same values to all four sides, in the order top,
                ' bottom, lead, trail; unlike SetBorder, None does not remove borders here. Each
                ' recursive call lands in a single-side branch, so the recursion is one level
                ' deep.
                DefineBorder(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                DefineBorder(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                DefineBorder(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                DefineBorder(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
            Case Else
                Log.Debug.Fail("Case Else", "")
        End Select
    End Sub

    ''' <summary>
    ''' Switches only the style of a side between Solid and None, leaving width, colour and padding
    ''' as they are. With UserChangesActive on, every side it touches is marked user-defined for its
    ''' style.
    ''' </summary>
    Public Sub SetBorder(ByVal iBorderType As RDReportCommon.eBorderOrientation, Optional ByVal iRemove As Boolean = False)
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Top
                If iRemove Then
                    Me.BorderStyleTop = eBorderStyle.None
                Else
                    Me.BorderStyleTop = eBorderStyle.Solid
                End If
            Case RDReportCommon.eBorderOrientation.Bottom
                If iRemove Then
                    Me.BorderStyleBottom = eBorderStyle.None
                Else
                    Me.BorderStyleBottom = eBorderStyle.Solid
                End If
            Case RDReportCommon.eBorderOrientation.Left
                If iRemove Then
                    Me.BorderStyleLead = eBorderStyle.None
                Else
                    Me.BorderStyleLead = eBorderStyle.Solid
                End If
            Case RDReportCommon.eBorderOrientation.Right
                If iRemove Then
                    Me.BorderStyleTrail = eBorderStyle.None
                Else
                    Me.BorderStyleTrail = eBorderStyle.Solid
                End If
            Case RDReportCommon.eBorderOrientation.All
                ' All repeats the call once per side with the same iRemove, so SetBorder(All)
                ' turns all four sides Solid and SetBorder(All, True) clears them.
                SetBorder(RDReportCommon.eBorderOrientation.Top, iRemove)
                SetBorder(RDReportCommon.eBorderOrientation.Bottom, iRemove)
                SetBorder(RDReportCommon.eBorderOrientation.Left, iRemove)
                SetBorder(RDReportCommon.eBorderOrientation.Right, iRemove)
            Case RDReportCommon.eBorderOrientation.None
                ' None becomes All with iRemove forced to True, so SetBorder(None) and
                ' SetBorder(None, False) both clear every side.
                SetBorder(RDReportCommon.eBorderOrientation.All, True)
            Case Else
                ' Unhandled orientations log a trace failure here, whereas DefineBorder logs a
                ' debug failure for the same case.
                Log.Trace.Fail("else?")
        End Select
    End Sub

#Region "XML Serialisation"

    ''' <summary>
    ''' Adds a "cellstyle" element to iXMLParent and fills it. Without iStyleRef it writes the name
    ''' and the property elements. With iStyleRef, a default format is written only as a "ref"
    ''' attribute carrying its name, while a custom style gets its property elements but no name.
    ''' Elements come from RDReportCommon.RIXMLDocument, so iXMLParent must belong to that document,
    ''' because XmlNode.AppendChild throws for a node created by a different document.
    ''' </summary>
    Public Sub appendXML(ByVal iXMLParent As System.Xml.XmlElement, Optional ByVal iStyleRef As Boolean = False)
        Dim tXML As System.Xml.XmlDocument = RDReportCommon.RIXMLDocument
        Dim tCustElement As System.Xml.XmlElement

        tCustElement = tXML.CreateElement("cellstyle")
        iXMLParent.AppendChild(tCustElement)
        If iStyleRef = False Then
            ' This is the only path that writes a name attribute. On the iStyleRef path a custom
            ' style's element carries no name at all.
            tCustElement.SetAttribute("name", Me.Name)
            appendPropXml(tCustElement)
        Else
            If isDefaultFormat = True Then
                ' A default format written as a reference holds no values of its own, only the
                ' default style's name.
                tCustElement.SetAttribute("ref", Me.Name)
            Else
                appendPropXml(tCustElement)
            End If
        End If
        tXML = Nothing
    End Sub

    ''' <summary>
    ''' Writes the 20 values as child elements named after each property in lower case, each with a
    ''' "value" attribute. For a custom style with a resolvable DefaultStyle, it writes a "ref"
    ''' attribute and only the children whose value differs from the reference; otherwise it writes
    ''' every child. Colours use ColorToHTMLColor with True, and enums and booleans their lowercased
    ''' text, so a dashed top border becomes a borderstyletop element with value dashed.
    ''' </summary>
    Private Sub appendPropXml(ByVal iXMLParent As System.Xml.XmlElement)
        Dim tFormatRef As RDCellStyle
        If isDefaultFormat = False Then
            If Me.DefaultStyle <> String.Empty Then
                ' The reference is looked up in RDReportCommon.RDFormats by the DefaultStyle key
                ' and converted by cRDCellStyle. A Nothing result only logs a debug failure and
                ' then leads to the full write below.
                tFormatRef = RDReportCommon.cRDCellStyle(RDReportCommon.RDFormats.Item(Me.DefaultStyle))
                If tFormatRef Is Nothing Then Log.Debug.Fail("", "default is nothing")
            Else
                tFormatRef = Nothing
            End If
        Else
            tFormatRef = Nothing
        End If

        Dim tXML As System.Xml.XmlDocument = RDReportCommon.RIXMLDocument
        Dim tElement As System.Xml.XmlElement
        Dim tValueElement As System.Xml.XmlElement
        ' The reference is named by its Name, even though the lookup above used DefaultStyle as
        ' the key, which Clone fills with a Guid.
        If isDefaultFormat = False AndAlso Not tFormatRef Is Nothing Then
            iXMLParent.SetAttribute("ref", tFormatRef.Name)
        End If

        ' tFormatRef is assigned only for non-default styles, so every isDefaultFormat = False
        ' check inside this branch holds. Example: a custom style that differs from its reference
        ' only in PaddingLead (10 against 6) gets the ref attribute and a single paddinglead
        ' element with value 10.
        If Not tFormatRef Is Nothing Then
            If isDefaultFormat = False Then
                ' Colour differences use Color.Equals, so two colours built differently, such as a
                ' known colour and an ARGB value with the same channels, count as different and
                ' are written.
                If Me.BackgroundColor.Equals(tFormatRef.BackgroundColor) = False Then
                    tElement = tXML.CreateElement("backgroundcolor")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BackgroundColor, True))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderColorTop.Equals(tFormatRef.BorderColorTop) = False Then
                    tElement = tXML.CreateElement("bordercolortop")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorTop, True))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderColorBottom.Equals(tFormatRef.BorderColorBottom) = False Then
                    tElement = tXML.CreateElement("bordercolorbottom")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorBottom, True))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderColorLead.Equals(tFormatRef.BorderColorLead) = False Then
                    tElement = tXML.CreateElement("bordercolorlead")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorLead, True))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderColorTrail.Equals(tFormatRef.BorderColorTrail) = False Then
                    tElement = tXML.CreateElement("bordercolortrail")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorTrail, True))
                End If
            End If

            If isDefaultFormat = False Then
                ' For enum fields, Equals on the boxed values compares the underlying numbers. The
                ' written value is the lowercased member name, for example "dotted".
                If Me.BorderStyleTop.Equals(tFormatRef.BorderStyleTop) = False Then
                    tElement = tXML.CreateElement("borderstyletop")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", (Me.BorderStyleTop.ToString.ToLower()))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderStyleBottom.Equals(tFormatRef.BorderStyleBottom) = False Then
                    tElement = tXML.CreateElement("borderstylebottom")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", (Me.BorderStyleBottom.ToString.ToLower()))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderStyleLead.Equals(tFormatRef.BorderStyleLead) = False Then
                    tElement = tXML.CreateElement("borderstylelead")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", (Me.BorderStyleLead.ToString.ToLower()))
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderStyleTrail.Equals(tFormatRef.BorderStyleTrail) = False Then
                    tElement = tXML.CreateElement("borderstyletrail")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", (Me.BorderStyleTrail.ToString.ToLower()))

                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderWidthTop.Equals(tFormatRef.BorderWidthTop) = False Then
                    tElement = tXML.CreateElement("borderwidthtop")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.BorderWidthTop.ToString())
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderWidthBottom.Equals(tFormatRef.BorderWidthBottom) = False Then
                    tElement = tXML.CreateElement("borderwidthbottom")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.BorderWidthBottom.ToString())
                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderWidthLead.Equals(tFormatRef.BorderWidthLead) = False Then
                    tElement = tXML.CreateElement("borderwidthlead")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.BorderWidthLead.ToString())

                End If
            End If

            If isDefaultFormat = False Then
                If Me.BorderWidthTrail.Equals(tFormatRef.BorderWidthTrail) = False Then
                    tElement = tXML.CreateElement("borderwidthtrail")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.BorderWidthTrail.ToString())

                End If
            End If

            If isDefaultFormat = False Then
                If Me.PaddingTop.Equals(tFormatRef.PaddingTop) = False Then
                    tElement = tXML.CreateElement("paddingtop")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.PaddingTop.ToString)
                End If
            End If

            If isDefaultFormat = False Then
                If Me.PaddingBottom.Equals(tFormatRef.PaddingBottom) = False Then
                    tElement = tXML.CreateElement("paddingbottom")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.PaddingBottom.ToString)
                End If
            End If

            If isDefaultFormat = False Then
                If Me.PaddingLead.Equals(tFormatRef.PaddingLead) = False Then
                    tElement = tXML.CreateElement("paddinglead")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.PaddingLead.ToString)
                End If
            End If

            If isDefaultFormat = False Then
                If Me.PaddingTrail.Equals(tFormatRef.PaddingTrail) = False Then
                    tElement = tXML.CreateElement("paddingtrail")
                    iXMLParent.AppendChild(tElement)
                    tElement.SetAttribute("value", Me.PaddingTrail.ToString)
                End If
            End If

            'Property Group: Alignment
            If isDefaultFormat = False Then
                ' In both branches, alignment and wrapping are written last, after the paddings.
                If Me.HorizontalAlign.Equals(tFormatRef.HorizontalAlign) = False Then
                    tValueElement = tXML.CreateElement("horizontalalign")
                    iXMLParent.AppendChild(tValueElement)
                    tValueElement.SetAttribute("value", Me.HorizontalAlign.ToString.ToLower)
                End If
            End If

            If isDefaultFormat = False Then
                If Me.VerticalAlign.Equals(tFormatRef.VerticalAlign) = False Then
                    tValueElement = tXML.CreateElement("verticalalign")
                    iXMLParent.AppendChild(tValueElement)
                    tValueElement.SetAttribute("value", Me.VerticalAlign.ToString.ToLower)
                End If
            End If

            If isDefaultFormat = False Then
                If Me.Wrapping.Equals(tFormatRef.Wrapping) = False Then
                    tValueElement = tXML.CreateElement("wrapping")
                    iXMLParent.AppendChild(tValueElement)
                    tValueElement.SetAttribute("value", Me.Wrapping.ToString.ToLower)
                End If
            End If

        Else
            ' No format reference available. Subnodes that won't be appended at least once must be defined
            tElement = tXML.CreateElement("backgroundcolor")
            ' With no reference, every property element is written, in the same order as the
            ' differential branch, so the element carries all values itself.
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BackgroundColor, True))

            tElement = tXML.CreateElement("bordercolortop")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorTop, True))

            tElement = tXML.CreateElement("bordercolorbottom")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorBottom, True))

            tElement = tXML.CreateElement("bordercolorlead")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorLead, True))

            tElement = tXML.CreateElement("bordercolortrail")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", ColorConversion.ColorToHTMLColor(Me.BorderColorTrail, True))

            tElement = tXML.CreateElement("borderstyletop")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", (Me.BorderStyleTop.ToString.ToLower()))

            tElement = tXML.CreateElement("borderstylebottom")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", (Me.BorderStyleBottom.ToString.ToLower()))

            tElement = tXML.CreateElement("borderstylelead")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", (Me.BorderStyleLead.ToString.ToLower()))

            tElement = tXML.CreateElement("borderstyletrail")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", (Me.BorderStyleTrail.ToString.ToLower()))

            tElement = tXML.CreateElement("borderwidthtop")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.BorderWidthTop.ToString())

            tElement = tXML.CreateElement("borderwidthbottom")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.BorderWidthBottom.ToString())

            tElement = tXML.CreateElement("borderwidthlead")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.BorderWidthLead.ToString())

            tElement = tXML.CreateElement("borderwidthtrail")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.BorderWidthTrail.ToString())

            tElement = tXML.CreateElement("paddingtop")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.PaddingTop.ToString)

            tElement = tXML.CreateElement("paddingbottom")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.PaddingBottom.ToString)

            tElement = tXML.CreateElement("paddinglead")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.PaddingLead.ToString)

            tElement = tXML.CreateElement("paddingtrail")
            iXMLParent.AppendChild(tElement)
            tElement.SetAttribute("value", Me.PaddingTrail.ToString)

            ' Property Group: Alignment
            tValueElement = tXML.CreateElement("horizontalalign")
            iXMLParent.AppendChild(tValueElement)
            tValueElement.SetAttribute("value", Me.HorizontalAlign.ToString.ToLower)

            tValueElement = tXML.CreateElement("verticalalign")
            iXMLParent.AppendChild(tValueElement)
            tValueElement.SetAttribute("value", Me.VerticalAlign.ToString.ToLower)

            tValueElement = tXML.CreateElement("wrapping")
            iXMLParent.AppendChild(tValueElement)
            tValueElement.SetAttribute("value", Me.Wrapping.ToString.ToLower)

        End If
        tXML = Nothing
    End Sub

#End Region '--- XMLSerialisation ---

#End Region '--- Functions ---

#Region "Methods"

    ''' <summary>
    ''' Compares only the 20 styled values. Name, Guid, DefaultStyle, context, owner and UserDefined
    ''' flags are ignored, so a clone compares equal to its source. Returns False for Nothing and
    ''' for any object that is not an RDCellStyle. Every check runs even after a mismatch, and the
    ''' result stays False once any value differs.
    ''' </summary>
    Public Overloads Function Equals(ByVal iObject As Object) As Boolean
        If iObject Is Nothing Then Return False
        Dim retBool As Boolean
        If TypeOf iObject Is RDCellStyle Then
            retBool = True
            Dim aCellFrame As RDCellStyle
            aCellFrame = CType(iObject, RDCellStyle)
            If Me.pHorizontalAlign <> aCellFrame.HorizontalAlign Then retBool = False
            If Me.pVerticalAlign <> aCellFrame.VerticalAlign Then retBool = False
            If Me.pWrapping <> aCellFrame.Wrapping Then retBool = False
            ' Background colours count as equal when their Name strings match; that string is the
            ' colour name for a known colour and hexadecimal text for an ARGB colour. Border
            ' colours use Color.Equals instead.
            If Me.pBackgroundColor.Name.Equals(aCellFrame.BackgroundColor.Name) = False Then retBool = False

            If Me.pBorderColorTop.Equals(aCellFrame.BorderColorTop) = False Then retBool = False
            If Me.pBorderColorBottom.Equals(aCellFrame.BorderColorBottom) = False Then retBool = False
            If Me.pBorderColorLead.Equals(aCellFrame.BorderColorLead) = False Then retBool = False
            If Me.pBorderColorTrail.Equals(aCellFrame.BorderColorTrail) = False Then retBool = False

            If Me.pBorderStyleTop <> aCellFrame.BorderStyleTop Then retBool = False
            If Me.pBorderStyleBottom <> aCellFrame.BorderStyleBottom Then retBool = False
            If Me.pBorderStyleLead <> aCellFrame.BorderStyleLead Then retBool = False
            If Me.pBorderStyleTrail <> aCellFrame.BorderStyleTrail Then retBool = False

            If Me.pBorderWidthTop <> aCellFrame.BorderWidthTop Then retBool = False
            If Me.pBorderWidthBottom <> aCellFrame.BorderWidthBottom Then retBool = False
            If Me.pBorderWidthLead <> aCellFrame.BorderWidthLead Then retBool = False
            If Me.pBorderWidthTrail <> aCellFrame.BorderWidthTrail Then retBool = False

            If Me.pPaddingTop <> aCellFrame.PaddingTop Then retBool = False
            If Me.pPaddingBottom <> aCellFrame.PaddingBottom Then retBool = False
            If Me.pPaddingLead <> aCellFrame.PaddingLead Then retBool = False
            If Me.pPaddingTrail <> aCellFrame.PaddingTrail Then retBool = False

            Return retBool
        End If
        Return False
    End Function

#End Region '--- Methods ---

#Region "Serialization"

    ''' <summary>
    ''' Chooses the layout from the global RDReportCommon.Version: 26 or higher gives the compact
    ''' attribute form, and anything lower gives one element per value. Deserialize makes the same
    ''' choice from the same global, so data must be read under the version it was written with.
    ''' </summary>
    Public Overloads Overrides Function Serialize() As System.Xml.XmlElement
        If RDReportCommon.Version >= 26 Then
            Return SerializeShortNotation()
        Else
            Return SerializeFullTags()
        End If
    End Function

    ''' <summary>
    ''' Writes a CellStyle element with a Guid child and abbreviated attributes: hAl, vAl and wr,
    ''' bgc, then bc, bs and bw followed by t, b, l or r for top, bottom, lead and trail, and pt,
    ''' pb, pl and pr for padding. The UserDefined flags are never written in this form, which is
    ''' why DeserializeShortNotation sets them all.
    ''' </summary>
    Private Function SerializeShortNotation() As System.Xml.XmlElement
        Dim retElem As System.Xml.XmlElement
        Dim tDefStyleElem As RDCellStyle
        retElem = RDReportCommon.CreateXmlNode("CellStyle", "")

        ' Guid is a child element rather than an attribute. It is written unconditionally, and the
        ' reader requires it.
        retElem.AppendChild(RDReportCommon.CreateXmlNode("Guid", Me.Guid))

        If Me.Name <> String.Empty Then
            retElem.SetAttribute("name", Me.Name)
        End If
        ' isDef is left out for custom styles instead of being written as False; the reader treats
        ' a missing isDef the same way as a value other than "True".
        If isDefaultFormat = True Then
            retElem.SetAttribute("isDef", isDefaultFormat.ToString)
        End If

        tDefStyleElem = Nothing
        ' The reference is used only when its key is present in RDFormats. A failure in
        ' cRDCellStyle is logged, and the style is then written in full as if it had no reference.
        If Me.DefaultStyle <> String.Empty AndAlso RDReportCommon.RDFormats.ContainsKey(Me.DefaultStyle) Then
            Try
                tDefStyleElem = RDReportCommon.cRDCellStyle(RDReportCommon.RDFormats.Item(Me.DefaultStyle))
            Catch tex As Exception
                Log.Trace.Exception(tex, "Inconsistency in Cell Styles")
            End Try
        End If

        ' With a reference, DefSt records its key, and an attribute is written only where this
        ' style differs from the reference; the reader copies every missing attribute back from
        ' that same reference. A default format writes no value attributes in this branch.
        If Not tDefStyleElem Is Nothing Then
            If Me.DefaultStyle <> String.Empty Then retElem.AppendChild(RDReportCommon.CreateXmlNode("DefSt", Me.DefaultStyle))
            If isDefaultFormat = False Then
                If Me.HorizontalAlign <> tDefStyleElem.HorizontalAlign Then
                    ' Example: HorizontalAlign Center against a reference at BeginOfLine writes
                    ' hAl="Center". Matching values write nothing and are later filled in from the
                    ' reference.
                    retElem.SetAttribute("hAl", Me.pHorizontalAlign.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.VerticalAlign <> tDefStyleElem.VerticalAlign Then retElem.SetAttribute("vAl", Me.pVerticalAlign.ToString)
            End If
            If isDefaultFormat = False Then
                If Me.BackgroundColor.Equals(tDefStyleElem.BackgroundColor) = False Then
                    ' Colours are written through RDReportCommon.ColorToHTML and read back through
                    ' RDReportCommon.ColorFromHTML, so the two must stay inverse for a round trip;
                    ' the same holds for the full write below.
                    retElem.SetAttribute("bgc", RDReportCommon.ColorToHTML(Me.pBackgroundColor))
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderColorTop.Equals(tDefStyleElem.BorderColorTop) = False Then
                    retElem.SetAttribute("bct", RDReportCommon.ColorToHTML(Me.pBorderColorTop))
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderColorBottom.Equals(tDefStyleElem.BorderColorBottom) = False Then
                    retElem.SetAttribute("bcb", RDReportCommon.ColorToHTML(Me.pBorderColorBottom))
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderColorLead.Equals(tDefStyleElem.BorderColorLead) = False Then
                    retElem.SetAttribute("bcl", RDReportCommon.ColorToHTML(Me.pBorderColorLead))
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderColorTrail.Equals(tDefStyleElem.BorderColorTrail) = False Then
                    retElem.SetAttribute("bcr", RDReportCommon.ColorToHTML(Me.pBorderColorTrail))
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderStyleTop <> tDefStyleElem.BorderStyleTop Then
                    retElem.SetAttribute("bst", Me.pBorderStyleTop.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderStyleBottom <> tDefStyleElem.BorderStyleBottom Then
                    retElem.SetAttribute("bsb", Me.pBorderStyleBottom.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderStyleLead <> tDefStyleElem.BorderStyleLead Then
                    retElem.SetAttribute("bsl", Me.pBorderStyleLead.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderStyleTrail <> tDefStyleElem.BorderStyleTrail Then
                    retElem.SetAttribute("bsr", Me.pBorderStyleTrail.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderWidthTop <> tDefStyleElem.BorderWidthTop Then
                    retElem.SetAttribute("bwt", Me.pBorderWidthTop.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderWidthBottom <> tDefStyleElem.BorderWidthBottom Then
                    retElem.SetAttribute("bwb", Me.pBorderWidthBottom.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderWidthLead <> tDefStyleElem.BorderWidthLead Then
                    retElem.SetAttribute("bwl", Me.pBorderWidthLead.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.BorderWidthTrail <> tDefStyleElem.BorderWidthTrail Then
                    retElem.SetAttribute("bwr", Me.pBorderWidthTrail.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.PaddingTop <> tDefStyleElem.PaddingTop Then
                    retElem.SetAttribute("pt", Me.pPaddingTop.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.PaddingBottom <> tDefStyleElem.PaddingBottom Then
                    retElem.SetAttribute("pb", Me.pPaddingBottom.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.PaddingLead <> tDefStyleElem.PaddingLead Then
                    retElem.SetAttribute("pl", Me.pPaddingLead.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.PaddingTrail <> tDefStyleElem.PaddingTrail Then
                    retElem.SetAttribute("pr", Me.pPaddingTrail.ToString)
                End If
            End If
            If isDefaultFormat = False Then
                If Me.Wrapping <> tDefStyleElem.Wrapping Then
                    retElem.SetAttribute("wr", Me.pWrapping.ToString)
                End If
            End If
        Else
            ' Without a usable reference, every value is written, so the element can be read back
            ' on its own.
            retElem.SetAttribute("hAl", Me.pHorizontalAlign.ToString)
            retElem.SetAttribute("vAl", Me.pVerticalAlign.ToString)
            retElem.SetAttribute("bgc", RDReportCommon.ColorToHTML(Me.pBackgroundColor))
            retElem.SetAttribute("bct", RDReportCommon.ColorToHTML(Me.pBorderColorTop))
            retElem.SetAttribute("bcb", RDReportCommon.ColorToHTML(Me.pBorderColorBottom))
            retElem.SetAttribute("bcl", RDReportCommon.ColorToHTML(Me.pBorderColorLead))
            retElem.SetAttribute("bcr", RDReportCommon.ColorToHTML(Me.pBorderColorTrail))
            retElem.SetAttribute("bst", Me.pBorderStyleTop.ToString)
            retElem.SetAttribute("bsb", Me.pBorderStyleBottom.ToString)
            retElem.SetAttribute("bsl", Me.pBorderStyleLead.ToString)
            retElem.SetAttribute("bsr", Me.pBorderStyleTrail.ToString)
            retElem.SetAttribute("bwt", Me.pBorderWidthTop.ToString)
            retElem.SetAttribute("bwb", Me.pBorderWidthBottom.ToString)
            retElem.SetAttribute("bwl", Me.pBorderWidthLead.ToString)
            retElem.SetAttribute("bwr", Me.pBorderWidthTrail.ToString)
            retElem.SetAttribute("pt", Me.pPaddingTop.ToString)
            retElem.SetAttribute("pb", Me.pPaddingBottom.ToString)
            retElem.SetAttribute("pl", Me.pPaddingLead.ToString)
            retElem.SetAttribute("pr", Me.pPaddingTrail.ToString)
            retElem.SetAttribute("wr", Me.pWrapping.ToString)
        End If

        ' Merged formatting has no representation in this notation. The call only logs a trace
        ' failure, and the element is still returned.
        If RDReportCommon.UseMergedFormating Then
            Log.Trace.Fail("not implemented!")
        End If

        Return retElem
    End Function

    ''' <summary>
    ''' Writes one child element for every value, plus DefaultStyle, Name, Guid and IsDefaultFormat,
    ''' so this form does not depend on any reference style. Colours go through
    ''' RDReportCommon.ColorToHTML, and enums and booleans through ToString, which is what
    ''' DeserializeFullTags parses.
    ''' </summary>
    Private Function SerializeFullTags() As System.Xml.XmlElement
        Dim retElem As System.Xml.XmlElement
        retElem = RDReportCommon.CreateXmlNode("CellStyle", "")

        ' DefaultStyle is written even when empty; the reader ignores an empty value and keeps the
        ' reference the style already had.
        retElem.AppendChild(RDReportCommon.CreateXmlNode("DefaultStyle", Me.DefaultStyle))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("Name", Me.Name))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("Guid", Me.Guid))
        ' IsDefaultFormat is written as Boolean.ToString text, True or False, and the reader
        ' compares it against "True".
        retElem.AppendChild(RDReportCommon.CreateXmlNode("IsDefaultFormat", isDefaultFormat.ToString))

        retElem.AppendChild(RDReportCommon.CreateXmlNode("HorizontalAlign", Me.pHorizontalAlign.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("VerticalAlign", Me.pVerticalAlign.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("Wrapping", Me.pWrapping.ToString))

        retElem.AppendChild(RDReportCommon.CreateXmlNode("BackgroundColor", RDReportCommon.ColorToHTML(Me.pBackgroundColor)))

        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderColorTop", RDReportCommon.ColorToHTML(Me.pBorderColorTop)))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderColorBottom", RDReportCommon.ColorToHTML(Me.pBorderColorBottom)))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderColorLead", RDReportCommon.ColorToHTML(Me.pBorderColorLead)))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderColorTrail", RDReportCommon.ColorToHTML(Me.pBorderColorTrail)))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderStyleTop", Me.pBorderStyleTop.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderStyleBottom", Me.pBorderStyleBottom.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderStyleLead", Me.pBorderStyleLead.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderStyleTrail", Me.pBorderStyleTrail.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderWidthTop", Me.pBorderWidthTop.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderWidthBottom", Me.pBorderWidthBottom.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderWidthLead", Me.pBorderWidthLead.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("BorderWidthTrail", Me.pBorderWidthTrail.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("PaddingTop", Me.pPaddingTop.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("PaddingBottom", Me.pPaddingBottom.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("PaddingLead", Me.pPaddingLead.ToString))
        retElem.AppendChild(RDReportCommon.CreateXmlNode("PaddingTrail", Me.pPaddingTrail.ToString))

        If RDReportCommon.UseMergedFormating Then
            ' When merged formatting is on, each value element gets a UD attribute holding its
            ' flag as True or False. SelectSingleNode with a bare name finds the child appended
            ' above, so these lines must stay after the elements are created.
            retElem.SelectSingleNode("HorizontalAlign").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedHorizontalAlign.ToString))
            retElem.SelectSingleNode("VerticalAlign").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedVerticalAlign.ToString))
            retElem.SelectSingleNode("Wrapping").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedWrapping.ToString))

            retElem.SelectSingleNode("BackgroundColor").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBackgroundColor.ToString))

            retElem.SelectSingleNode("BorderColorTop").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderColorTop.ToString))
            retElem.SelectSingleNode("BorderColorBottom").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderColorBottom.ToString))
            retElem.SelectSingleNode("BorderColorLead").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderColorLead.ToString))
            retElem.SelectSingleNode("BorderColorTrail").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderColorTrail.ToString))
            retElem.SelectSingleNode("BorderStyleTop").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderStyleTop.ToString))
            retElem.SelectSingleNode("BorderStyleBottom").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderStyleBottom.ToString))
            retElem.SelectSingleNode("BorderStyleLead").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderStyleLead.ToString))
            retElem.SelectSingleNode("BorderStyleTrail").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderStyleTrail.ToString))
            retElem.SelectSingleNode("BorderWidthTop").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderWidthTop.ToString))
            retElem.SelectSingleNode("BorderWidthBottom").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderWidthBottom.ToString))
            retElem.SelectSingleNode("BorderWidthLead").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderWidthLead.ToString))
            retElem.SelectSingleNode("BorderWidthTrail").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedBorderWidthTrail.ToString))
            retElem.SelectSingleNode("PaddingTop").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedPaddingTop.ToString))
            retElem.SelectSingleNode("PaddingBottom").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedPaddingBottom.ToString))
            retElem.SelectSingleNode("PaddingLead").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedPaddingLead.ToString))
            retElem.SelectSingleNode("PaddingTrail").Attributes.Append(RDReportCommon.CreateXmlAttribute("UD", Me.UserDefinedPaddingTrail.ToString))
        End If


        Return retElem
    End Function

    Public Overloads Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlNode)
        If RDReportCommon.Version >= 26 Then
            DeserializeShortNotation(iNode)
        Else
            DeserializeFullTags(iNode)
        End If
    End Sub

    ''' <summary>
    ''' Reads the compact form written by SerializeShortNotation. UserChangesActive is off while
    ''' loading, and values go straight into the backing fields. A missing attribute is copied from
    ''' the referenced style, which must already be registered in RDReportCommon.RDFormats;
    ''' otherwise the property keeps its current value and a trace failure is logged. At the end
    ''' every UserDefined flag is set to True, because this form carries no flags.
    ''' </summary>
    Private Sub DeserializeShortNotation(ByVal iNode As System.Xml.XmlNode)
        Dim tDefaultStyle As RDCellStyle
        Dim tStr As String

        UserChangesActive = False

        ' The entry under the style's current Guid is removed from the global format list before
        ' the Guid is replaced with the one from the node.
        RDReportCommon.RDFormats.RemoveFormat(Me.Guid)
        ' A missing Guid child makes SelectSingleNode return Nothing, and this line then fails.
        Me.SetGuid(iNode.SelectSingleNode("Guid").InnerText)
        If iNode.Attributes.GetNamedItem("name") IsNot Nothing Then
            Me.SetName(iNode.Attributes.GetNamedItem("name").Value)
        Else
            Me.SetName("")
        End If

        If iNode.Attributes.GetNamedItem("isDef") IsNot Nothing Then
            ' The value must be exactly "True", the text Boolean.ToString produced on writing. The
            ' three recognised default names map to the Head, Detail and Foot contexts, and any
            ' other name only logs a debug failure.
            If iNode.Attributes.GetNamedItem("isDef").Value = "True" Then
                Me.SetDefaultFormat(True)
                Select Case Me.Name
                    Case "DefaultHeadCell"
                        Me.StyleContext = eStyleContext.Head
                    Case "DefaultDetailCell"
                        Me.StyleContext = eStyleContext.Detail
                    Case "DefaultFootCell"
                        Me.StyleContext = eStyleContext.Foot
                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select
            Else
                Me.SetDefaultFormat(False)
                Me.StyleContext = eStyleContext.Custom

                ' DefSt is taken only when it is present and not empty; otherwise DefaultStyle
                ' keeps the value it had before loading.
                If iNode.SelectSingleNode("DefSt") IsNot Nothing AndAlso iNode.SelectSingleNode("DefSt").InnerText <> String.Empty Then
                    Me.DefaultStyle = iNode.SelectSingleNode("DefSt").InnerText
                End If
            End If
        Else
            Me.SetDefaultFormat(False)
            Me.StyleContext = eStyleContext.Custom

            If iNode.SelectSingleNode("DefSt") IsNot Nothing AndAlso iNode.SelectSingleNode("DefSt").InnerText <> String.Empty Then
                Me.DefaultStyle = iNode.SelectSingleNode("DefSt").InnerText
            End If
        End If

        ' establish reference
        tDefaultStyle = Nothing
        ' Resolution happens after DefSt has been read, so the reference is the one named in the
        ' node when present, and otherwise whatever DefaultStyle held before.
        If Me.DefaultStyle <> String.Empty AndAlso RDReportCommon.RDFormats.ContainsKey(Me.DefaultStyle) Then
            Try
                tDefaultStyle = RDReportCommon.cRDCellStyle(RDReportCommon.RDFormats.Item(Me.DefaultStyle))
            Catch tex As Exception
                Log.Trace.Exception(tex, "Inconsistency in Cell Styles")
            End Try
        End If

        If iNode.Attributes.GetNamedItem("hAl") IsNot Nothing Then
            tStr = iNode.Attributes.GetNamedItem("hAl").Value

            ' Enum.Parse without ignoreCase needs the exact member name written by
            ' SerializeShortNotation, such as "Center". An unknown name raises an exception that
            ' is not caught here.
            Me.pHorizontalAlign = CType(System.Enum.Parse(GetType(eHAlignVal), tStr), eHAlignVal)
        Else
            ' Every attribute below follows the same fallback. A missing attribute with a known
            ' reference copies the reference's value; a missing attribute with no reference keeps
            ' the field unchanged and logs "Missing Property".
            If tDefaultStyle IsNot Nothing Then
                Me.pHorizontalAlign = tDefaultStyle.HorizontalAlign
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("vAl") IsNot Nothing Then
            tStr = iNode.Attributes.GetNamedItem("vAl").Value
            Me.pVerticalAlign = CType(System.Enum.Parse(GetType(eVAlignVal), tStr), eVAlignVal)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pVerticalAlign = tDefaultStyle.VerticalAlign
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("wr") IsNot Nothing Then
            ' Any value other than the exact text "True" gives False.
            Me.pWrapping = iNode.Attributes.GetNamedItem("wr").Value = "True"
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pWrapping = tDefaultStyle.Wrapping
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bgc") IsNot Nothing Then
            Me.pBackgroundColor = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("bgc").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBackgroundColor = tDefaultStyle.BackgroundColor
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bct") IsNot Nothing Then
            Me.pBorderColorTop = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("bct").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderColorTop = tDefaultStyle.BorderColorTop
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bcb") IsNot Nothing Then
            Me.pBorderColorBottom = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("bcb").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderColorBottom = tDefaultStyle.BorderColorBottom
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bcl") IsNot Nothing Then
            Me.pBorderColorLead = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("bcl").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderColorLead = tDefaultStyle.BorderColorLead
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bcr") IsNot Nothing Then
            Me.pBorderColorTrail = RDReportCommon.ColorFromHTML(iNode.Attributes.GetNamedItem("bcr").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderColorTrail = tDefaultStyle.BorderColorTrail
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bst") IsNot Nothing Then
            tStr = iNode.Attributes.GetNamedItem("bst").Value
            Me.pBorderStyleTop = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderStyleTop = tDefaultStyle.BorderStyleTop
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bsb") IsNot Nothing Then
            tStr = iNode.Attributes.GetNamedItem("bsb").Value
            Me.pBorderStyleBottom = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderStyleBottom = tDefaultStyle.BorderStyleBottom
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bsl") IsNot Nothing Then
            tStr = iNode.Attributes.GetNamedItem("bsl").Value
            Me.pBorderStyleLead = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderStyleLead = tDefaultStyle.BorderStyleLead
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bsr") IsNot Nothing Then
            tStr = iNode.Attributes.GetNamedItem("bsr").Value
            Me.pBorderStyleTrail = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderStyleTrail = tDefaultStyle.BorderStyleTrail
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bwt") IsNot Nothing Then
            ' CInt converts the attribute text, so "2" gives 2, while non-numeric text raises an
            ' exception that is not caught here.
            Me.pBorderWidthTop = CInt(iNode.Attributes.GetNamedItem("bwt").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderWidthTop = tDefaultStyle.BorderWidthTop
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bwb") IsNot Nothing Then
            Me.pBorderWidthBottom = CInt(iNode.Attributes.GetNamedItem("bwb").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderWidthBottom = tDefaultStyle.BorderWidthBottom
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bwl") IsNot Nothing Then
            Me.pBorderWidthLead = CInt(iNode.Attributes.GetNamedItem("bwl").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderWidthLead = tDefaultStyle.BorderWidthLead
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("bwr") IsNot Nothing Then
            Me.pBorderWidthTrail = CInt(iNode.Attributes.GetNamedItem("bwr").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pBorderWidthTrail = tDefaultStyle.BorderWidthTrail
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("pt") IsNot Nothing Then
            Me.pPaddingTop = CInt(iNode.Attributes.GetNamedItem("pt").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pPaddingTop = tDefaultStyle.PaddingTop
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("pb") IsNot Nothing Then
            Me.pPaddingBottom = CInt(iNode.Attributes.GetNamedItem("pb").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pPaddingBottom = tDefaultStyle.PaddingBottom
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("pl") IsNot Nothing Then
            Me.pPaddingLead = CInt(iNode.Attributes.GetNamedItem("pl").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pPaddingLead = tDefaultStyle.PaddingLead
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        If iNode.Attributes.GetNamedItem("pr") IsNot Nothing Then
            Me.pPaddingTrail = CInt(iNode.Attributes.GetNamedItem("pr").Value)
        Else
            If tDefaultStyle IsNot Nothing Then
                Me.pPaddingTrail = tDefaultStyle.PaddingTrail
            Else
                Log.Trace.Fail("Missing Property")
            End If
        End If

        ' Every flag is set to True, whether its value came from an attribute or from the
        ' reference.
        Me.UserDefinedHorizontalAlign = True
        Me.UserDefinedVerticalAlign = True
        Me.UserDefinedWrapping = True
        Me.UserDefinedBackgroundColor = True
        Me.UserDefinedBorderColorTop = True
        Me.UserDefinedBorderColorBottom = True
        Me.UserDefinedBorderColorLead = True
        Me.UserDefinedBorderColorTrail = True
        Me.UserDefinedBorderStyleTop = True
        Me.UserDefinedBorderStyleBottom = True
        Me.UserDefinedBorderStyleLead = True
        Me.UserDefinedBorderStyleTrail = True
        Me.UserDefinedBorderWidthTop = True
        Me.UserDefinedBorderWidthBottom = True
        Me.UserDefinedBorderWidthLead = True
        Me.UserDefinedBorderWidthTrail = True
        Me.UserDefinedPaddingTop = True
        Me.UserDefinedPaddingBottom = True
        Me.UserDefinedPaddingLead = True
        Me.UserDefinedPaddingTrail = True

        UserChangesActive = True
    End Sub

    ''' <summary>
    ''' Reads the one-element-per-value form. Name, Guid, IsDefaultFormat and every value element
    ''' are required: SelectSingleNode returns Nothing for a missing one, and the InnerText access
    ''' that follows fails. Only DefaultStyle may be absent or empty. Each UserDefined flag comes
    ''' from its element's UD attribute when present and defaults to True otherwise, so data written
    ''' without merged formatting loads with every flag set.
    ''' </summary>
    Private Sub DeserializeFullTags(ByVal iNode As System.Xml.XmlNode)
        Dim tStr As String

        UserChangesActive = False

        RDReportCommon.RDFormats.RemoveFormat(Me.Guid)
        ' Name is set before Guid here, whereas the short reader sets Guid first; both readers
        ' remove the old Guid's entry from RDFormats before either.
        Me.SetName(iNode.SelectSingleNode("Name").InnerText)
        Me.SetGuid(iNode.SelectSingleNode("Guid").InnerText)

        ' Only the exact text "True" marks a default format. For a default format the name decides
        ' the style context, and the DefaultStyle element is not read.
        If iNode.SelectSingleNode("IsDefaultFormat").InnerText = "True" Then
            Me.SetDefaultFormat(True)
            Select Case Me.Name
                Case "DefaultHeadCell"
                    Me.StyleContext = eStyleContext.Head
                Case "DefaultDetailCell"
                    Me.StyleContext = eStyleContext.Detail
                Case "DefaultFootCell"
                    Me.StyleContext = eStyleContext.Foot
                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select
        Else
            Me.SetDefaultFormat(False)
            ' A non-default style is always put into the Custom context, whatever context it had
            ' before loading.
            Me.StyleContext = eStyleContext.Custom
            If iNode.SelectSingleNode("DefaultStyle") IsNot Nothing AndAlso iNode.SelectSingleNode("DefaultStyle").InnerText <> String.Empty Then
                Me.DefaultStyle = iNode.SelectSingleNode("DefaultStyle").InnerText
            End If
        End If

        ' Enum.Parse is case-sensitive here, so the text must match a member name exactly as
        ' SerializeFullTags wrote it.
        tStr = iNode.SelectSingleNode("HorizontalAlign").InnerText
        Me.pHorizontalAlign = CType(System.Enum.Parse(GetType(eHAlignVal), tStr), eHAlignVal)

        tStr = iNode.SelectSingleNode("VerticalAlign").InnerText
        Me.pVerticalAlign = CType(System.Enum.Parse(GetType(eVAlignVal), tStr), eVAlignVal)

        Me.pWrapping = (iNode.SelectSingleNode("Wrapping").InnerText = "True")

        ' Colour text is converted by RDReportCommon.ColorFromHTML, the counterpart of the
        ' ColorToHTML call used when writing.
        Me.pBackgroundColor = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("BackgroundColor").InnerText)

        Me.pBorderColorTop = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("BorderColorTop").InnerText)
        Me.pBorderColorBottom = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("BorderColorBottom").InnerText)
        Me.pBorderColorLead = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("BorderColorLead").InnerText)
        Me.pBorderColorTrail = RDReportCommon.ColorFromHTML(iNode.SelectSingleNode("BorderColorTrail").InnerText)

        tStr = iNode.SelectSingleNode("BorderStyleTop").InnerText
        Me.pBorderStyleTop = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)

        tStr = iNode.SelectSingleNode("BorderStyleBottom").InnerText
        Me.pBorderStyleBottom = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)

        tStr = iNode.SelectSingleNode("BorderStyleLead").InnerText
        Me.pBorderStyleLead = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)

        tStr = iNode.SelectSingleNode("BorderStyleTrail").InnerText
        Me.pBorderStyleTrail = CType(System.Enum.Parse(GetType(eBorderStyle), tStr), eBorderStyle)

        ' CInt on the element text: "abc" or an empty element raises an exception that is not
        ' caught here.
        Me.pBorderWidthTop = CInt(iNode.SelectSingleNode("BorderWidthTop").InnerText)
        Me.pBorderWidthBottom = CInt(iNode.SelectSingleNode("BorderWidthBottom").InnerText)
        Me.pBorderWidthLead = CInt(iNode.SelectSingleNode("BorderWidthLead").InnerText)
        Me.pBorderWidthTrail = CInt(iNode.SelectSingleNode("BorderWidthTrail").InnerText)
        Me.pPaddingTop = CInt(iNode.SelectSingleNode("PaddingTop").InnerText)
        Me.pPaddingBottom = CInt(iNode.SelectSingleNode("PaddingBottom").InnerText)
        Me.pPaddingLead = CInt(iNode.SelectSingleNode("PaddingLead").InnerText)
        Me.pPaddingTrail = CInt(iNode.SelectSingleNode("PaddingTrail").InnerText)


        ' Example: a HorizontalAlign element with UD="False" gives UserDefinedHorizontalAlign
        ' False, and the same element without a UD attribute gives True.
        If iNode.SelectSingleNode("HorizontalAlign").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedHorizontalAlign = (iNode.SelectSingleNode("HorizontalAlign").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedHorizontalAlign = True
        End If

        If iNode.SelectSingleNode("VerticalAlign").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedVerticalAlign = (iNode.SelectSingleNode("VerticalAlign").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedVerticalAlign = True
        End If

        If iNode.SelectSingleNode("Wrapping").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedWrapping = (iNode.SelectSingleNode("Wrapping").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedWrapping = True
        End If

        If iNode.SelectSingleNode("BackgroundColor").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBackgroundColor = (iNode.SelectSingleNode("BackgroundColor").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBackgroundColor = True
        End If


        If iNode.SelectSingleNode("BorderColorTop").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderColorTop = (iNode.SelectSingleNode("BorderColorTop").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderColorTop = True
        End If

        If iNode.SelectSingleNode("BorderColorBottom").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderColorBottom = (iNode.SelectSingleNode("BorderColorBottom").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderColorBottom = True
        End If

        If iNode.SelectSingleNode("BorderColorLead").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderColorLead = (iNode.SelectSingleNode("BorderColorLead").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderColorLead = True
        End If

        If iNode.SelectSingleNode("BorderColorTrail").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderColorTrail = (iNode.SelectSingleNode("BorderColorTrail").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderColorTrail = True
        End If

        If iNode.SelectSingleNode("BorderStyleTop").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderStyleTop = (iNode.SelectSingleNode("BorderStyleTop").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderStyleTop = True
        End If

        If iNode.SelectSingleNode("BorderStyleBottom").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderStyleBottom = (iNode.SelectSingleNode("BorderStyleBottom").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderStyleBottom = True
        End If

        If iNode.SelectSingleNode("BorderStyleLead").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderStyleLead = (iNode.SelectSingleNode("BorderStyleLead").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderStyleLead = True
        End If

        If iNode.SelectSingleNode("BorderStyleTrail").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderStyleTrail = (iNode.SelectSingleNode("BorderStyleTrail").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderStyleTrail = True
        End If

        If iNode.SelectSingleNode("BorderWidthTop").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderWidthTop = (iNode.SelectSingleNode("BorderWidthTop").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderWidthTop = True
        End If

        If iNode.SelectSingleNode("BorderWidthBottom").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderWidthBottom = (iNode.SelectSingleNode("BorderWidthBottom").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderWidthBottom = True
        End If

        If iNode.SelectSingleNode("BorderWidthLead").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderWidthLead = (iNode.SelectSingleNode("BorderWidthLead").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderWidthLead = True
        End If

        If iNode.SelectSingleNode("BorderWidthTrail").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedBorderWidthTrail = (iNode.SelectSingleNode("BorderWidthTrail").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedBorderWidthTrail = True
        End If

        If iNode.SelectSingleNode("PaddingTop").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedPaddingTop = (iNode.SelectSingleNode("PaddingTop").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedPaddingTop = True
        End If

        If iNode.SelectSingleNode("PaddingBottom").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedPaddingBottom = (iNode.SelectSingleNode("PaddingBottom").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedPaddingBottom = True
        End If

        If iNode.SelectSingleNode("PaddingLead").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedPaddingLead = (iNode.SelectSingleNode("PaddingLead").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedPaddingLead = True
        End If

        If iNode.SelectSingleNode("PaddingTrail").Attributes.GetNamedItem("UD") IsNot Nothing Then
            Me.UserDefinedPaddingTrail = (iNode.SelectSingleNode("PaddingTrail").Attributes.GetNamedItem("UD").Value = "True")
        Else
            Me.UserDefinedPaddingTrail = True
        End If

        UserChangesActive = True
    End Sub

#End Region

#Region "Context Menu"

    ''' <summary>
    ''' local variable for context menu
    ''' </summary>
    Private pContextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = Nothing

    ''' <summary>
    ''' local variable for the context menu item
    ''' </summary>
    Private pContextMenuItem As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem = Nothing

    ''' <summary>
    ''' gets the context menu
    ''' </summary>
    Public Overrides ReadOnly Property getContextMenu() As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Get
            ' Every read builds a fresh menu and overwrites pContextMenu and pContextMenuItem.
            ' Each item's Click handler is bound to this instance, so the menu acts on the style
            ' that produced it. Under the Cell Format entry come background colour, horizontal
            ' alignment, vertical alignment, the optional outer borders submenu, and field
            ' wrapping. Check marks are taken from the current values when the menu is built.
            pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu()
            ' The PopupMenu is given a root ParentBarItem with empty text; the Cell Format entry
            ' is added to it last.
            pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")
            pContextMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem()

            'menu level 1: Cell Format
            pContextMenuItem.Text = RDCommon.GetTextFromBW("451", "Cell Format") ' "Cell Format"

            Dim lSubMenu As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
            'menu level 2: Background color
            Dim lMenuItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem()
            lMenuItem.Text = RDCommon.GetTextFromBW("360", "Background Color...") ' "Background Color..."
            lMenuItem.ImageList = RDCommon.GlobalImageList
            ' Image indices are positions in RDCommon.GlobalImageList, so reordering that list
            ' changes the icons shown by every item here.
            lMenuItem.ImageIndex = 143
            ' A new BarItem is created on every read before AddHandler runs, so handlers never
            ' pile up on the same item across repeated reads.
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuSetBackground
            pContextMenuItem.Items.Add(lMenuItem)

            'menu level 2: Horizontal Alignment
            lSubMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
            lSubMenu.Text = RDCommon.GetTextFromBW("364", "Horizontal Alignment") '"Horizontal Alignment"

            'menu level 3: Left
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("336", "Left") ' "Left"
            lMenuItem.ImageList = RDCommon.GlobalImageList
            lMenuItem.ImageIndex = 140
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuHorizontalAlignemntLeft
            ' Checked only for the Left member itself; a style at BeginOfLine, the constructor
            ' default, checks the Begin Of Line item further down instead.
            lMenuItem.Checked = (Me.HorizontalAlign = eHAlignVal.Left)
            lSubMenu.Items.Add(lMenuItem)

            'menu level 3: Center
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("337", "Center") '"Center"
            lMenuItem.ImageList = RDCommon.GlobalImageList
            lMenuItem.ImageIndex = 141
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuHorizontalAlignemntCenter
            lMenuItem.Checked = (Me.HorizontalAlign = eHAlignVal.Center)
            lSubMenu.Items.Add(lMenuItem)

            'menu level 3: Right
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("338", "Right") ' "Right"
            lMenuItem.ImageList = RDCommon.GlobalImageList
            lMenuItem.ImageIndex = 142
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuHorizontalAlignemntRight
            lMenuItem.Checked = (Me.HorizontalAlign = eHAlignVal.Right)
            lSubMenu.Items.Add(lMenuItem)

            'menu level 3: insert separator 
            lSubMenu.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

            'menu level 3: Begin Of Line
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            ' The Begin Of Line and End Of Line items get no image, unlike the other alignment
            ' items.
            lMenuItem.Text = RDCommon.GetTextFromBW("366", "Begin Of Line") ' "Begin Of Line"
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuHorizontalAlignemntBeginOfLine
            lMenuItem.Checked = (Me.HorizontalAlign = eHAlignVal.BeginOfLine)
            lSubMenu.Items.Add(lMenuItem)

            'menu level 3: End Of Line
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("367", "End Of Line") ' "End Of Line"
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuHorizontalAlignemntEndOfLine
            lMenuItem.Checked = (Me.HorizontalAlign = eHAlignVal.EndOfLine)
            lSubMenu.Items.Add(lMenuItem)

            'attach horizontal align menu to context menu
            pContextMenuItem.Items.Add(lSubMenu)

            'menu level 2: Vertical Alignment
            lSubMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
            lSubMenu.Text = RDCommon.GetTextFromBW("365", "Vertical Alignment") '"Vertical Alignment"

            'menu level 3: Top
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("339", "Top") ' "Top"
            lMenuItem.ImageList = RDCommon.GlobalImageList
            lMenuItem.ImageIndex = 146
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuVerticalAlignemntTop
            lMenuItem.Checked = (Me.VerticalAlign = eVAlignVal.Top)
            lSubMenu.Items.Add(lMenuItem)

            'menu level 3: Middle
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("340", "Middle") ' "Middle"
            lMenuItem.ImageList = RDCommon.GlobalImageList
            lMenuItem.ImageIndex = 147
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuVerticalAlignemntMiddle
            lMenuItem.Checked = (Me.VerticalAlign = eVAlignVal.Middle)
            lSubMenu.Items.Add(lMenuItem)

            'menu level 3: Bottom
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lMenuItem.Text = RDCommon.GetTextFromBW("341", "Bottom") ' "Bottom"
            lMenuItem.ImageList = RDCommon.GlobalImageList
            lMenuItem.ImageIndex = 145
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuVerticalAlignemntBottom
            lMenuItem.Checked = (Me.VerticalAlign = eVAlignVal.Bottom)
            lSubMenu.Items.Add(lMenuItem)

            'attach vertical align menu to context menu
            pContextMenuItem.Items.Add(lSubMenu)

            'menu level 2: Outer Borders
            If Me.OwnerElementCreatedManually = False AndAlso Me.OwnerElement IsNot Nothing AndAlso Me.OwnerElement.CanBorder Then
                lSubMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
                lSubMenu.Text = RDCommon.GetTextFromBW("344", "Outer Borders") '"Outer Borders"


                'menu level 3: Top
                lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lMenuItem.Text = RDCommon.GetTextFromBW("350", "Top") ' "Top"
                lMenuItem.ImageList = RDCommon.GlobalImageList
                lMenuItem.ImageIndex = 154
                AddHandler lMenuItem.Click, AddressOf Me.contextMenuOuterBordersTop

                lSubMenu.Items.Add(lMenuItem)

                'menu level 3: Bottom
                lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lMenuItem.Text = RDCommon.GetTextFromBW("349", "Bottom") ' "Bottom"
                lMenuItem.ImageList = RDCommon.GlobalImageList
                lMenuItem.ImageIndex = 148
                AddHandler lMenuItem.Click, AddressOf Me.contextMenuOuterBordersBottom

                lSubMenu.Items.Add(lMenuItem)

                'menu level 3: Left
                lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lMenuItem.Text = RDCommon.GetTextFromBW("348", "Left") ' "Left"
                lMenuItem.ImageList = RDCommon.GlobalImageList
                lMenuItem.ImageIndex = 150
                AddHandler lMenuItem.Click, AddressOf Me.contextMenuOuterBordersLeft

                lSubMenu.Items.Add(lMenuItem)

                'menu level 3: Right
                lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lMenuItem.Text = RDCommon.GetTextFromBW("347", "Right") ' "Right"
                lMenuItem.ImageList = RDCommon.GlobalImageList
                lMenuItem.ImageIndex = 153
                AddHandler lMenuItem.Click, AddressOf Me.contextMenuOuterBordersRight

                lSubMenu.Items.Add(lMenuItem)

                'menu level 3: All
                lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lMenuItem.Text = RDCommon.GetTextFromBW("346", "All") ' "All"
                lMenuItem.ImageList = RDCommon.GlobalImageList
                lMenuItem.ImageIndex = 152
                ' All and None are wired to their own handlers, separate from the four single-side
                ' items.
                AddHandler lMenuItem.Click, AddressOf Me.contextMenuOuterBordersAll
                lSubMenu.Items.Add(lMenuItem)

                'menu level 3: None
                lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lMenuItem.Text = RDCommon.GetTextFromBW("345", "None") ' "None"
                lMenuItem.ImageList = RDCommon.GlobalImageList
                lMenuItem.ImageIndex = 151
                AddHandler lMenuItem.Click, AddressOf Me.contextMenuOuterBordersNone
                lSubMenu.Items.Add(lMenuItem)

                'attach border menu to context menu
                pContextMenuItem.Items.Add(lSubMenu)
            End If


            'menu level 2: Wrap
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            ' The check mark mirrors Wrapping as it is when the menu is built.
            lMenuItem.Text = RDCommon.GetTextFromBW("369", "Field Wrapping") ' "Field Wrapping"
            If Me.Wrapping = True Then
                lMenuItem.Checked = True
            Else
                lMenuItem.Checked = False
            End If
            AddHandler lMenuItem.Click, AddressOf Me.contextMenuWrappingCell
            pContextMenuItem.Items.Add(lMenuItem)

            ' Add DefinedItems
            pContextMenu.ParentBarItem.Items.Add(pContextMenuItem)

            Return pContextMenu
        End Get
    End Property

#End Region '--- Context Menu

#Region "UserDefined"
    ''' <summary>
    ''' housekeeping property
    ''' </summary>
    Public Property UserDefinedHorizontalAlign() As Boolean
        Get
            ' The UserDefined properties are plain flags without side effects. The value setters
            ' raise them, ClearUserChanges lowers them, Clone copies them, SerializeFullTags
            ' writes them as UD attributes under merged formatting, and both readers set them.
            Return mUserDefinedHorizontalAlign
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedHorizontalAlign = Value
        End Set
    End Property

    Public Property UserDefinedVerticalAlign() As Boolean
        Get
            Return mUserDefinedVerticalAlign
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedVerticalAlign = Value
        End Set
    End Property

    Public Property UserDefinedWrapping() As Boolean
        Get
            Return mUserDefinedWrapping
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedWrapping = Value
        End Set
    End Property

    Public Property UserDefinedBackgroundColor() As Boolean
        Get
            Return mUserDefinedBackgroundColor
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBackgroundColor = Value
        End Set
    End Property

    Public Property UserDefinedBorderColorTop() As Boolean
        Get
            Return mUserDefinedBorderColorTop
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderColorTop = Value
        End Set
    End Property

    Public Property UserDefinedBorderColorBottom() As Boolean
        Get
            Return mUserDefinedBorderColorBottom
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderColorBottom = Value
        End Set
    End Property

    Public Property UserDefinedBorderColorLead() As Boolean
        Get
            Return mUserDefinedBorderColorLead
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderColorLead = Value
        End Set
    End Property

    Public Property UserDefinedBorderColorTrail() As Boolean
        Get
            Return mUserDefinedBorderColorTrail
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderColorTrail = Value
        End Set
    End Property

    Public Property UserDefinedBorderStyleTop() As Boolean
        Get
            Return mUserDefinedBorderStyleTop
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderStyleTop = Value
        End Set
    End Property

    Public Property UserDefinedBorderStyleBottom() As Boolean
        Get
            Return mUserDefinedBorderStyleBottom
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderStyleBottom = Value
        End Set
    End Property

    Public Property UserDefinedBorderStyleLead() As Boolean
        Get
            Return mUserDefinedBorderStyleLead
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderStyleLead = Value
        End Set
    End Property

    Public Property UserDefinedBorderStyleTrail() As Boolean
        Get
            Return mUserDefinedBorderStyleTrail
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderStyleTrail = Value
        End Set
    End Property

    Public Property UserDefinedBorderWidthTop() As Boolean
        Get
            Return mUserDefinedBorderWidthTop
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderWidthTop = Value
        End Set
    End Property

    Public Property UserDefinedBorderWidthBottom() As Boolean
        Get
            Return mUserDefinedBorderWidthBottom
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderWidthBottom = Value
        End Set
    End Property

    Public Property UserDefinedBorderWidthLead() As Boolean
        Get
            Return mUserDefinedBorderWidthLead
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderWidthLead = Value
        End Set
    End Property

    Public Property UserDefinedBorderWidthTrail() As Boolean
        Get
            Return mUserDefinedBorderWidthTrail
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedBorderWidthTrail = Value
        End Set
    End Property

    Public Property UserDefinedPaddingTop() As Boolean
        Get
            Return mUserDefinedPaddingTop
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedPaddingTop = Value
        End Set
    End Property

    Public Property UserDefinedPaddingBottom() As Boolean
        Get
            Return mUserDefinedPaddingBottom
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedPaddingBottom = Value
        End Set
    End Property

    Public Property UserDefinedPaddingLead() As Boolean
        Get
            Return mUserDefinedPaddingLead
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedPaddingLead = Value
        End Set
    End Property

    Public Property UserDefinedPaddingTrail() As Boolean
        Get
            Return mUserDefinedPaddingTrail
        End Get
        Set(ByVal Value As Boolean)
            mUserDefinedPaddingTrail = Value
        End Set
    End Property

#End Region

End Class
#End Region '--- RDCellStyle Class Ends ---
