' Shows six border buttons that record which border orientation the user picked and announce that
' choice. Load gives each button an image from the shared global image list. Each click stores the
' matching orientation in pBorderSelected, then raises SetBorder with it, so a host can take the
' choice from the event argument or read BorderSelected afterwards. Setting BorderSelected from
' outside only changes the stored value: it raises no event and changes no button.
Imports System.Windows.Forms

Public Class EditBorderCtl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Raised on every button click, including a repeat click on the same choice.
    ''' </summary>
    Public Event SetBorder(ByVal iBorderSel As RDReportCommon.eBorderOrientation)

    ''' <summary>
    ''' Keeps the last orientation chosen by a click or set through BorderSelected.
    ''' </summary>
    Private pBorderSelected As RDReportCommon.eBorderOrientation
    Public Property BorderSelected() As RDReportCommon.eBorderOrientation
        Get
            Return pBorderSelected
        End Get
        Set(ByVal Value As RDReportCommon.eBorderOrientation)
            pBorderSelected = Value
        End Set
    End Property
    Private Sub EditBorderCtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The icons are fixed index positions in the shared list, so inserting or reordering
        ' images there changes which icon each button shows.
        BorderAll.ImageList = RDCommon.GlobalImageList
        BorderAll.ImageIndex = 152
        BorderNone.ImageList = RDCommon.GlobalImageList
        BorderNone.ImageIndex = 151
        BorderRight.ImageList = RDCommon.GlobalImageList
        BorderRight.ImageIndex = 153
        BorderLeft.ImageList = RDCommon.GlobalImageList
        BorderLeft.ImageIndex = 150
        BorderTop.ImageList = RDCommon.GlobalImageList
        BorderTop.ImageIndex = 154
        BorderBottom.ImageList = RDCommon.GlobalImageList
        BorderBottom.ImageIndex = 148
    End Sub

    Private Sub BorderAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorderAll.Click
        ' The value is stored before the event is raised, so a handler that reads BorderSelected
        ' sees the new choice.
        pBorderSelected = RDReportCommon.eBorderOrientation.All
        RaiseEvent SetBorder(pBorderSelected)
    End Sub

    Private Sub BorderLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BorderLeft.Click
        pBorderSelected = RDReportCommon.eBorderOrientation.Left
        RaiseEvent SetBorder(pBorderSelected)
    End Sub

    Private Sub BorderRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BorderRight.Click
        pBorderSelected = RDReportCommon.eBorderOrientation.Right
        RaiseEvent SetBorder(pBorderSelected)
    End Sub

    Private Sub BorderTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BorderTop.Click
        pBorderSelected = RDReportCommon.eBorderOrientation.Top
        RaiseEvent SetBorder(pBorderSelected)
    End Sub

    Private Sub BorderBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BorderBottom.Click
        pBorderSelected = RDReportCommon.eBorderOrientation.Bottom
        RaiseEvent SetBorder(pBorderSelected)
    End Sub

    Private Sub BorderNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BorderNone.Click
        pBorderSelected = RDReportCommon.eBorderOrientation.None
        RaiseEvent SetBorder(pBorderSelected)
    End Sub
End Class
