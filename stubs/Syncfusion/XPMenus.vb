' Stand-in for Syncfusion.Windows.Forms.Tools.XPMenus (menus, toolbars and context menus), built on WinForms ToolStrips.
Imports System.Collections.Specialized
Imports System.IO

Namespace Syncfusion.Windows.Forms.Tools.XPMenus

    Public Delegate Sub BarItemClickedEventHandler(ByVal sender As Object, ByVal e As BarItemClickedEventArgs)

    ''' <summary>
    ''' Look of a bar; the bit IsMainMenu marks the form's main menu.
    ''' </summary>
    <Flags()> Public Enum BarStyle
        None = 0
        IsMainMenu = 2
    End Enum

    ''' <summary>
    ''' Names the item the user activated.
    ''' </summary>
    Public Class BarItemClickedEventArgs
        Inherits EventArgs

        Private mClickedBarItem As BarItem

        Public Sub New(ByVal iItem As BarItem)
            mClickedBarItem = iItem
        End Sub

        ''' <summary>
        ''' The activated item.
        ''' </summary>
        Public ReadOnly Property ClickedBarItem() As BarItem
            Get
                Return mClickedBarItem
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Indexes before which a separator is drawn.
    ''' </summary>
    Public Class IntList
        Inherits List(Of Integer)
    End Class

    ''' <summary>
    ''' An ordered list of bar items; one item may sit in several lists.
    ''' </summary>
    Public Class BarItems
        Implements IEnumerable

        Private mList As New List(Of BarItem)
        Private mManager As MainFrameBarManager

        ''' <summary>
        ''' Raised when items are added or removed.
        ''' </summary>
        Friend Event Changed As EventHandler

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A list whose items report their clicks to iManager.
        ''' </summary>
        Friend Sub New(ByVal iManager As MainFrameBarManager)
            mManager = iManager
        End Sub

        ''' <summary>
        ''' The manager that new items report to.
        ''' </summary>
        Friend Property Manager() As MainFrameBarManager
            Get
                Return mManager
            End Get
            Set(ByVal value As MainFrameBarManager)
                mManager = value
                For Each lItem As BarItem In mList
                    If lItem.Manager Is Nothing Then lItem.Manager = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Appends iItem and returns its index.
        ''' </summary>
        Public Function Add(ByVal iItem As BarItem) As Integer
            mList.Add(iItem)
            If mManager IsNot Nothing AndAlso iItem IsNot Nothing AndAlso iItem.Manager Is Nothing Then iItem.Manager = mManager
            RaiseEvent Changed(Me, EventArgs.Empty)
            Return mList.Count - 1
        End Function

        ''' <summary>
        ''' Appends all of iItems.
        ''' </summary>
        Public Sub AddRange(ByVal iItems As BarItem())
            For Each lItem As BarItem In iItems
                Add(lItem)
            Next
        End Sub

        ''' <summary>
        ''' Takes iItem out of this list only.
        ''' </summary>
        Public Sub Remove(ByVal iItem As BarItem)
            If mList.Remove(iItem) Then RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As BarItem
            Get
                Return mList(iIndex)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A command of a menu or toolbar. Its WinForms items ("views") are made per container and
    ''' follow the item's state.
    ''' </summary>
    Public Class BarItem
        Inherits Component

#Region "Fields"
        Private mText As String = ""
        Private mID As String = ""
        Private mImageIndex As Integer = -1
        Private mImageList As ImageList
        Private mLargeImageList As ImageList
        Private mEnabled As Boolean = True
        Private mVisible As Boolean = True
        Private mChecked As Boolean
        Private mShortcut As Shortcut = Shortcut.None
        Private mShortcutText As String = ""
        Private mTooltip As String = ""
        Private mCustomTextFont As Font
        Private mManager As MainFrameBarManager
        ''' <summary>The WinForms items now showing this item.</summary>
        Private mViews As New List(Of ToolStripItem)
