' A user control that shows one of four report header or footer row patterns in an embedded grid
' and lets the user create it. HeaderFooterType picks the pattern, and UpdateView loads its merges
' and rows from RDReportCommon, or empties the grid when none exists. The context menu item, or
' InsertHeaderFooter, builds a new one-row pattern and raises HeaderFooterCreated, then reads the
' pattern back and refreshes. Grid selections are passed on through ElementSelected.
Option Strict Off
Option Explicit On 
Public Class RDHeaderFooterCtl

    Public Event HeaderFooterCreated(ByVal iRowpattern As RDRowpattern, ByVal iType As RDCommon.eHeaderFooterType)
    Public Event ElementSelected(ByVal iElement As RDSelection)

    Public Sub New()
        MyBase.New()

        'Wird vom Windows Form-Designer benötigt.
        InitializeComponent()

        ' finally set the context menu texts
        Me.mnuCreateRowPattern.Text = RDCommon.GetTextFromBW("056", "Page Header")

    End Sub

    Public ReadOnly Property Grid() As RDGrid
        Get
            Return Me.RDGrid1
        End Get
    End Property

    ''' <summary>
    ''' Chooses which shared pattern GetRowPattern returns; it is also stamped on each new pattern
    ''' and sent with HeaderFooterCreated.
    ''' </summary>
    Dim pType As RDCommon.eHeaderFooterType

    Property HeaderFooterType() As RDCommon.eHeaderFooterType
        Set(ByVal Value As RDCommon.eHeaderFooterType)
            Me.pType = Value
        End Set
        Get
            Return Me.pType
        End Get
    End Property

    Public Property Label() As String
        Get
            Return Me.lblName.Text
        End Get
        Set(ByVal Value As String)
            Me.lblName.Text = Value
        End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' The handler is attached to a shared event, so it is removed again in Disposed; otherwise
        ' the shared event would keep a reference to a disposed control.
        AddHandler RDGridGlobals.ComponentClicked, AddressOf RDComponentClicked
        MyBase.OnLoad(e)
    End Sub
    Private Sub RDHeaderFooterCtl_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        RemoveHandler RDGridGlobals.ComponentClicked, AddressOf RDComponentClicked
    End Sub
    Public Sub AdjustSpacerLeft(ByVal iWidth As Integer)
        Me.SuspendLayout()
        Me.PnlSpacerLeft.Width = iWidth
        Me.ResumeLayout()
    End Sub
    Public Sub InsertHeaderFooter()
        ' The menu handler ignores its sender and arguments, so Nothing is passed for both.
        Me.mnuCreateRowPattern_Click(Nothing, Nothing)
    End Sub
    Private Sub RDComponentClicked(ByVal iComp As IRD_Element)

    End Sub
    Private Sub CreateReportHeaders()
        ' The shared flag is cleared again before HeaderFooterCreated is raised, so listeners run
        ' with events enabled.
        RDCommon.SuppressEvents = True
        Dim rp As New RDRowpattern(Nothing, True)
        rp.HeaderFooterType = Me.pType
        rp.Name = RDCommon.GetTextFromBW("0xx", "Header / Footer")
        rp.OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone
        rp.CreateEmptyRow(1)
        rp.CreateContextMenuHeaderRp()
        RDCommon.SuppressEvents = False
        RaiseEvent HeaderFooterCreated(rp, Me.pType)
    End Sub
    Public Sub UpdateView()
        Dim rp As RDRowpattern = Me.GetRowPattern
        If Not rp Is Nothing Then
            RDGrid1.Merges = rp.Merges
            RDGrid1.UpdateView(rp.GetRows)
        Else
            With RDGrid1.GridControl1
                .ColCount = 0
                .RowCount = 0
                .Properties.ColHeaders = False
                .ContextMenu = Nothing
            End With
        End If
        ' The spacer is reset to the group indent on every refresh, which overrides any earlier
        ' AdjustSpacerLeft width.
        Me.PnlSpacerLeft.Width = RDReportCommon.GroupLevelIndent
    End Sub
    Private Sub RDGrid1_ElementSelected(ByRef iElement As RDSelection) Handles RDGrid1.ElementSelected
        RaiseEvent ElementSelected(iElement)
    End Sub
    Private Function GetRowPattern() As RDRowpattern
        ' Any other value falls through and returns Nothing, which UpdateView treats as no
        ' pattern.
        Select Case pType
            Case RDCommon.eHeaderFooterType.ReportHeader
                Return RDReportCommon.ReportHeader
            Case RDCommon.eHeaderFooterType.ReportFooter
                Return RDReportCommon.ReportFooter
            Case RDCommon.eHeaderFooterType.PageHeader
                Return RDReportCommon.PageHeader
            Case RDCommon.eHeaderFooterType.PageFooter
                Return RDReportCommon.PageFooter
        End Select
    End Function

    Private Sub mnuCreateRowPattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateRowPattern.Click
        CreateReportHeaders()

        ' The pattern is read back from RDReportCommon rather than taken from CreateReportHeaders,
        ' so the grid shows what is stored there for pType.
        Dim rp As RDRowpattern = Me.GetRowPattern
        Me.RDGrid1.Rows = rp.GetRows
        RDReportCommon.Controller.RDControl.SetXPContextMenu(Me.RDGrid1.GridControl1, rp.GetContextMenu)

        UpdateView()

    End Sub

    Private Sub chkExpandCollapse_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExpandCollapse.CheckStateChanged

        ' Unchecked collapses the control to 25 pixels; checked expands it to 150.
        If Not Me.chkExpandCollapse.BoolValue Then
            Me.Height = 25
        Else
            Me.Height = 150
        End If

    End Sub
End Class
