' Stand-in for the common Syncfusion types (Syncfusion.Styles, Syncfusion.Drawing, Syncfusion.Windows.Forms) used by the designer.
Imports System.Drawing.Drawing2D

Namespace Syncfusion.Styles

    ''' <summary>
    ''' Base of the style objects; a style may name a default style that fills its unset values.
    ''' </summary>
    Public Class StyleInfoBase

        ''' <summary>
        ''' The style that supplies the values this style leaves unset; none by default.
        ''' </summary>
        Protected Overridable Function GetDefaultStyle() As StyleInfoBase
            Return Nothing
        End Function

    End Class

End Namespace

Namespace Syncfusion.Drawing

    ''' <summary>
    ''' Kind of colour blend a BrushInfo paints.
    ''' </summary>
    Public Enum GradientStyle
        None
        Vertical
        Horizontal
        ForwardDiagonal
        BackwardDiagonal
    End Enum

    ''' <summary>
    ''' A solid colour or a two-colour gradient that can paint a rectangle.
    ''' </summary>
    Public Class BrushInfo

#Region "Fields"
        Private mStyle As GradientStyle = GradientStyle.None
        Private mBackColor As Color = Color.Empty
        Private mForeColor As Color = Color.Empty
#End Region

#Region "Constructors"
        ''' <summary>
        ''' An empty brush: paints nothing.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' A solid brush of one colour.
        ''' </summary>
        Public Sub New(ByVal iColor As Color)
            mBackColor = iColor
            mForeColor = iColor
        End Sub

        ''' <summary>
        ''' A gradient from iStart to iEnd in the direction iStyle.
        ''' </summary>
        Public Sub New(ByVal iStyle As GradientStyle, ByVal iStart As Color, ByVal iEnd As Color)
            mStyle = iStyle
            mBackColor = iStart
            mForeColor = iEnd
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' The gradient direction (None for a solid colour).
        ''' </summary>
        Public ReadOnly Property Style() As GradientStyle
            Get
                Return mStyle
            End Get
        End Property

        ''' <summary>
        ''' The solid colour, or the gradient's start colour.
        ''' </summary>
        Public ReadOnly Property BackColor() As Color
            Get
                Return mBackColor
            End Get
        End Property

        ''' <summary>
        ''' The gradient's end colour (the solid colour for a solid brush).
        ''' </summary>
        Public ReadOnly Property ForeColor() As Color
            Get
                Return mForeColor
            End Get
        End Property

        ''' <summary>
        ''' True when the brush paints nothing.
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return mBackColor.IsEmpty
            End Get
        End Property
#End Region

#Region "Painting"
        ''' <summary>
        ''' A GDI+ brush that paints iBounds with this colour or gradient; the caller disposes it.
        ''' </summary>
        Public Function CreateBrush(ByVal iBounds As Rectangle) As Brush
            If mStyle = GradientStyle.None OrElse iBounds.Width <= 0 OrElse iBounds.Height <= 0 Then
                Return New SolidBrush(mBackColor)
            End If
            Dim lMode As LinearGradientMode
            Select Case mStyle
                Case GradientStyle.Vertical
                    lMode = LinearGradientMode.Vertical
                Case GradientStyle.Horizontal
                    lMode = LinearGradientMode.Horizontal
                Case GradientStyle.ForwardDiagonal
                    lMode = LinearGradientMode.ForwardDiagonal
                Case Else
                    lMode = LinearGradientMode.BackwardDiagonal
            End Select
            Return New LinearGradientBrush(iBounds, mBackColor, mForeColor, lMode)
        End Function

        ''' <summary>
        ''' Fills iBounds on iGraphics; an empty brush paints nothing.
        ''' </summary>
        Public Sub FillRectangle(ByVal iGraphics As Graphics, ByVal iBounds As Rectangle)
            If IsEmpty OrElse iBounds.Width <= 0 OrElse iBounds.Height <= 0 Then Return
            Using lBrush As Brush = CreateBrush(iBounds)
                iGraphics.FillRectangle(lBrush, iBounds)
            End Using
        End Sub
#End Region

    End Class

End Namespace

Namespace Syncfusion.Windows.Forms

    ''' <summary>
    ''' Look of the menus and bars.
    ''' </summary>
    Public Enum VisualStyle
        [Default]
        Office2003
    End Enum

    ''' <summary>
    ''' Why a popup container closes.
    ''' </summary>
    Public Enum PopupCloseType
        Done
        Canceled
        Deactivated
    End Enum

    ''' <summary>
    ''' Mouse event that a handler can cancel.
    ''' </summary>
    Public Class CancelMouseEventArgs
        Inherits CancelEventArgs

        Private mMouseEventArgs As MouseEventArgs

        ''' <summary>
        ''' Wraps the mouse event iArgs.
        ''' </summary>
        Public Sub New(ByVal iArgs As MouseEventArgs)
            mMouseEventArgs = iArgs
        End Sub

        ''' <summary>
        ''' The mouse event.
        ''' </summary>
        Public ReadOnly Property MouseEventArgs() As MouseEventArgs
            Get
                Return mMouseEventArgs
            End Get
        End Property
    End Class

    Public Delegate Sub CancelMouseEventHandler(ByVal sender As Object, ByVal e As CancelMouseEventArgs)

    ''' <summary>
    ''' A container of controls shown as a drop-down popup (ShowPopup) until HidePopup or a click outside.
    ''' </summary>
    Public Class PopupControlContainer
        Inherits UserControl

        Private mDropDown As ToolStripDropDown

        ''' <summary>
        ''' Shows the container as a popup at iScreenLocation.
        ''' </summary>
        Public Sub ShowPopup(ByVal iScreenLocation As Point)
            HidePopup(PopupCloseType.Canceled)
            mDropDown = New ToolStripDropDown()
            mDropDown.Padding = Padding.Empty
            Dim lHost As New ToolStripControlHost(Me)
            lHost.Margin = Padding.Empty
            lHost.Padding = Padding.Empty
            lHost.AutoSize = False
            lHost.Size = Me.Size
            Me.Visible = True
            mDropDown.Items.Add(lHost)
            mDropDown.Show(iScreenLocation)
        End Sub

        ''' <summary>
        ''' Closes the popup if it is open.
        ''' </summary>
        Public Sub HidePopup(ByVal iCloseType As PopupCloseType)
            If mDropDown Is Nothing Then Return
            Dim lDropDown As ToolStripDropDown = mDropDown
            mDropDown = Nothing
            lDropDown.Close()
        End Sub
    End Class

    ''' <summary>
    ''' A tip panel: paints its Text on its background and border.
    ''' </summary>
    Public Class ToolTipAdv
        Inherits Control