#End Region

        ''' <summary>
        ''' Raised with sender = this item when it is activated.
        ''' </summary>
        Public Event Click As EventHandler

#Region "Constructors"
        Public Sub New()
        End Sub

        Public Sub New(ByVal iText As String)
            mText = iText
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Caption; "-" makes the item a separator in menus.
        ''' </summary>
        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' Name by which the handlers tell the items apart.
        ''' </summary>
        Public Property ID() As String
            Get
                Return mID
            End Get
            Set(ByVal value As String)
                mID = value
            End Set
        End Property

        ''' <summary>
        ''' Index into ImageList, or into the manager's ImageList when the item has none.
        ''' </summary>
        Public Property ImageIndex() As Integer
            Get
                Return mImageIndex
            End Get
            Set(ByVal value As Integer)
                mImageIndex = value
                UpdateViews()
            End Set
        End Property

        Public Property ImageList() As ImageList
            Get
                Return mImageList
            End Get
            Set(ByVal value As ImageList)
                mImageList = value
                UpdateViews()
            End Set
        End Property

        Public Property LargeImageList() As ImageList
            Get
                Return mLargeImageList
            End Get
            Set(ByVal value As ImageList)
                mLargeImageList = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                mEnabled = value
                UpdateViews()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                UpdateViews()
            End Set
        End Property

        Public Property Checked() As Boolean
            Get
                Return mChecked
            End Get
            Set(ByVal value As Boolean)
                mChecked = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' Key that activates the item on the manager's form; None for none.
        ''' </summary>
        Public Property Shortcut() As Shortcut
            Get
                Return mShortcut
            End Get
            Set(ByVal value As Shortcut)
                mShortcut = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' Text shown for the shortcut (the key's name when empty).
        ''' </summary>
        Public Property ShortcutText() As String
            Get
                Return mShortcutText
            End Get
            Set(ByVal value As String)
                mShortcutText = If(value, "")
                UpdateViews()
            End Set
        End Property

        Public Property Tooltip() As String
            Get
                Return mTooltip
            End Get
            Set(ByVal value As String)
                mTooltip = If(value, "")
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' Font of the caption (the bar's font when Nothing).
        ''' </summary>
        Public Property CustomTextFont() As Font
            Get
                Return mCustomTextFont
            End Get
            Set(ByVal value As Font)
                mCustomTextFont = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' Customisation category; stored only.
        ''' </summary>
        Public Property CategoryIndex() As Integer

        ''' <summary>
        ''' Stored only: the state is always shown at once.
        ''' </summary>
        Public Property UpdateUIOnAppIdle() As Boolean

        ''' <summary>
        ''' The manager told of this item's activations.
        ''' </summary>
        Friend Property Manager() As MainFrameBarManager
            Get
                Return mManager
            End Get
            Set(ByVal value As MainFrameBarManager)
                mManager = value
                UpdateViews()
            End Set
        End Property
#End Region

