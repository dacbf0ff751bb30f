' Base class for report element formats. It holds the format's name, style context, default flag,
' undo text and default-style id. Each instance gets a new 25-character Guid when it is built.
' Derived classes supply serialization, theme switching and a context menu. The protected
' context-menu handlers turn menu clicks into events that carry the format's Guid and
' mOwnerElement, and subscribers carry out the style change. The default indexer reads a section's
' text color from the current theme.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTheme

''' <summary>
''' This class is the base class for all formats (text, number, frame) used in elements.
''' </summary>
Public MustInherit Class RDbFormat
    Implements IRD_Format
    Implements IRD_DragableObject

#Region "Fields"
    'format Name (from theme table)
    Private pName As String
    ''' <summary>
    ''' Section this format belongs to; the constructor sets it, with Head as the default.
    ''' </summary>
    Private pStyleContext As eStyleContext
    ''' <summary>
    ''' Only the constructor and SetGuid write this, because the Guid property is read-only; every
    ''' context-menu event passes it on to identify the format.
    ''' </summary>
    Private pGuid As String
    'information if the format is unchangeable or if it was built by the user (on the fly)
    Private pIsDefaultFormat As Boolean
    ''' <summary>
    ''' Opaque text kept for the undo mechanism; this class only stores and returns it.
    ''' </summary>
    Private pUndoString As String

    ''' <summary>
    ''' Id of a default style; it stays Nothing until set, and then the getter reports String.Empty.
    ''' </summary>
    Private pDefaultStyle As String
    ''' <summary>
    ''' Element sent with each context-menu event; this class never assigns it, so it is Nothing
    ''' unless a derived class sets it.
    ''' </summary>
    Protected mOwnerElement As IRD_Element
#End Region

#Region "events"
    ''' <summary>
    ''' Cell-style events carry the format Guid and owner element; the class only raises them, and
    ''' handlers decide the actual color, wrap or border change.
    ''' </summary>
    Public Event CellStyle_SetBackgroundColor(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)
    Public Event CellStyle_SetHorizontalAlignment(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element, ByVal lAlignment As RDCellStyle.eHAlignVal)
    Public Event CellStyle_SetVerticalAlignment(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element, ByVal lAlignment As RDCellStyle.eVAlignVal)
    Public Event CellStyle_SetWrappingCell(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)
    Public Event CellStyle_SetBorder(ByVal iOrientation As RDReportCommon.eBorderOrientation, ByVal iStyle As RDCellStyle.eBorderStyle, ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)

    ''' <summary>
    ''' Text-style events follow the cell ones; only TextStyle_SetTextSize carries a concrete value,
    ''' the rest leave the choice to the handler.
    ''' </summary>
    Public Event TextStyle_SetTextColor(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)
    Public Event TextStyle_SetTextBackgroundColor(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)
    Public Event TextStyle_SetTextBoldProperty(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)
    Public Event TextStyle_SetTextItalicProperty(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)
    Public Event TextStyle_SetTextSize(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element, ByVal iSize As Short)
    Public Event TextStyle_SetWrappingText(ByVal iCellFormatGuid As String, ByVal iOwnerElement As IRD_Element)

#End Region

