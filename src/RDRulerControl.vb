Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Namespace RDRulerControl

    ''' <summary>
    ''' Units of a ruler. The code names each unit several ways; the aliases share one value.
    ''' </summary>
    Public Enum enumScaleMode
        inch = 0
        Inches = 0
        cminch = 0
        em_scale_mode_inch = 0
        cm = 1
        em_scale_mode_cm = 1
        pixel = 2
        em_scale_mode_pixel = 2
        points = 3
        point = 3
        twips = 3
        em_scale_mode_points = 3
    End Enum

    ''' <summary>
    ''' Direction the ruler runs in.
    ''' </summary>
    Public Enum enumOrientation
        Horizontal
        Vertical
    End Enum

    ''' <summary>
    ''' Edge the marks start from.
    ''' </summary>
    Public Enum enumRulerAlignment
        TopOrLeft
    End Enum

    ''' <summary>
    ''' A ruler with divisions in inch, cm, pixel or points that reports the value under the mouse.
    ''' </summary>
    Public Class RulerControl
        Inherits Control

#Region " Fields "

        Private mBorderStyle As Border3DStyle = Border3DStyle.Flat
        Private mDivisionMarkFactor As Integer = 5
        Private mDivisions As Integer = 5
        Private mMajorInterval As Integer = 1
        Private mMiddleMarkFactor As Integer = 3
        Private mMouseTrackingOn As Boolean
        Private mVerticalNumbers As Boolean
        Private mOrientation As enumOrientation = enumOrientation.Horizontal
        Private mRulerAlignment As enumRulerAlignment = enumRulerAlignment.TopOrLeft
        Private mScaleMode As enumScaleMode = enumScaleMode.inch
        Private mStartValue As Double
        Private mZoomFactor As Double = 1.0R
        Private mLastMouse As Point
        Private WithEvents mTrackTimer As New Timer

#End Region

#Region " Event arguments and events "

        ''' <summary>
        ''' Carries the new unit of a ruler.
        ''' </summary>
        Public Class ScaleModeChangedEventArgs
            Inherits EventArgs
            Public Mode As enumScaleMode
            Public Sub New(ByVal iMode As enumScaleMode)
                Mode = iMode
            End Sub
        End Class

        ''' <summary>
        ''' Carries the ruler value under the mouse.
        ''' </summary>
        Public Class HooverValueEventArgs
            Inherits EventArgs
            Public Value As Double
            Public Sub New(ByVal iValue As Double)
                Value = iValue
            End Sub
        End Class

        ''' <summary>
        ''' Raised when ScaleMode changes, by code or by the ruler's context menu.
        ''' </summary>
        Public Event ScaleModeChanged(ByVal sender As Object, ByVal e As ScaleModeChangedEventArgs)

        ''' <summary>
        ''' Raised while MouseTrackingOn when the mouse moves over the ruler's form.
        ''' </summary>
        Public Event HooverValue(ByVal sender As Object, ByVal e As HooverValueEventArgs)

#End Region