#Region "Activation"
        ''' <summary>
        ''' Raises Click and the manager's ItemClicked.
        ''' </summary>
        Public Sub PerformClick()
            If Not mEnabled Then Return
            RaiseEvent Click(Me, EventArgs.Empty)
            If mManager IsNot Nothing Then mManager.OnItemClicked(Me)
        End Sub

        Private Sub View_Click(ByVal sender As Object, ByVal e As EventArgs)
            PerformClick()
        End Sub
#End Region

#Region "Views"
        ''' <summary>
        ''' The item's image, or Nothing.
        ''' </summary>
        Friend Function GetImage() As Image
            Dim lList As ImageList = mImageList
            If lList Is Nothing AndAlso mManager IsNot Nothing Then lList = mManager.ImageList
            If lList Is Nothing OrElse mImageIndex < 0 OrElse mImageIndex >= lList.Images.Count Then Return Nothing
            Return lList.Images(mImageIndex)
        End Function

        ''' <summary>
        ''' Makes a WinForms item for a toolbar (iOnToolbar) or a drop-down menu.
        ''' </summary>
        Friend Overridable Function CreateView(ByVal iOnToolbar As Boolean) As ToolStripItem
            Dim lView As ToolStripItem
            If iOnToolbar Then
                lView = New ToolStripButton()
            Else
                lView = New ToolStripMenuItem()
            End If
            AddHandler lView.Click, AddressOf View_Click
            Return AddView(lView)
        End Function

        ''' <summary>
        ''' Registers iView as showing this item and gives it the current state.
        ''' </summary>
        Friend Function AddView(ByVal iView As ToolStripItem) As ToolStripItem
            iView.Tag = Me
            mViews.Add(iView)
            ApplyState(iView)
            Return iView
        End Function

        ''' <summary>
        ''' Forgets iView (its menu is gone).
        ''' </summary>
        Friend Overridable Sub RemoveView(ByVal iView As ToolStripItem)
            mViews.Remove(iView)
        End Sub

        ''' <summary>
        ''' Shows the current state on every view.
        ''' </summary>
        Protected Sub UpdateViews()
            For Each lView As ToolStripItem In mViews.ToArray()
                ApplyState(lView)
            Next
        End Sub

        ''' <summary>
        ''' Copies the state onto iView.
        ''' </summary>
        Protected Overridable Sub ApplyState(ByVal iView As ToolStripItem)
            Dim lImage As Image = GetImage()
            iView.Enabled = mEnabled
            iView.Available = mVisible
            iView.ToolTipText = If(mTooltip <> "" OrElse TypeOf iView Is ToolStripMenuItem, mTooltip, mText)
            If mCustomTextFont IsNot Nothing AndAlso Not iView.IsOnDropDown Then iView.Font = mCustomTextFont
            If TypeOf iView Is ToolStripMenuItem Then
                Dim lMenuItem As ToolStripMenuItem = CType(iView, ToolStripMenuItem)
                lMenuItem.Text = mText
                lMenuItem.Image = lImage
                lMenuItem.Checked = mChecked
                Dim lKeys As String = mShortcutText
                If lKeys = "" AndAlso mShortcut <> Shortcut.None Then lKeys = TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(CType(mShortcut, Keys))
                lMenuItem.ShortcutKeyDisplayString = lKeys
                lMenuItem.ShowShortcutKeys = lKeys <> ""
            ElseIf TypeOf iView Is ToolStripComboBox Then
                ' the combo item shows its own value
            Else
                ' a toolbar button shows its text without an access key: Alt and a letter open the main menu
                iView.Text = mText.Replace("&", "")
                iView.Image = lImage
                If lImage IsNot Nothing AndAlso Not IsBlank(lImage) Then
                    iView.DisplayStyle = ToolStripItemDisplayStyle.Image
                Else
                    iView.DisplayStyle = ToolStripItemDisplayStyle.Text
                End If
                If TypeOf iView Is ToolStripButton Then CType(iView, ToolStripButton).Checked = mChecked
            End If
        End Sub

        ''' <summary>
        ''' True when every pixel of iImage is transparent (a placeholder): the button shows its text instead.
        ''' </summary>
        Private Shared Function IsBlank(ByVal iImage As Image) As Boolean
            Dim lBitmap As Bitmap = TryCast(iImage, Bitmap)
            If lBitmap Is Nothing Then Return False
            For lX As Integer = 0 To lBitmap.Width - 1
                For lY As Integer = 0 To lBitmap.Height - 1
                    If lBitmap.GetPixel(lX, lY).A <> 0 Then Return False
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Fills iTarget with views of iItems, a separator before each index in iSeparators and
        ''' for each item whose text is "-".
        ''' </summary>
        Friend Shared Sub FillViews(ByVal iTarget As ToolStripItemCollection, ByVal iItems As BarItems, ByVal iSeparators As IntList, ByVal iOnToolbar As Boolean)
            For lIndex As Integer = 0 To iItems.Count - 1
                Dim lItem As BarItem = iItems(lIndex)
                If lItem Is Nothing Then Continue For
                If lItem.Text = "-" Then
                    iTarget.Add(New ToolStripSeparator())
                    Continue For
                End If
                If lIndex > 0 AndAlso iSeparators IsNot Nothing AndAlso iSeparators.Contains(lIndex) Then iTarget.Add(New ToolStripSeparator())
                iTarget.Add(lItem.CreateView(iOnToolbar))
            Next
        End Sub

        ''' <summary>
        ''' Detaches all views in iTarget (and their sub-menus) from their items and empties it.
        ''' </summary>
        Friend Shared Sub ReleaseViews(ByVal iTarget As ToolStripItemCollection)
            For Each lView As ToolStripItem In iTarget
                If TypeOf lView Is ToolStripDropDownItem Then ReleaseViews(CType(lView, ToolStripDropDownItem).DropDownItems)
                If TypeOf lView.Tag Is BarItem Then CType(lView.Tag, BarItem).RemoveView(lView)
            Next
            iTarget.Clear()
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' An item that opens a sub-menu of further items.
    ''' </summary>
    Public Class ParentBarItem
        Inherits BarItem

        Private mItems As New BarItems()
        Private mSeparatorIndices As New IntList()

        ''' <summary>
        ''' Raised just before the sub-menu opens.
        ''' </summary>
        Public Event Popup As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal iText As String)
            MyBase.New(iText)
        End Sub

        ''' <summary>
        ''' The items of the sub-menu.
        ''' </summary>
        Public ReadOnly Property Items() As BarItems
            Get
                Return mItems
            End Get
        End Property

        ''' <summary>
        ''' Indexes of items that begin a group (a separator is drawn before them).
        ''' </summary>
        Public ReadOnly Property SeparatorIndices() As IntList
            Get
                Return mSeparatorIndices
            End Get
        End Property

        ''' <summary>
        ''' Stored only.
        ''' </summary>
        Public Property Style() As Syncfusion.Windows.Forms.VisualStyle

        ''' <summary>
        ''' Raises Popup.
        ''' </summary>
        Friend Sub OnPopup()
            RaiseEvent Popup(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Fills iTarget afresh with the sub-menu's items.
        ''' </summary>
        Friend Sub FillDropDown(ByVal iTarget As ToolStripItemCollection)
            ReleaseViews(iTarget)
            FillViews(iTarget, mItems, mSeparatorIndices, False)
        End Sub

        Friend Overrides Function CreateView(ByVal iOnToolbar As Boolean) As ToolStripItem
            Dim lView As ToolStripDropDownItem
            If iOnToolbar Then
                lView = New ToolStripDropDownButton()
            Else
                lView = New ToolStripMenuItem()
            End If
            FillDropDown(lView.DropDownItems)
            AddHandler lView.DropDownOpening, AddressOf View_DropDownOpening
            Return AddView(lView)
        End Function

        Private Sub View_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            OnPopup()
            FillDropDown(CType(sender, ToolStripDropDownItem).DropDownItems)
        End Sub
    End Class

    ''' <summary>
    ''' A toolbar button with a drop-down part that shows a popup container.
    ''' </summary>
    Public Class DropDownBarItem
        Inherits ParentBarItem

        Private mPopupControlContainer As Syncfusion.Windows.Forms.PopupControlContainer

        ''' <summary>
        ''' Raised when the drop-down part is pressed, before the container is shown.
        ''' </summary>
        Public Event Selected As EventHandler

        ''' <summary>
        ''' The container the drop-down part shows.
        ''' </summary>
        Public Property PopupControlContainer() As Syncfusion.Windows.Forms.PopupControlContainer
            Get
                Return mPopupControlContainer
            End Get
            Set(ByVal value As Syncfusion.Windows.Forms.PopupControlContainer)
                mPopupControlContainer = value
            End Set
        End Property

        Friend Overrides Function CreateView(ByVal iOnToolbar As Boolean) As ToolStripItem
            If Not iOnToolbar Then Return CreatePlainView()
            Dim lView As New ToolStripSplitButton()
            AddHandler lView.ButtonClick, AddressOf View_ButtonClick
            AddHandler lView.DropDownOpening, AddressOf View_DropDownOpening
            Return AddView(lView)
        End Function

        ''' <summary>
        ''' A plain menu entry that activates the item.
        ''' </summary>
        Private Function CreatePlainView() As ToolStripItem
            Dim lView As New ToolStripMenuItem()
            AddHandler lView.Click, AddressOf View_ButtonClick
            Return AddView(lView)
        End Function

        Private Sub View_ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            PerformClick()
        End Sub

        Private Sub View_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            If Not Enabled Then Return
            RaiseEvent Selected(Me, EventArgs.Empty)
            Dim lView As ToolStripItem = CType(sender, ToolStripItem)
            If mPopupControlContainer Is Nothing OrElse lView.Owner Is Nothing Then Return
            mPopupControlContainer.ShowPopup(lView.Owner.PointToScreen(New Point(lView.Bounds.Left, lView.Bounds.Bottom)))
        End Sub
    End Class

    ''' <summary>
    ''' A combo box on a toolbar: a choice list and the current text.
    ''' </summary>
    Public Class ComboBoxBarItem
        Inherits BarItem

        Private mChoiceList As New StringCollection()
        Private mTextBoxValue As String = ""
        Private mListBox As ListBox
        Private mMinWidth As Integer
        Private mMinDropDownWidth As Integer
        Private mUpdating As Boolean

        ''' <summary>
        ''' The values offered (unless ListBox is set).
        ''' </summary>
        Public ReadOnly Property ChoiceList() As StringCollection
            Get
                Return mChoiceList
            End Get
        End Property

        ''' <summary>
        ''' The current text.
        ''' </summary>
        Public Property TextBoxValue() As String
            Get
                Return mTextBoxValue
            End Get
            Set(ByVal value As String)
                mTextBoxValue = If(value, "")
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' Whether the user may type a value.
        ''' </summary>
        Public Property Editable() As Boolean

        Public Property MinWidth() As Integer
            Get
                Return mMinWidth
            End Get
            Set(ByVal value As Integer)
                mMinWidth = value
                UpdateViews()
            End Set
        End Property

        Public Property MinDropDownWidth() As Integer
            Get
                Return mMinDropDownWidth
            End Get
            Set(ByVal value As Integer)
                mMinDropDownWidth = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>
        ''' A list whose items are offered instead of ChoiceList.
        ''' </summary>
        Public Property ListBox() As ListBox
            Get
                Return mListBox
            End Get
            Set(ByVal value As ListBox)
                mListBox = value
                UpdateViews()
            End Set
        End Property

        Friend Overrides Function CreateView(ByVal iOnToolbar As Boolean) As ToolStripItem
            Dim lView As New ToolStripComboBox()
            lView.AutoSize = False
            AddHandler lView.DropDown, AddressOf View_DropDown
            AddHandler lView.SelectedIndexChanged, AddressOf View_Commit
            AddHandler lView.KeyDown, AddressOf View_KeyDown
            Return AddView(lView)
        End Function

        Protected Overrides Sub ApplyState(ByVal iView As ToolStripItem)
            MyBase.ApplyState(iView)
            If Not TypeOf iView Is ToolStripComboBox Then Return
            Dim lCombo As ToolStripComboBox = CType(iView, ToolStripComboBox)
            mUpdating = True
            Try
                lCombo.DropDownStyle = ComboBoxStyle.DropDown
                lCombo.Width = If(mMinWidth > 0, mMinWidth, 100)
                lCombo.DropDownWidth = Math.Max(lCombo.Width, mMinDropDownWidth)
                FillChoices(lCombo)
                lCombo.Text = mTextBoxValue
            Finally
                mUpdating = False
            End Try
        End Sub

        ''' <summary>
        ''' Puts the offered values into iCombo.
        ''' </summary>
        Private Sub FillChoices(ByVal iCombo As ToolStripComboBox)
            Dim lChoices As New List(Of Object)
            If mListBox IsNot Nothing Then
                For Each lEntry As Object In mListBox.Items
                    lChoices.Add(lEntry)
                Next
            Else
                For Each lEntry As String In mChoiceList
                    lChoices.Add(lEntry)
                Next
            End If
            iCombo.Items.Clear()
            iCombo.Items.AddRange(lChoices.ToArray())
        End Sub

        Private Sub View_DropDown(ByVal sender As Object, ByVal e As EventArgs)
            Dim lCombo As ToolStripComboBox = CType(sender, ToolStripComboBox)
            mUpdating = True
            Try
                Dim lText As String = lCombo.Text
                FillChoices(lCombo)
                lCombo.Text = lText
            Finally
                mUpdating = False
            End Try
        End Sub

        Private Sub View_Commit(ByVal sender As Object, ByVal e As EventArgs)
            If mUpdating Then Return
            Dim lCombo As ToolStripComboBox = CType(sender, ToolStripComboBox)
            If lCombo.SelectedItem Is Nothing Then Return
            Commit(lCombo.SelectedItem.ToString())
        End Sub

        Private Sub View_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Return
            e.Handled = True
            Commit(CType(sender, ToolStripComboBox).Text)
        End Sub

        ''' <summary>
        ''' Takes iValue as the new value and activates the item.
        ''' </summary>
        Private Sub Commit(ByVal iValue As String)
            mTextBoxValue = iValue
            UpdateViews()
            PerformClick()
        End Sub
    End Class

    ''' <summary>
    ''' A list item of a bar; the code declares it only.
    ''' </summary>
    Public Class ListBarItem
        Inherits BarItem
    End Class

    ''' <summary>
    ''' The bars of a manager.
    ''' </summary>
    Public Class BarCollection
        Inherits List(Of Bar)

        ''' <summary>
        ''' Appends iBar and returns its index.
        ''' </summary>
        Public Shadows Function Add(ByVal iBar As Bar) As Integer
            MyBase.Add(iBar)
            Return Count - 1
        End Function
    End Class

    ''' <summary>
    ''' A toolbar or the main menu of a form (a ToolStrip or MenuStrip once the manager is set up).
    ''' </summary>
    Public Class Bar

        Private mManager As MainFrameBarManager
        Private mBarName As String = ""
        Private mCaption As String = ""
        Private mItems As New BarItems()
        Private mSeparatorIndices As New IntList()
        Private mStrip As ToolStrip

        Public Sub New(ByVal iManager As MainFrameBarManager, ByVal iName As String)
            mBarName = iName
            mCaption = iName
            Manager = iManager
            AddHandler mItems.Changed, AddressOf Items_Changed
        End Sub

        Public Property BarName() As String
            Get
                Return mBarName
            End Get
            Set(ByVal value As String)
                mBarName = value
                If mStrip IsNot Nothing Then mStrip.Name = value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal value As String)
                mCaption = value
                If mStrip IsNot Nothing Then mStrip.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Style bits; IsMainMenu makes the bar the form's menu.
        ''' </summary>
        Public Property BarStyle() As BarStyle

        ''' <summary>
        ''' Stored only.
        ''' </summary>
        Public Property AllowCustomizing() As Boolean

        Public ReadOnly Property Items() As BarItems
            Get
                Return mItems
            End Get
        End Property

        Public ReadOnly Property SeparatorIndices() As IntList
            Get
                Return mSeparatorIndices
            End Get
        End Property

        Public Property Manager() As MainFrameBarManager
            Get
                Return mManager
            End Get
            Set(ByVal value As MainFrameBarManager)
                mManager = value
                mItems.Manager = value
            End Set
        End Property

        ''' <summary>
        ''' True for the main menu.
        ''' </summary>
        Friend ReadOnly Property IsMainMenu() As Boolean
            Get
                Return (CInt(Me.BarStyle) And CInt(XPMenus.BarStyle.IsMainMenu)) <> 0
            End Get
        End Property

        ''' <summary>
        ''' The WinForms strip of the bar, made on first use.
        ''' </summary>
        Friend Function GetStrip() As ToolStrip
            If mStrip Is Nothing Then
                If IsMainMenu Then
                    mStrip = New MenuStrip()
                Else
                    mStrip = New ToolStrip()
                    mStrip.GripStyle = ToolStripGripStyle.Hidden
                End If
                mStrip.Name = mBarName
                mStrip.Text = mCaption
                mStrip.Dock = DockStyle.Top
                If mManager IsNot Nothing AndAlso mManager.Font IsNot Nothing Then mStrip.Font = mManager.Font
                Rebuild()
            End If
            Return mStrip
        End Function

        ''' <summary>
        ''' Makes the strip's items afresh from Items.
        ''' </summary>
        Private Sub Rebuild()
            BarItem.ReleaseViews(mStrip.Items)
            BarItem.FillViews(mStrip.Items, mItems, mSeparatorIndices, Not IsMainMenu)
        End Sub

        Private Sub Items_Changed(ByVal sender As Object, ByVal e As EventArgs)
            If mStrip IsNot Nothing Then Rebuild()
        End Sub
    End Class

    ''' <summary>
    ''' Puts the bars on its form, reports every activated item through ItemClicked and handles the
    ''' items' shortcut keys.
    ''' </summary>
    Public Class MainFrameBarManager
        Inherits Component
        Implements ISupportInitialize

#Region "Fields"
        Private mBars As New BarCollection()
        Private mCategories As New StringCollection()
        Private mItems As BarItems
        Private mForm As Form
        Private mImageList As ImageList
        Private mInitializing As Boolean
        Private mAttached As Boolean
#End Region

        ''' <summary>
        ''' Raised with the item the user activated.
        ''' </summary>
        Public Event ItemClicked As BarItemClickedEventHandler

        Public Sub New(ByVal iContainer As IContainer, ByVal iForm As Form)
            mItems = New BarItems(Me)
            If iContainer IsNot Nothing Then iContainer.Add(Me)
            mForm = iForm
        End Sub