#Region " component menu handler methods"
    ''' <summary>
    ''' Expected to hold a Guid of the same 25-character length that BExGUID.GetGuid25 produces; the
    ''' length is checked through Log.Debug.Assert rather than by rejecting the value.
    ''' </summary>
    Public Property DefaultStyle() As String Implements IRD_Format.DefaultStyle
        Get
            ' An unset style reads as String.Empty, so callers need no Nothing check and the
            ' length assertion is skipped.
            If pDefaultStyle Is Nothing Then
                Return String.Empty
            End If

            Log.Debug.Assert(pDefaultStyle.Length = 25, "should be guid")
            Return pDefaultStyle
        End Get
        Set(ByVal Value As String)
            ' Value must not be Nothing, since its Length is read before it is stored.
            Log.Debug.Assert(Value.Length = 25, "should be guid")
            pDefaultStyle = Value
        End Set
    End Property

    Public Property Name() As String Implements IRD_Format.Name
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property

    Public Property StyleContext() As eStyleContext
        Get
            Return pStyleContext
        End Get
        Set(ByVal Value As eStyleContext)
            pStyleContext = Value
        End Set
    End Property

    ''' <summary>
    ''' Members start at 1, so the field's zero default is not a member; the constructor always
    ''' assigns one.
    ''' </summary>
    Public Enum eStyleContext As Integer
        Head = 1
        Detail = 2
        Foot = 3
        Custom = 4
    End Enum

    Public ReadOnly Property Guid() As String Implements IRD_Format.Guid
        Get
            Return pGuid
        End Get
    End Property

    ''' <summary>
    ''' Overridable so derived formats can change this flag; SetDefaultFormat writes the field
    ''' directly and bypasses any override.
    ''' </summary>
    Public Overridable Property isDefaultFormat() As Boolean Implements IRd_Format.isDefaultFormat
        Get
            Return pIsDefaultFormat
        End Get
        Set(ByVal Value As Boolean)
            pIsDefaultFormat = Value
        End Set
    End Property

    Public Property UndoString() As String Implements IRD_Format.UndoString
        Get
            Return pUndoString
        End Get
        Set(ByVal value As String)
            pUndoString = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Drag support: the format hands itself out as the dragged object, and isFormat is always
    ''' True, so a receiver of IRD_DragableObject can tell a format apart without casting.
    ''' </summary>
    Public ReadOnly Property GetObject() As Object Implements IRD_DragableObject.GetObject
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property GettypeofMe() As System.Type
        Get
            ' Gives GetType(RDbFormat) for every derived class, not the runtime type of the
            ' instance.
            Return (GetType(RDbFormat))
        End Get
    End Property

    Public ReadOnly Property isFormat() As Boolean Implements IRD_DragableObject.isFormat
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Maps "header", "detail" and "footer" to the ReportHeader, ReportMain and ReportFooter styles
    ''' of RDReportCommon.userSelectedTheme. The comparison is case-sensitive, so "Header" falls
    ''' through. Any other section, or no selected theme, yields New Drawing.Color, which equals
    ''' Color.Empty.
    ''' </summary>
    Default Public ReadOnly Property GetForeColor(ByVal iSection As String) As System.Drawing.Color
        Get
            If RDReportCommon.userSelectedTheme Is Nothing Then
                'do nothing
            ElseIf (iSection = "header") Then
                Return RDReportCommon.userSelectedTheme.get_Styles(BExStyle.ReportHeader).Font.ForeColor.SystemColor
            ElseIf (iSection = "detail") Then
                Return RDReportCommon.userSelectedTheme.get_Styles(BExStyle.ReportMain).Font.ForeColor.SystemColor
            ElseIf (iSection = "footer") Then
                Return RDReportCommon.userSelectedTheme.get_Styles(BExStyle.ReportFooter).Font.ForeColor.SystemColor
            End If
            Return New Drawing.Color
        End Get
    End Property

    ''' <summary>
    ''' Derived classes produce their own XML; Deserialize is the matching reader.
    ''' </summary>
    Public MustOverride Function Serialize() As System.Xml.XmlElement Implements IRD_Format.Serialize


#Region "Constructor"
    ''' <summary>
    ''' Example: New(True, eStyleContext.Detail, "Total") gives a default Detail format named
    ''' "Total" with a fresh Guid; New() gives a non-default Head format with an empty name.
    ''' </summary>
    Sub New(Optional ByVal isDefault As Boolean = False, Optional ByVal iStylecontext As eStyleContext = eStyleContext.Head, Optional ByVal iName As String = "")
        ' UserChangesActive is False while the fields are set and True at the end, so code reading
        ' it during construction sees False and a finished instance always reports True.
        UserChangesActive = False
        ' Each new instance gets its own id; SetGuid can later replace it.
        pGuid = BExGUID.GetGuid25
        pIsDefaultFormat = isDefault
        pStyleContext = iStylecontext

        pName = iName

        UserChangesActive = True
    End Sub
#End Region

#Region "public methods"
    Public MustOverride Sub Deserialize(ByVal iNode As System.Xml.XmlNode) Implements IRD_Format.Deserialize

    Public MustOverride Overloads Function ToString() As String Implements IRD_Format.ToString

    Protected Sub SetName(ByVal iName As String)
        pName = iName
    End Sub

    ''' <summary>
    ''' The only way to change Guid after construction, since the public property has no setter.
    ''' </summary>
    Protected Sub SetGuid(ByVal iGuid As String)
        pGuid = iGuid
    End Sub

    ''' <summary>
    ''' Writes the field directly and skips the overridable isDefaultFormat property.
    ''' </summary>
    Public Sub SetDefaultFormat(ByVal iIsDefault As Boolean)
        pIsDefaultFormat = iIsDefault
    End Sub


    ''' <summary>
    ''' Receives the old and new semantic style so a derived format can move its settings from one
    ''' theme to the other.
    ''' </summary>
    Public MustOverride Sub SwitchTheme(ByVal iOldStyle As BExSemanticStyle, ByVal iNewStyle As BExSemanticStyle) Implements IRD_Format.SwitchTheme
    ''' <summary>
    ''' The handlers below have the (sender, EventArgs) signature of menu click handlers; each
    ''' raises exactly one event with this format's Guid and mOwnerElement.
    ''' </summary>
    Public MustOverride ReadOnly Property getContextMenu() As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu Implements IRD_Format.getContextMenu

#Region "Context menus fired events"

    ' Cell Format Context Menu
    Protected Sub contextMenuSetBackground(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetBackgroundColor(Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuHorizontalAlignemntLeft(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The five horizontal handlers differ only in the eHAlignVal they pass; the three vertical
        ' ones below do the same with eVAlignVal.
        RaiseEvent CellStyle_SetHorizontalAlignment(Guid, mOwnerElement, RDCellStyle.eHAlignVal.Left)
    End Sub
    Protected Sub contextMenuHorizontalAlignemntCenter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetHorizontalAlignment(Guid, mOwnerElement, RDCellStyle.eHAlignVal.Center)
    End Sub
    Protected Sub contextMenuHorizontalAlignemntRight(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetHorizontalAlignment(Guid, mOwnerElement, RDCellStyle.eHAlignVal.Right)
    End Sub
    Protected Sub contextMenuHorizontalAlignemntBeginOfLine(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetHorizontalAlignment(Guid, mOwnerElement, RDCellStyle.eHAlignVal.BeginOfLine)
    End Sub
    Protected Sub contextMenuHorizontalAlignemntEndOfLine(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetHorizontalAlignment(Guid, mOwnerElement, RDCellStyle.eHAlignVal.EndOfLine)
    End Sub
    Protected Sub contextMenuVerticalAlignemntTop(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetVerticalAlignment(Guid, mOwnerElement, RDCellStyle.eVAlignVal.Top)
    End Sub
    Protected Sub contextMenuVerticalAlignemntMiddle(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetVerticalAlignment(Guid, mOwnerElement, RDCellStyle.eVAlignVal.Middle)
    End Sub
    Protected Sub contextMenuVerticalAlignemntBottom(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetVerticalAlignment(Guid, mOwnerElement, RDCellStyle.eVAlignVal.Bottom)
    End Sub

    Protected Sub contextMenuWrappingCell(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetWrappingCell(Guid, mOwnerElement)
    End Sub

    Protected Sub contextMenuOuterBordersTop(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Every single-side border and All are requested as Solid; only the None handler pairs
        ' None orientation with None style to clear borders.
        RaiseEvent CellStyle_SetBorder(RDReportCommon.eBorderOrientation.Top, RDCellStyle.eBorderStyle.Solid, Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuOuterBordersBottom(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetBorder(RDReportCommon.eBorderOrientation.Bottom, RDCellStyle.eBorderStyle.Solid, Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuOuterBordersLeft(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetBorder(RDReportCommon.eBorderOrientation.Left, RDCellStyle.eBorderStyle.Solid, Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuOuterBordersRight(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetBorder(RDReportCommon.eBorderOrientation.Right, RDCellStyle.eBorderStyle.Solid, Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuOuterBordersAll(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetBorder(RDReportCommon.eBorderOrientation.All, RDCellStyle.eBorderStyle.Solid, Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuOuterBordersNone(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellStyle_SetBorder(RDReportCommon.eBorderOrientation.None, RDCellStyle.eBorderStyle.None, Guid, mOwnerElement)
    End Sub

    Protected Sub contextMenuSetTextColor(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TextStyle_SetTextColor(Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuSetTextBackgroundColor(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TextStyle_SetTextBackgroundColor(Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuSetTextFontBold(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TextStyle_SetTextBoldProperty(Guid, mOwnerElement)
    End Sub
    Protected Sub contextMenuSetTextFontItalic(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TextStyle_SetTextItalicProperty(Guid, mOwnerElement)
    End Sub
    ''' <summary>
    ''' Size comes from the clicked BarItem's text, so an item labelled "12" gives 12. Text such as
    ''' "Large" makes CShort throw; the exception is logged and the default 10 is used. A sender
    ''' that is not a BarItem is logged as a failure and also yields 10. Either way the event is
    ''' raised.
    ''' </summary>
    Protected Sub contextMenuSetTextSize(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sSizeVal As Short = 10
        If (TypeOf sender Is Syncfusion.Windows.Forms.Tools.XPMenus.BarItem) Then
            Try
                sSizeVal = CShort(CType(sender, Syncfusion.Windows.Forms.Tools.XPMenus.BarItem).Text)
            Catch ex As Exception
                Log.Debug.Exception(ex)
            End Try
        Else
            Log.Debug.Fail("Unknown type")
        End If

        RaiseEvent TextStyle_SetTextSize(Guid, mOwnerElement, sSizeVal)
    End Sub
    Protected Sub contextMenuWrappingText(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TextStyle_SetWrappingText(Guid, mOwnerElement)
    End Sub

#End Region

    ''' <summary>
    ''' Backing field; False until the constructor finishes, which then sets it to True.
    ''' </summary>
    Private mUserChangesActive As Boolean
    Public Property UserChangesActive() As Boolean
        Get
            Return mUserChangesActive
        End Get
        Set(ByVal value As Boolean)
            mUserChangesActive = value
        End Set
    End Property

#End Region

End Class
