' Stand-in for the smaller Syncfusion.Windows.Forms.Tools controls (tabs, combo boxes, check box, labels, status bar, numeric field), built on WinForms.

Namespace Syncfusion.Windows.Forms.Tools

#Region "Tabs"
    Public Delegate Sub SelectedIndexChangingEventHandler(ByVal sender As Object, ByVal e As SelectedIndexChangingEventArgs)

    ''' <summary>
    ''' Announces a change of the selected tab; Cancel keeps the old one.
    ''' </summary>
    Public Class SelectedIndexChangingEventArgs
        Inherits CancelEventArgs

        Private mNewSelectedIndex As Integer

        Public Sub New(ByVal iNewSelectedIndex As Integer)
            mNewSelectedIndex = iNewSelectedIndex
        End Sub

        ''' <summary>
        ''' The index about to be selected.
        ''' </summary>
        Public ReadOnly Property NewSelectedIndex() As Integer
            Get
                Return mNewSelectedIndex
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The pages of a tab control in the order they were added.
    ''' </summary>
    Public Class TabPageAdvCollection
        Inherits List(Of TabPageAdv)
    End Class

    ''' <summary>
    ''' A page of a TabControlAdv; Text is the tab's caption.
    ''' </summary>
    Public Class TabPageAdv
        Inherits Panel

        Private mTabVisible As Boolean = True

        ''' <summary>
        ''' False hides the page's tab (the page keeps its index).
        ''' </summary>
        Public Property TabVisible() As Boolean
            Get
                Return mTabVisible
            End Get
            Set(ByVal value As Boolean)
                mTabVisible = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Public Property ThemesEnabled() As Boolean

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' A row of tabs over the selected page; pages join through Controls.Add.
    ''' </summary>
    Public Class TabControlAdv
        Inherits Control
        Implements ISupportInitialize

        Private mPages As New TabPageAdvCollection()
        Private mSelectedIndex As Integer = -1

        ''' <summary>
        ''' Raised before the selected page changes.
        ''' </summary>
        Public Event SelectedIndexChanging As SelectedIndexChangingEventHandler

        ''' <summary>
        ''' Raised after the selected page changed.
        ''' </summary>
        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        ''' <summary>
        ''' TabPages is a plain List here, so TabPages.Add only stores a page: the page does not
        ''' become a child control, gets no bounds and is never shown or selected. Only Controls.Add
        ''' goes through OnControlAdded. Syncfusion's TabPageAdvCollection.Add puts the page on the
        ''' control.
        ''' </summary>
        Public ReadOnly Property TabPages() As TabPageAdvCollection
            Get
                Return mPages
            End Get
        End Property

        ''' <summary>
        ''' Number of pages, hidden tabs included.
        ''' </summary>
        Public ReadOnly Property TabCount() As Integer
            Get
                Return mPages.Count
            End Get
        End Property

        ''' <summary>
        ''' Index of the shown page (-1: none).
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return mSelectedIndex
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= mPages.Count OrElse value = mSelectedIndex Then Return
                Dim lArgs As New SelectedIndexChangingEventArgs(value)
                RaiseEvent SelectedIndexChanging(Me, lArgs)
                If lArgs.Cancel Then Return
                mSelectedIndex = value
                ShowSelectedPage()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' BorderStyle and ThemesEnabled are only stored. OnPaint draws the same frame and tabs
        ''' whatever their values, whereas Syncfusion's TabControlAdv changes its border with
        ''' BorderStyle.
        ''' </summary>
        Public Property BorderStyle() As BorderStyle
        Public Property FocusOnTabClick() As Boolean
        Public Property ThemesEnabled() As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            PerformLayout()
        End Sub

        Private ReadOnly Property HeaderHeight() As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        ''' <summary>
        ''' The area below the tabs that the pages fill.
        ''' </summary>
        Public Overrides ReadOnly Property DisplayRectangle() As Rectangle
            Get
                Return New Rectangle(2, HeaderHeight + 2, Math.Max(0, ClientSize.Width - 4), Math.Max(0, ClientSize.Height - HeaderHeight - 4))
            End Get
        End Property

        ''' <summary>
        ''' Header rectangles of the pages (empty for hidden tabs).
        ''' </summary>
        Private Function TabBounds() As Rectangle()
            Dim lBounds(mPages.Count - 1) As Rectangle
            Dim lLeft As Integer = 2
            For lIndex As Integer = 0 To mPages.Count - 1
                If mPages(lIndex).TabVisible Then
                    Dim lWidth As Integer = TextRenderer.MeasureText(mPages(lIndex).Text, Font).Width + 16
                    lBounds(lIndex) = New Rectangle(lLeft, 2, lWidth, HeaderHeight - 2)
                    lLeft += lWidth
                End If
            Next
            Return lBounds
        End Function

        Private Sub ShowSelectedPage()
            For lIndex As Integer = 0 To mPages.Count - 1
                mPages(lIndex).Visible = (lIndex = mSelectedIndex)
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If Not TypeOf e.Control Is TabPageAdv OrElse mPages.Contains(CType(e.Control, TabPageAdv)) Then Return
            mPages.Add(CType(e.Control, TabPageAdv))
            e.Control.Bounds = DisplayRectangle
            If mSelectedIndex < 0 Then mSelectedIndex = 0
            ShowSelectedPage()
        End Sub

        Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If Not TypeOf e.Control Is TabPageAdv Then Return
            mPages.Remove(CType(e.Control, TabPageAdv))
            If mSelectedIndex >= mPages.Count Then mSelectedIndex = mPages.Count - 1
            ShowSelectedPage()
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            For Each lPage As TabPageAdv In mPages
                lPage.Bounds = DisplayRectangle
            Next
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim lBounds As Rectangle() = TabBounds()
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, HeaderHeight, ClientSize.Width - 1, ClientSize.Height - HeaderHeight - 1)
            For lIndex As Integer = 0 To mPages.Count - 1
                If lBounds(lIndex).IsEmpty Then Continue For
                Dim lRect As Rectangle = lBounds(lIndex)
                If lIndex = mSelectedIndex Then
                    e.Graphics.FillRectangle(SystemBrushes.Window, lRect)
                Else
                    lRect.Inflate(0, -1)
                    lRect.Offset(0, 1)
                    e.Graphics.FillRectangle(SystemBrushes.ControlLight, lRect)
                End If
                e.Graphics.DrawRectangle(SystemPens.ControlDark, lRect.X, lRect.Y, lRect.Width - 1, lRect.Height)
                TextRenderer.DrawText(e.Graphics, mPages(lIndex).Text, Font, lRect, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

        ''' <summary>
        ''' A click on a tab selects its page.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim lBounds As Rectangle() = TabBounds()
            For lIndex As Integer = 0 To mPages.Count - 1
                If lBounds(lIndex).Contains(e.Location) Then
                    SelectedIndex = lIndex
                    If FocusOnTabClick Then Focus()
                    Return
                End If
            Next
        End Sub
    End Class
#End Region

#Region "Combo boxes"
    ''' <summary>
    ''' Look of a combo box frame.
    ''' </summary>
    Public Enum ComboFlatStyle
        Standard
        Flat
        Popup
    End Enum

    ''' <summary>
    ''' A combo box whose drop-down is a list control the caller supplies (ListControl); the box
    ''' shows the list's selected item.
    ''' </summary>
    Public Class ComboBoxBase
        Inherits Control
        Implements ISupportInitialize

        Private mListControl As System.Windows.Forms.ListControl
        Private mDropDown As ToolStripDropDown

        ''' <summary>
        ''' Raised when the user picks an item.
        ''' </summary>
        Public Event SelectionChangeCommitted As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
        End Sub

        ''' <summary>
        ''' The list shown as drop-down (a ListBox).
        ''' </summary>
        Public Property ListControl() As System.Windows.Forms.ListControl
            Get
                Return mListControl
            End Get
            Set(ByVal value As System.Windows.Forms.ListControl)
                Dim lOld As ListBox = TryCast(mListControl, ListBox)
                If lOld IsNot Nothing Then
                    RemoveHandler lOld.SelectedIndexChanged, AddressOf List_SelectedIndexChanged
                    RemoveHandler lOld.MouseUp, AddressOf List_MouseUp
                    RemoveHandler lOld.KeyDown, AddressOf List_KeyDown
                End If
                mListControl = value
                Dim lNew As ListBox = TryCast(value, ListBox)
                If lNew IsNot Nothing Then
                    AddHandler lNew.SelectedIndexChanged, AddressOf List_SelectedIndexChanged
                    AddHandler lNew.MouseUp, AddressOf List_MouseUp
                    AddHandler lNew.KeyDown, AddressOf List_KeyDown
                End If
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' DropDownStyle is only stored. The box never offers a text field and always acts as a
        ''' drop-down list, while Syncfusion's ComboBoxBase lets the user type into its text box
        ''' when the style is DropDown.
        ''' </summary>
        Public Property DropDownStyle() As ComboBoxStyle = ComboBoxStyle.DropDownList
        Public Property FlatStyle() As ComboFlatStyle
        Public Property IgnoreThemeBackground() As Boolean
        ''' <summary>
        ''' Typing a character selects the next item starting with it.
        ''' </summary>
        Public Property MatchFirstCharacterOnly() As Boolean
        Public Property SuppressDropDownEvent() As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' The text shown: the list's selected item, else Text.
        ''' </summary>
        Private ReadOnly Property DisplayText() As String
            Get
                Dim lList As ListBox = TryCast(mListControl, ListBox)
                If lList IsNot Nothing AndAlso lList.SelectedItem IsNot Nothing Then Return lList.GetItemText(lList.SelectedItem)
                If lList IsNot Nothing Then Return ""
                Return Text
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim lButton As New Rectangle(ClientSize.Width - 18, 1, 17, ClientSize.Height - 2)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            ControlPaint.DrawComboButton(e.Graphics, lButton, If(Enabled, ButtonState.Normal, ButtonState.Inactive))
            Dim lText As New Rectangle(2, 1, ClientSize.Width - 22, ClientSize.Height - 2)
            TextRenderer.DrawText(e.Graphics, DisplayText, Font, lText, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            If Focused Then ControlPaint.DrawFocusRectangle(e.Graphics, lText)
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button = MouseButtons.Left Then ShowDropDown()
        End Sub

        ''' <summary>
        ''' Opens the list under the box.
        ''' </summary>
        Private Sub ShowDropDown()
            If mListControl Is Nothing OrElse Not Enabled Then Return
            If mDropDown IsNot Nothing AndAlso mDropDown.Visible Then
                mDropDown.Close()
                Return
            End If
            mDropDown = New ToolStripDropDown()
            mDropDown.Padding = Padding.Empty
            Dim lHeight As Integer = mListControl.Height
            Dim lList As ListBox = TryCast(mListControl, ListBox)
            If lList IsNot Nothing Then
                ' The list is drawn in the drop-down's font; it is high enough for its rows (one at least) and its border.
                lList.Font = mDropDown.Font
                lHeight = Math.Min(Math.Max(lList.PreferredHeight, lList.ItemHeight) + lList.Height - lList.ClientSize.Height, 300)
            End If
            Dim lHost As New ToolStripControlHost(mListControl)
            lHost.Margin = Padding.Empty
            lHost.AutoSize = False
            lHost.Size = New Size(Width, lHeight)
            mListControl.Visible = True
            mDropDown.Items.Add(lHost)
            mDropDown.Show(Me, New Point(0, Height))
            mListControl.Focus()
        End Sub

        ''' <summary>
        ''' Closes the list and reports the pick.
        ''' </summary>
        Private Sub Commit()
            If mDropDown IsNot Nothing Then mDropDown.Close()
            Invalidate()
            RaiseEvent SelectionChangeCommitted(Me, EventArgs.Empty)
        End Sub

        Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Invalidate()
        End Sub

        Private Sub List_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim lList As ListBox = CType(sender, ListBox)
            If lList.IndexFromPoint(e.Location) >= 0 Then Commit()
        End Sub

        Private Sub List_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                Commit()
            ElseIf e.KeyCode = Keys.Escape AndAlso mDropDown IsNot Nothing Then
                mDropDown.Close()
            End If
        End Sub

        Protected Overrides Function IsInputKey(ByVal iKeyData As Keys) As Boolean
            If iKeyData = Keys.Up OrElse iKeyData = Keys.Down Then Return True
            Return MyBase.IsInputKey(iKeyData)
        End Function

        ''' <summary>
        ''' Up and Down pick the neighbouring item; F4 and Alt+Down open the list.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Dim lList As ListBox = TryCast(mListControl, ListBox)
            If lList Is Nothing OrElse lList.Items.Count = 0 Then Return
            If e.KeyCode = Keys.F4 OrElse (e.KeyCode = Keys.Down AndAlso e.Alt) Then
                ShowDropDown()
            ElseIf e.KeyCode = Keys.Down AndAlso lList.SelectedIndex < lList.Items.Count - 1 Then
                lList.SelectedIndex += 1
                Commit()
            ElseIf e.KeyCode = Keys.Up AndAlso lList.SelectedIndex > 0 Then
                lList.SelectedIndex -= 1
                Commit()
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            Dim lList As ListBox = TryCast(mListControl, ListBox)
            If lList Is Nothing OrElse lList.Items.Count = 0 OrElse Char.IsControl(e.KeyChar) Then Return
            Dim lCount As Integer = lList.Items.Count
            For lStep As Integer = 1 To lCount
                Dim lIndex As Integer = (Math.Max(lList.SelectedIndex, -1) + lStep) Mod lCount
                If lList.GetItemText(lList.Items(lIndex)).StartsWith(e.KeyChar.ToString(), StringComparison.CurrentCultureIgnoreCase) Then
                    lList.SelectedIndex = lIndex
                    Commit()
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A combo box with its own item list (a WinForms ComboBox).
    ''' </summary>
    Public Class ComboBoxAdv
        Inherits ComboBox
        Implements ISupportInitialize

        Private mFlatStyle As ComboFlatStyle

        Public Shadows Property FlatStyle() As ComboFlatStyle
            Get
                Return mFlatStyle
            End Get
            Set(ByVal value As ComboFlatStyle)
                mFlatStyle = value
                ' Syncfusion's Popup style looks flat until the mouse hovers over the box. This
                ' stub has no such state, so Popup is drawn exactly like Flat.
                MyBase.FlatStyle = If(value = ComboFlatStyle.Standard, System.Windows.Forms.FlatStyle.Standard, System.Windows.Forms.FlatStyle.Flat)
            End Set
        End Property

        Public Property IgnoreThemeBackground() As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

#Region "Check box, labels, numeric field"
    ''' <summary>
    ''' A check box that can show an image per state instead of the box (ImageCheckBox).
    ''' </summary>
    Public Class CheckBoxAdv
        Inherits CheckBox
        Implements ISupportInitialize

        ''' <summary>
        ''' True when checked.
        ''' </summary>
        Public Property BoolValue() As Boolean
            Get
                Return Checked
            End Get
            Set(ByVal value As Boolean)
                Checked = value
            End Set
        End Property

        ''' <summary>
        ''' OnPaint uses only ImageCheckBox, the checked, unchecked, indeterminate and disabled
        ''' images, and StretchImage. The mouse-over images and the border, gradient and shadow
        ''' settings are only stored, so hovering changes nothing here, unlike Syncfusion's
        ''' CheckBoxAdv, which shows the mouse-over image.
        ''' </summary>
        Public Property ImageCheckBox() As Boolean
        Public Property CheckedImage() As Image
        Public Property UncheckedImage() As Image
        Public Property IndeterminateImage() As Image
        Public Property DisabledImage() As Image
        Public Property MouseOverCheckedImage() As Image
        Public Property MouseOverUncheckedImage() As Image
        Public Property MouseOverIndetermImage() As Image
        Public Property StretchImage() As Boolean
        Public Property Border3DStyle() As Border3DStyle
        Public Property BorderColor() As Color
        Public Property HotBorderColor() As Color
        Public Property GradientStart() As Color
        Public Property GradientEnd() As Color
        Public Property ShadowColor() As Color
        Public Property ShadowOffset() As Point
        Public Property ThemesEnabled() As Boolean
        Public Property CheckedInt() As Integer
        Public Property UncheckedInt() As Integer
        Public Property IndeterminateInt() As Integer
        Public Property CheckedString() As String
        Public Property UncheckedString() As String
        Public Property IndeterminateString() As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>
        ''' The image for the current state, or Nothing.
        ''' </summary>
        Private Function StateImage() As Image
            If Not Enabled AndAlso DisabledImage IsNot Nothing Then Return DisabledImage
            Select Case CheckState
                Case CheckState.Checked
                    Return CheckedImage
                Case CheckState.Indeterminate
                    Return If(IndeterminateImage, CheckedImage)
                Case Else
                    Return UncheckedImage
            End Select
        End Function

        Protected Overrides Sub OnCheckStateChanged(ByVal e As EventArgs)
            Invalidate()
            MyBase.OnCheckStateChanged(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim lImage As Image = If(ImageCheckBox, StateImage(), Nothing)
            If lImage Is Nothing Then
                MyBase.OnPaint(e)
                Return
            End If
            e.Graphics.Clear(BackColor)
            If StretchImage Then
                e.Graphics.DrawImage(lImage, ClientRectangle)
            Else
                e.Graphics.DrawImage(lImage, (ClientSize.Width - lImage.Width) \ 2, (ClientSize.Height - lImage.Height) \ 2, lImage.Width, lImage.Height)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A label on a gradient background with a 3D border on chosen sides.
    ''' </summary>
    Public Class GradientLabel
        Inherits Label

        Private mBackgroundColor As Syncfusion.Drawing.BrushInfo
        Private mBorderSides As Border3DSide = Border3DSide.All
        Private mBorderStyle As Border3DStyle = Border3DStyle.Flat

        Public Property BackgroundColor() As Syncfusion.Drawing.BrushInfo
            Get
                Return mBackgroundColor
            End Get
            Set(ByVal value As Syncfusion.Drawing.BrushInfo)
                mBackgroundColor = value
                Invalidate()
            End Set
        End Property

        Public Property BorderSides() As Border3DSide
            Get
                Return mBorderSides
            End Get
            Set(ByVal value As Border3DSide)
                mBorderSides = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Look of the border drawn on BorderSides.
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

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            MyBase.OnPaintBackground(e)
            If mBackgroundColor IsNot Nothing Then mBackgroundColor.FillRectangle(e.Graphics, ClientRectangle)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, mBorderStyle, mBorderSides)
        End Sub
    End Class

    ''' <summary>
    ''' A NumericUpDown with a border colour setting.
    ''' </summary>
    Public Class NumericUpDownExt
        Inherits NumericUpDown

        ''' <summary>
        ''' BorderColor and ThemesEnabled are only stored, and the box keeps the default
        ''' NumericUpDown border, unlike Syncfusion's NumericUpDownExt, which draws its border in
        ''' BorderColor.
        ''' </summary>
        Public Property BorderColor() As Color
        Public Property ThemesEnabled() As Boolean

        ''' <summary>
        ''' Stored only: Mono draws a right-aligned value of a narrow box outside its field, so the value stays left-aligned.
        ''' </summary>
        Public Shadows Property TextAlign() As HorizontalAlignment
    End Class
#End Region

#Region "Status bar"
    ''' <summary>
    ''' A panel of a StatusBarAdv; paints its Text and its border.
    ''' </summary>
    Public Class StatusBarAdvPanel
        Inherits Panel

        Private mBorder3DStyle As Border3DStyle = Border3DStyle.Etched
        Private mBorderColor As Color = SystemColors.ControlDark
        Private mBorderStyle As BorderStyle = BorderStyle.None

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Border3DStyle() As Border3DStyle
            Get
                Return mBorder3DStyle
            End Get
            Set(ByVal value As Border3DStyle)
                mBorder3DStyle = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return mBorderColor
            End Get
            Set(ByVal value As Color)
                mBorderColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' FixedSingle: a line in BorderColor; Fixed3D: a border in Border3DStyle.
        ''' </summary>
        Public Shadows Property BorderStyle() As BorderStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                mBorderStyle = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            Select Case mBorderStyle
                Case BorderStyle.FixedSingle
                    ControlPaint.DrawBorder(e.Graphics, ClientRectangle, mBorderColor, ButtonBorderStyle.Solid)
                Case BorderStyle.Fixed3D
                    ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, mBorder3DStyle)
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' A status bar that lines up its StatusBarAdvPanel children from left to right.
    ''' </summary>
    Public Class StatusBarAdv
        Inherits Panel
        Implements ISupportInitialize

        Private mBackgroundColor As Syncfusion.Drawing.BrushInfo
        Private mBorder3DStyle As Border3DStyle = Border3DStyle.Flat
        Private mBorderColor As Color = Color.Transparent
        Private mBorderSides As Border3DSide = Border3DSide.All
        Private mSpacing As New Size(2, 0)

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>
        ''' The panels in the order they were added.
        ''' </summary>
        Public ReadOnly Property Panels() As List(Of StatusBarAdvPanel)
            Get
                Dim lPanels As New List(Of StatusBarAdvPanel)
                For Each lControl As Control In Controls
                    If TypeOf lControl Is StatusBarAdvPanel Then lPanels.Add(CType(lControl, StatusBarAdvPanel))
                Next
                Return lPanels
            End Get
        End Property

        ''' <summary>
        ''' Appends iPanel on the right.
        ''' </summary>
        Public Sub AddPanel(ByVal iPanel As StatusBarAdvPanel)
            Controls.Add(iPanel)
        End Sub

        Public Property BackgroundColor() As Syncfusion.Drawing.BrushInfo
            Get
                Return mBackgroundColor
            End Get
            Set(ByVal value As Syncfusion.Drawing.BrushInfo)
                mBackgroundColor = value
                Invalidate()
            End Set
        End Property

        Public Property Border3DStyle() As Border3DStyle
            Get
                Return mBorder3DStyle
            End Get
            Set(ByVal value As Border3DStyle)
                mBorder3DStyle = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return mBorderColor
            End Get
            Set(ByVal value As Color)
                mBorderColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Sides that get a border.
        ''' </summary>
        Public Property BorderSides() As Border3DSide
            Get
                Return mBorderSides
            End Get
            Set(ByVal value As Border3DSide)
                mBorderSides = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Gap between panels (Width).
        ''' </summary>
        Public Property Spacing() As Size
            Get
                Return mSpacing
            End Get
            Set(ByVal value As Size)
                mSpacing = value
                PerformLayout()
            End Set
        End Property

        ''' <summary>
        ''' Area the panels are laid out in; empty: the whole bar.
        ''' </summary>
        Public Property CustomLayoutBounds() As Rectangle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            Dim lArea As Rectangle = If(CustomLayoutBounds.Width > 0 AndAlso CustomLayoutBounds.Height > 0, CustomLayoutBounds, DisplayRectangle)
            Dim lLeft As Integer = lArea.Left
            For Each lPanel As StatusBarAdvPanel In Panels
                If Not lPanel.Visible Then Continue For
                lPanel.SetBounds(lLeft, lArea.Top, lPanel.Width, lArea.Height)
                lLeft += lPanel.Width + mSpacing.Width
            Next
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            MyBase.OnPaintBackground(e)
            If mBackgroundColor IsNot Nothing Then mBackgroundColor.FillRectangle(e.Graphics, ClientRectangle)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, mBorder3DStyle, mBorderSides)
        End Sub
    End Class
#End Region

#Region "Declared only"
    ''' <summary>
    ''' Wizard frame; the code only declares fields of it.
    ''' </summary>
    Public Class WizardContainer
        Inherits Panel
    End Class

    ''' <summary>
    ''' Wizard page; the code only declares fields of it.
    ''' </summary>
    Public Class WizardPage
        Inherits Panel
    End Class
#End Region

End Namespace