#Region "Properties"
        Public ReadOnly Property Bars() As BarCollection
            Get
                Return mBars
            End Get
        End Property

        ''' <summary>
        ''' Customisation categories; stored only.
        ''' </summary>
        Public ReadOnly Property Categories() As StringCollection
            Get
                Return mCategories
            End Get
        End Property

        ''' <summary>
        ''' The items whose activations and shortcuts the manager reports.
        ''' </summary>
        Public ReadOnly Property Items() As BarItems
            Get
                Return mItems
            End Get
        End Property

        ''' <summary>
        ''' The form the bars sit on.
        ''' </summary>
        Public Property Form() As Form
            Get
                Return mForm
            End Get
            Set(ByVal value As Form)
                mForm = value
                If Not mInitializing Then Attach()
            End Set
        End Property

        ''' <summary>
        ''' Images of the items that have no image list of their own.
        ''' </summary>
        Public Property ImageList() As ImageList
            Get
                Return mImageList
            End Get
            Set(ByVal value As ImageList)
                mImageList = value
                For Each lItem As BarItem In mItems
                    lItem.ImageIndex = lItem.ImageIndex
                Next
            End Set
        End Property

        Public Property LargeImageList() As ImageList
        Public Property Font() As Font
        Public Property Style() As Syncfusion.Windows.Forms.VisualStyle
        Public Property BarPositionInfo() As MemoryStream
        Public Property CurrentBaseFormType() As String
        Public Property ResetCustomization() As Boolean
        Public Property EnableCustomizing() As Boolean
        Public Property AllowUserRenaming() As Boolean
        Public Property ShowItemsInCustomizationDialog() As Boolean