#Region "Fields"
        Private mBackgroundColor As Syncfusion.Drawing.BrushInfo
        Private mBorder3DStyle As Border3DStyle = Border3DStyle.Flat
        Private mBorderSingle As ButtonBorderStyle = ButtonBorderStyle.Solid
        Private mBorderStyle As BorderStyle = BorderStyle.FixedSingle
#End Region

#Region "Properties"
        ''' <summary>
        ''' Background brush (the BackColor when Nothing).
        ''' </summary>
        Public Property BackgroundColor() As Syncfusion.Drawing.BrushInfo
            Get
                Return mBackgroundColor
            End Get
            Set(ByVal value As Syncfusion.Drawing.BrushInfo)
                mBackgroundColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Border look when BorderStyle is Fixed3D.
        ''' </summary>
        Public Property Border3DStyle() As Border3DStyle
            Get
                Return mBorder3DStyle
            End Get
            Set(ByVal value As Border3DStyle)
                mBorder3DStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Border look when BorderStyle is FixedSingle.
        ''' </summary>
        Public Property BorderSingle() As ButtonBorderStyle
            Get
                Return mBorderSingle
            End Get
            Set(ByVal value As ButtonBorderStyle)
                mBorderSingle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Kind of border.
        ''' </summary>
        Public Property BorderStyle() As BorderStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                mBorderStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Whether key presses leave the tip open.
        ''' </summary>
        Public Property IgnoreKeys() As Boolean

        ''' <summary>
        ''' Widest text line in pixels before wrapping (0: no limit).
        ''' </summary>
        Public Property RestrictWidth() As Integer
#End Region

#Region "Painting"
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim lBounds As Rectangle = ClientRectangle
            If mBackgroundColor IsNot Nothing Then mBackgroundColor.FillRectangle(e.Graphics, lBounds)
            Select Case mBorderStyle
                Case BorderStyle.FixedSingle
                    ControlPaint.DrawBorder(e.Graphics, lBounds, ForeColor, mBorderSingle)
                Case BorderStyle.Fixed3D
                    ControlPaint.DrawBorder3D(e.Graphics, lBounds, mBorder3DStyle)
            End Select
            Dim lFlags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.Left
            lBounds.Inflate(-2, -2)
            If RestrictWidth > 0 AndAlso lBounds.Width > RestrictWidth Then lBounds.Width = RestrictWidth
            TextRenderer.DrawText(e.Graphics, Text, Font, lBounds, ForeColor, lFlags)
            MyBase.OnPaint(e)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A grid's scroll bar as the code reaches it: it can be switched off.
    ''' </summary>
    Public Class ScrollBarWrapper

        Private mBar As ScrollBar

        ''' <summary>
        ''' Wraps iBar.
        ''' </summary>
        Public Sub New(ByVal iBar As ScrollBar)
            mBar = iBar
        End Sub

        ''' <summary>
        ''' Whether the user can scroll with the bar.
        ''' </summary>
        Public Property Enabled() As Boolean
            Get
                Return mBar.Enabled
            End Get
            Set(ByVal value As Boolean)
                mBar.Enabled = value
            End Set
        End Property
    End Class

End Namespace
