' Stand-in for the Syncfusion docking manager (Syncfusion.Windows.Forms.Tools.DockingManager, DockingClientPanel): captioned panes in side columns of the host control.

Namespace Syncfusion.Windows.Forms.Tools

    ''' <summary>
    ''' Side of the host a pane is docked to.
    ''' </summary>
    Public Enum DockingStyle
        Top
        Bottom
        Left
        Right
        Fill
        Tabbed
    End Enum

    ''' <summary>
    ''' The area of the host left over by the docked panes.
    ''' </summary>
    Public Class DockingClientPanel
        Inherits Panel

        Private mSizeToFit As Boolean

        ''' <summary>
        ''' True: the panel fills the area beside the docked panes.
        ''' </summary>
        Public Property SizeToFit() As Boolean
            Get
                Return mSizeToFit
            End Get
            Set(ByVal value As Boolean)
                mSizeToFit = value
                If value Then Dock = DockStyle.Fill
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Puts the controls it is given as captioned panes into columns on the sides of the host
    ''' control, shows and hides them and tells whether they are shown.
    ''' </summary>
    Public Class DockingManager
        Inherits Component
        Implements ISupportInitialize

#Region "Fields"
        Private mHostControl As Control
        Private mInitializing As Boolean
        Private mPanes As New Dictionary(Of Control, DockPane)
        Private mColumns As New Dictionary(Of DockingStyle, DockColumn)
#End Region

        Public Sub New(ByVal iContainer As IContainer)
            If iContainer IsNot Nothing Then iContainer.Add(Me)
        End Sub

#Region "Properties"
        ''' <summary>
        ''' The control whose sides take the panes.
        ''' </summary>
        Public Property HostControl() As Control
            Get
                Return mHostControl
            End Get
            Set(ByVal value As Control)
                mHostControl = value
                If Not mInitializing Then PlacePanes()
            End Set
        End Property

        ''' <summary>
        ''' Saved layout; accepted (may be Nothing) but the default layout is used.
        ''' </summary>
        Public Property DockLayoutStream() As System.IO.MemoryStream
        Public Property HostFormClientBorder() As Boolean
        Public Property PersistState() As Boolean
        Public Property ThemesEnabled() As Boolean
        Public Property ActiveCaptionFont() As Font
        Public Property InActiveCaptionFont() As Font
        Public Property AutoHideTabFont() As Font
        Public Property DockTabFont() As Font
#End Region

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInitializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInitializing = False
            PlacePanes()
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Makes iControl a docked pane (on the left unless DockControl says otherwise), or takes
        ''' the pane away.
        ''' </summary>
        Public Sub SetEnableDocking(ByVal iControl As Control, ByVal iEnable As Boolean)
            If iControl Is Nothing Then Return
            If iEnable Then
                GetPane(iControl)
                If Not mInitializing Then PlacePanes()
            ElseIf mPanes.ContainsKey(iControl) Then
                Dim lPane As DockPane = mPanes(iControl)
                mPanes.Remove(iControl)
                If lPane.Parent IsNot Nothing Then lPane.Parent.Controls.Remove(lPane)
                If lPane.Controls.Contains(iControl) Then lPane.Controls.Remove(iControl)
                lPane.Dispose()
                UpdateColumns()
            End If
        End Sub

        ''' <summary>
        ''' Caption of iControl's pane.
        ''' </summary>
        Public Sub SetDockLabel(ByVal iControl As Control, ByVal iText As String)
            If iControl Is Nothing Then Return
            GetPane(iControl).Caption = iText
        End Sub

        ''' <summary>
        ''' Keeps iControl's pane hidden when the host first shows.
        ''' </summary>
        Public Sub SetHiddenOnLoad(ByVal iControl As Control, ByVal iHidden As Boolean)
            If iControl Is Nothing Then Return
            GetPane(iControl).Shown = Not iHidden
            UpdateColumns()
        End Sub

        ''' <summary>
        ''' Shows or hides iControl's pane.
        ''' </summary>
        Public Sub SetDockVisibility(ByVal iControl As Control, ByVal iVisible As Boolean)
            If iControl Is Nothing OrElse Not mPanes.ContainsKey(iControl) Then Return
            mPanes(iControl).Shown = iVisible
            UpdateColumns()
        End Sub

        ''' <summary>
        ''' True when iControl's pane is shown.
        ''' </summary>
        Public Function GetDockVisibility(ByVal iControl As Control) As Boolean
            If iControl Is Nothing OrElse Not mPanes.ContainsKey(iControl) Then Return False
            Return mPanes(iControl).Shown
        End Function

        ''' <summary>
        ''' Docks iControl on side iStyle of the host with width (or height) iSize.
        ''' </summary>
        Public Function DockControl(ByVal iControl As Control, ByVal iHost As Control, ByVal iStyle As DockingStyle, ByVal iSize As Integer) As Boolean
            If iControl Is Nothing Then Return False
            If iHost IsNot Nothing AndAlso mHostControl Is Nothing Then mHostControl = iHost
            Dim lPane As DockPane = GetPane(iControl)
            If iStyle = DockingStyle.Fill OrElse iStyle = DockingStyle.Tabbed Then iStyle = DockingStyle.Left
            If lPane.Side <> iStyle AndAlso lPane.Parent IsNot Nothing Then lPane.Parent.Controls.Remove(lPane)
            lPane.Side = iStyle
            lPane.Shown = True
            If iSize > 0 Then GetColumn(iStyle).Extent = iSize
            PlacePanes()
            Return True
        End Function

        ''' <summary>
        ''' Shows iControl's pane and gives it the focus.
        ''' </summary>
        Public Function ActivateControl(ByVal iControl As Control) As Boolean
            If iControl Is Nothing OrElse Not mPanes.ContainsKey(iControl) Then Return False
            mPanes(iControl).Shown = True
            UpdateColumns()
            iControl.Focus()
            Return True
        End Function

        ''' <summary>
        ''' The pane of iControl, made on first use.
        ''' </summary>
        Private Function GetPane(ByVal iControl As Control) As DockPane
            If Not mPanes.ContainsKey(iControl) Then
                Dim lPane As New DockPane(Me, iControl)
                lPane.Order = mPanes.Count
                mPanes(iControl) = lPane
            End If
            Return mPanes(iControl)
        End Function

        ''' <summary>
        ''' The column of side iSide, made on first use.
        ''' </summary>
        Private Function GetColumn(ByVal iSide As DockingStyle) As DockColumn
            If Not mColumns.ContainsKey(iSide) Then mColumns(iSide) = New DockColumn(iSide)
            Return mColumns(iSide)
        End Function

        ''' <summary>
        ''' Puts every pane into its side's column on the host.
        ''' </summary>
        Private Sub PlacePanes()
            If mHostControl Is Nothing OrElse mInitializing Then Return
            For Each lPane As DockPane In mPanes.Values
                Dim lColumn As DockColumn = GetColumn(lPane.Side)
                If lPane.Parent IsNot lColumn Then lColumn.Controls.Add(lPane)
            Next
            For Each lColumn As DockColumn In mColumns.Values
                lColumn.AttachTo(mHostControl)
            Next
            ' Docking works on the host form's window: it is created here, before the form is shown.
            If TypeOf mHostControl Is Form Then
                Dim lHostWindow As IntPtr = mHostControl.Handle
            End If
            UpdateColumns()
        End Sub

        ''' <summary>
        ''' Hides columns without shown panes and lays out the others.
        ''' </summary>
        Friend Sub UpdateColumns()
            For Each lColumn As DockColumn In mColumns.Values
                lColumn.UpdateVisibility()
            Next
        End Sub
#End Region

        ''' <summary>
        ''' A docked control under a caption bar with a close button.
        ''' </summary>
        Private Class DockPane
            Inherits Panel

            Private mManager As DockingManager
            Private mCaption As New Label()
            Private mShown As Boolean = True

            Public Side As DockingStyle = DockingStyle.Left
            Public Order As Integer

            Public Sub New(ByVal iManager As DockingManager, ByVal iControl As Control)
                mManager = iManager
                Dim lClose As New Label()
                lClose.Text = "x"
                lClose.Dock = DockStyle.Right
                lClose.Width = 16
                lClose.TextAlign = ContentAlignment.MiddleCenter
                AddHandler lClose.Click, AddressOf Close_Click
                mCaption.Dock = DockStyle.Top
                mCaption.Height = 20
                mCaption.TextAlign = ContentAlignment.MiddleLeft
                mCaption.BackColor = SystemColors.ActiveCaption
                mCaption.ForeColor = SystemColors.ActiveCaptionText
                mCaption.Controls.Add(lClose)
                If iControl.Parent IsNot Nothing Then iControl.Parent.Controls.Remove(iControl)
                iControl.Dock = DockStyle.Fill
                iControl.Visible = True
                Controls.Add(iControl)
                Controls.Add(mCaption)
            End Sub

            Public Property Caption() As String
                Get
                    Return mCaption.Text
                End Get
                Set(ByVal value As String)
                    mCaption.Text = value
                End Set
            End Property

            ''' <summary>
            ''' Whether the user sees the pane.
            ''' </summary>
            Public Property Shown() As Boolean
                Get
                    Return mShown
                End Get
                Set(ByVal value As Boolean)
                    mShown = value
                    Visible = value
                End Set
            End Property

            Private Sub Close_Click(ByVal sender As Object, ByVal e As EventArgs)
                Shown = False
                mManager.UpdateColumns()
            End Sub
        End Class

        ''' <summary>
        ''' A column on one side of the host that stacks its shown panes with equal heights, with a
        ''' splitter towards the client area.
        ''' </summary>
        Private Class DockColumn
            Inherits Panel

            Private mSplitter As New Splitter()
            Private mExtent As Integer = 240

            Public Sub New(ByVal iSide As DockingStyle)
                Select Case iSide
                    Case DockingStyle.Right
                        Dock = DockStyle.Right
                    Case DockingStyle.Top
                        Dock = DockStyle.Top
                    Case DockingStyle.Bottom
                        Dock = DockStyle.Bottom
                    Case Else
                        Dock = DockStyle.Left
                End Select
                mSplitter.Dock = Dock
                Width = mExtent
                Height = mExtent
            End Sub

            ''' <summary>
            ''' Width (or height for top and bottom) of the column.
            ''' </summary>
            Public Property Extent() As Integer
                Get
                    Return mExtent
                End Get
                Set(ByVal value As Integer)
                    mExtent = value
                    If Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom Then
                        Height = value
                    Else
                        Width = value
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Adds the column and its splitter to iHost outside the controls already docked there.
            ''' </summary>
            Public Sub AttachTo(ByVal iHost As Control)
                If Parent Is iHost Then Return
                iHost.Controls.Add(mSplitter)
                iHost.Controls.Add(Me)
            End Sub

            Public Sub UpdateVisibility()
                Dim lAny As Boolean = False
                For Each lPane As Control In Controls
                    If CType(lPane, DockPane).Shown Then lAny = True
                Next
                Visible = lAny
                mSplitter.Visible = lAny
                PerformLayout()
            End Sub

            ''' <summary>
            ''' Stacks the shown panes top to bottom in the order they were made.
            ''' </summary>
            Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
                Dim lShown As New List(Of DockPane)
                For Each lPane As DockPane In Controls
                    If lPane.Shown Then lShown.Add(lPane)
                Next
                lShown.Sort(Function(a, b) a.Order.CompareTo(b.Order))
                If lShown.Count = 0 Then Return
                Dim lHeight As Integer = ClientSize.Height \ lShown.Count
                For lIndex As Integer = 0 To lShown.Count - 1
                    Dim lLast As Boolean = lIndex = lShown.Count - 1
                    lShown(lIndex).SetBounds(0, lIndex * lHeight, ClientSize.Width, If(lLast, ClientSize.Height - lIndex * lHeight, lHeight - 2))
                Next
            End Sub
        End Class

    End Class

End Namespace