#End Region

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInitializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInitializing = False
            Attach()
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Puts the bars on the form (main menu on top) and listens to its keys; once.
        ''' </summary>
        Private Sub Attach()
            If mAttached OrElse mForm Is Nothing Then Return
            mAttached = True
            For lIndex As Integer = mBars.Count - 1 To 0 Step -1
                If Not mBars(lIndex).IsMainMenu Then mForm.Controls.Add(mBars(lIndex).GetStrip())
            Next
            For Each lBar As Bar In mBars
                If lBar.IsMainMenu Then
                    Dim lStrip As ToolStrip = lBar.GetStrip()
                    mForm.Controls.Add(lStrip)
                    mForm.MainMenuStrip = CType(lStrip, MenuStrip)
                End If
            Next
            mForm.KeyPreview = True
            AddHandler mForm.KeyDown, AddressOf Form_KeyDown
        End Sub

        ''' <summary>
        ''' Activates the enabled item whose shortcut is the pressed key.
        ''' </summary>
        Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyData = Keys.None Then Return
            For Each lItem As BarItem In mItems
                If lItem.Shortcut <> Shortcut.None AndAlso CType(lItem.Shortcut, Keys) = e.KeyData AndAlso lItem.Enabled Then
                    e.Handled = True
                    e.SuppressKeyPress = True
                    lItem.PerformClick()
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Raises ItemClicked for iItem.
        ''' </summary>
        Friend Sub OnItemClicked(ByVal iItem As BarItem)
            RaiseEvent ItemClicked(Me, New BarItemClickedEventArgs(iItem))
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A context menu: the items of ParentBarItem, shown as a fresh ContextMenuStrip each time.
    ''' </summary>
    Public Class PopupMenu
        Inherits Component

        Private Shared mLastStrip As ContextMenuStrip

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Holds the menu's items.
        ''' </summary>
        Public Property ParentBarItem() As ParentBarItem

        ''' <summary>
        ''' Shows the menu at iLocation in iControl's client coordinates.
        ''' </summary>
        Friend Sub Show(ByVal iControl As Control, ByVal iLocation As Point)
            If ParentBarItem Is Nothing Then Return
            If mLastStrip IsNot Nothing Then
                BarItem.ReleaseViews(mLastStrip.Items)
                mLastStrip.Dispose()
            End If
            mLastStrip = New ContextMenuStrip()
            ParentBarItem.OnPopup()
            ParentBarItem.FillDropDown(mLastStrip.Items)
            If mLastStrip.Items.Count > 0 Then mLastStrip.Show(iControl, iLocation)
        End Sub
    End Class

    ''' <summary>
    ''' Assigns context menus to controls: the control's ContextMenu becomes a placeholder that,
    ''' when shown, shows the menu assigned at that moment.
    ''' </summary>
    Public Class PopupMenusManager
        Inherits Component

        Private mMenus As New Dictionary(Of Control, PopupMenu)
        Private mPlaceholders As New Dictionary(Of Control, MenuPlaceholder)

        Public Sub New(ByVal iContainer As IContainer)
            If iContainer IsNot Nothing Then iContainer.Add(Me)
        End Sub

        ''' <summary>
        ''' Gives iControl the context menu iMenu (Nothing: none).
        ''' </summary>
        Public Sub SetXPContextMenu(ByVal iControl As Control, ByVal iMenu As PopupMenu)
            If iControl Is Nothing Then Return
            If iMenu Is Nothing Then
                mMenus.Remove(iControl)
                If mPlaceholders.ContainsKey(iControl) AndAlso iControl.ContextMenu Is mPlaceholders(iControl) Then iControl.ContextMenu = Nothing
                Return
            End If
            mMenus(iControl) = iMenu
            If Not mPlaceholders.ContainsKey(iControl) Then
                mPlaceholders(iControl) = New MenuPlaceholder(Me)
                AddHandler iControl.Disposed, AddressOf Control_Disposed
            End If
            iControl.ContextMenu = mPlaceholders(iControl)
        End Sub

        ''' <summary>
        ''' Forgets a control that is gone.
        ''' </summary>
        Private Sub Control_Disposed(ByVal sender As Object, ByVal e As EventArgs)
            mMenus.Remove(CType(sender, Control))
            mPlaceholders.Remove(CType(sender, Control))
        End Sub

        ''' <summary>
        ''' The context menu of iControl, or Nothing when it has none.
        ''' </summary>
        Public Function GetXPContextMenu(ByVal iControl As Control) As PopupMenu
            If iControl Is Nothing OrElse Not mMenus.ContainsKey(iControl) Then Return Nothing
            If Not mPlaceholders.ContainsKey(iControl) OrElse iControl.ContextMenu IsNot mPlaceholders(iControl) Then Return Nothing
            Return mMenus(iControl)
        End Function

        ''' <summary>
        ''' The WinForms ContextMenu set on a control; when it pops up it shows the control's
        ''' PopupMenu at the pointer instead of its own (empty) items.
        ''' </summary>
        Private Class MenuPlaceholder
            Inherits ContextMenu

            Private mOwner As PopupMenusManager

            Public Sub New(ByVal iOwner As PopupMenusManager)
                mOwner = iOwner
            End Sub

            Protected Overrides Sub OnPopup(ByVal e As EventArgs)
                MyBase.OnPopup(e)
                Dim lControl As Control = SourceControl
                If lControl Is Nothing Then Return
                Dim lMenu As PopupMenu = mOwner.GetXPContextMenu(lControl)
                If lMenu Is Nothing Then Return
                Dim lLocation As Point = lControl.PointToClient(Cursor.Position)
                lControl.BeginInvoke(New Action(Sub() lMenu.Show(lControl, lLocation)))
            End Sub
        End Class
    End Class

End Namespace