#Region " Construct "

        ''' <summary>
        ''' Builds the ruler and its unit menu.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            Me.BackColor = SystemColors.Window
            mTrackTimer.Interval = 100
            Me.ContextMenu = New ContextMenu
            Dim lNames() As String = {"inch", "cm", "pixel", "points"}
            For lMode As Integer = 0 To 3
                Dim lItem As New MenuItem(lNames(lMode), AddressOf UnitMenuItem_Click)
                lItem.Tag = CType(lMode, enumScaleMode)
                Me.ContextMenu.MenuItems.Add(lItem)
            Next
        End Sub

        ''' <summary>
        ''' Stops the mouse tracking.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then mTrackTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The border drawn around the ruler.
        ''' </summary>
        Public Shadows Property BorderStyle() As Border3DStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As Border3DStyle)
                mBorderStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' A division mark is the ruler's depth divided by this factor.
        ''' </summary>
        Public Property DivisionMarkFactor() As Integer
            Get
                Return mDivisionMarkFactor
            End Get
            Set(ByVal value As Integer)
                mDivisionMarkFactor = Math.Max(1, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Number of divisions between two major marks.
        ''' </summary>
        Public Property Divisions() As Integer
            Get
                Return mDivisions
            End Get
            Set(ByVal value As Integer)
                mDivisions = Math.Max(1, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Units between two numbered major marks.
        ''' </summary>
        Public Property MajorInterval() As Integer
            Get
                Return mMajorInterval
            End Get
            Set(ByVal value As Integer)
                mMajorInterval = Math.Max(1, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The middle mark is the ruler's depth divided by this factor.
        ''' </summary>
        Public Property MiddleMarkFactor() As Integer
            Get
                Return mMiddleMarkFactor
            End Get
            Set(ByVal value As Integer)
                mMiddleMarkFactor = Math.Max(1, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Tracks the mouse, marks its position and raises HooverValue.
        ''' </summary>
        Public Property MouseTrackingOn() As Boolean
            Get
                Return mMouseTrackingOn
            End Get
            Set(ByVal value As Boolean)
                mMouseTrackingOn = value
                mTrackTimer.Enabled = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Draws the numbers of a vertical ruler turned by 90 degrees.
        ''' </summary>
        Public Property VerticalNumbers() As Boolean
            Get
                Return mVerticalNumbers
            End Get
            Set(ByVal value As Boolean)
                mVerticalNumbers = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Horizontal or vertical ruler.
        ''' </summary>
        Public Property Orientation() As enumOrientation
            Get
                Return mOrientation
            End Get
            Set(ByVal value As enumOrientation)
                mOrientation = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Edge the marks start from.
        ''' </summary>
        Public Property RulerAlignment() As enumRulerAlignment
            Get
                Return mRulerAlignment
            End Get
            Set(ByVal value As enumRulerAlignment)
                mRulerAlignment = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The ruler's unit; a change raises ScaleModeChanged.
        ''' </summary>
        Public Property ScaleMode() As enumScaleMode
            Get
                Return mScaleMode
            End Get
            Set(ByVal value As enumScaleMode)
                If value = mScaleMode Then Exit Property
                mScaleMode = value
                Invalidate()
                RaiseEvent ScaleModeChanged(Me, New ScaleModeChangedEventArgs(value))
            End Set
        End Property

        ''' <summary>
        ''' The value at the ruler's start.
        ''' </summary>
        Public Property StartValue() As Double
            Get
                Return mStartValue
            End Get
            Set(ByVal value As Double)
                mStartValue = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Zoom of the ruled view; 1 is 96 pixels to the inch.
        ''' </summary>
        Public Property ZoomFactor() As Double
            Get
                Return mZoomFactor
            End Get
            Set(ByVal value As Double)
                If value > 0 Then mZoomFactor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The ruler value at the mouse position, in ScaleMode units.
        ''' </summary>
        Public ReadOnly Property ScaleValue() As Double
            Get
                Return mStartValue + MousePos() / PixelsPerUnit()
            End Get
        End Property

#End Region

#Region " Helpers "

        ''' <summary>
        ''' Screen pixels for one unit of ScaleMode at the current zoom.
        ''' </summary>
        Private Function PixelsPerUnit() As Double
            Select Case mScaleMode
                Case enumScaleMode.cm
                    Return 96 / 2.54 * mZoomFactor
                Case enumScaleMode.pixel
                    Return mZoomFactor
                Case enumScaleMode.points
                    Return 96 / 72 * mZoomFactor
                Case Else
                    Return 96 * mZoomFactor
            End Select
        End Function

        ''' <summary>
        ''' Mouse position along the ruler, in client pixels.
        ''' </summary>
        Private Function MousePos() As Integer
            Dim lPoint As Point = Me.PointToClient(Control.MousePosition)
            If mOrientation = enumOrientation.Horizontal Then Return lPoint.X
            Return lPoint.Y
        End Function

#End Region

#Region " Painting "

        ''' <summary>
        ''' Draws the marks, the numbers of the major marks and the mouse marker.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim lGraphics As Graphics = e.Graphics
            Dim lHorizontal As Boolean = (mOrientation = enumOrientation.Horizontal)
            Dim lLength As Integer = If(lHorizontal, Me.Width, Me.Height)
            Dim lDepth As Integer = If(lHorizontal, Me.Height, Me.Width)

            ' Widen the numbered interval until two numbers are at least 30 pixels apart.
            Dim lInterval As Double = mMajorInterval
            Do While lInterval * PixelsPerUnit() < 30
                lInterval *= 10
            Loop
            Dim lStep As Double = lInterval * PixelsPerUnit() / mDivisions
            Dim lFirst As Integer = CInt(Math.Floor(mStartValue / lInterval * mDivisions))
            Dim lOffset As Double = (lFirst * lInterval / mDivisions - mStartValue) * PixelsPerUnit()

            Using lPen As New Pen(Me.ForeColor), lBrush As New SolidBrush(Me.ForeColor), lFormat As New StringFormat
                If Not lHorizontal AndAlso mVerticalNumbers Then lFormat.FormatFlags = StringFormatFlags.DirectionVertical
                Dim lIndex As Integer = lFirst
                Dim lPos As Double = lOffset
                Do While lPos <= lLength
                    Dim lMark As Integer
                    If lIndex Mod mDivisions = 0 Then
                        lMark = lDepth
                    ElseIf mDivisions Mod 2 = 0 AndAlso lIndex Mod mDivisions = mDivisions \ 2 Then
                        lMark = lDepth \ mMiddleMarkFactor
                    Else
                        lMark = lDepth \ mDivisionMarkFactor
                    End If
                    Dim lAt As Integer = CInt(lPos)
                    If lHorizontal Then
                        lGraphics.DrawLine(lPen, lAt, 0, lAt, lMark)
                    Else
                        lGraphics.DrawLine(lPen, 0, lAt, lMark, lAt)
                    End If
                    If lIndex Mod mDivisions = 0 Then
                        Dim lText As String = CStr((lIndex \ mDivisions) * lInterval)
                        If lHorizontal Then
                            lGraphics.DrawString(lText, Me.Font, lBrush, lAt + 1, lDepth - Me.Font.Height, lFormat)
                        Else
                            lGraphics.DrawString(lText, Me.Font, lBrush, 1, lAt + 1, lFormat)
                        End If
                    End If
                    lIndex += 1
                    lPos += lStep
                Loop

                If mMouseTrackingOn Then
                    Dim lAt As Integer = MousePos()
                    If lHorizontal Then
                        lGraphics.DrawLine(Pens.Red, lAt, 0, lAt, lDepth)
                    Else
                        lGraphics.DrawLine(Pens.Red, 0, lAt, lDepth, lAt)
                    End If
                End If
            End Using

            ControlPaint.DrawBorder3D(lGraphics, Me.ClientRectangle, mBorderStyle)
        End Sub

#End Region

#Region " Handlers "

        ''' <summary>
        ''' Follows the mouse over the ruler's form: moves the marker and raises HooverValue.
        ''' </summary>
        Private Sub mTrackTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTrackTimer.Tick
            Dim lForm As Form = Me.FindForm
            If Not Me.Visible OrElse lForm Is Nothing Then Exit Sub
            Dim lMouse As Point = Control.MousePosition
            If lMouse = mLastMouse OrElse Not lForm.Bounds.Contains(lMouse) Then Exit Sub
            mLastMouse = lMouse
            Invalidate()
            RaiseEvent HooverValue(Me, New HooverValueEventArgs(Me.ScaleValue))
        End Sub

        ''' <summary>
        ''' Switches the ruler to the unit of the chosen menu item.
        ''' </summary>
        Private Sub UnitMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ScaleMode = CType(CType(sender, MenuItem).Tag, enumScaleMode)
        End Sub

#End Region

    End Class

End Namespace
