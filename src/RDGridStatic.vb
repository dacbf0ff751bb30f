''' <summary>
''' Shows a block's static section; a left spacer panel shifts the grid right by a set width.
''' </summary>
Public Class RDGridStatic
    Inherits System.Windows.Forms.UserControl

#Region "MEMBERS"
    Private pBlock As RDBlock
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        Me.InitializeComponent()

    End Sub

#Region "Events"
    Public Event ElementSelected(ByVal iElement As RDSelection)
#End Region

#Region "Properties"
    Public ReadOnly Property GridWidth() As Integer
        Get
            Return RDGrid1.GridWidth
        End Get
    End Property

    Public ReadOnly Property GridHeight() As Integer
        Get
            Return RDGrid1.GridHeight
        End Get
    End Property

    Public ReadOnly Property Block() As RDBlock
        Get
            Return pBlock
        End Get
    End Property

    '' Underlines in Page report do not vanish
    '' outsourced from layout - can be called from dyn or static part
    Public Sub AdjustSpacerLeft(ByVal iWidth As Integer)

        Me.SuspendLayout()
        ' Setting 0 first makes the width always change, forcing a layout pass even when iWidth
        ' equals the current width.
        PnlSpacerLeft.Width = 0
        PnlSpacerLeft.Width = iWidth
        Me.ResumeLayout()
    End Sub

#End Region

#Region "Methods"
    Public Function UpdateGridElement(ByVal iElement As IRD_Element) As Boolean
        Return RDGrid1.UpdateGridElement(iElement, 0)
    End Function

    Public Function SelectElement(ByVal iElement As IRD_Element) As Boolean
        Return RDGrid1.SelectElement(iElement)
    End Function

    Public Sub ClearSelection()
        RDGrid1.ClearSelection()
    End Sub

    Public Sub UpdateView(ByVal iInital As Boolean)
        Me.UpdateView(Block, iInital)
    End Sub

    Public Sub UpdateView(ByVal iBlock As RDBlock, ByVal iInital As Boolean)

        ' The spacer is reset on every update; callers must call AdjustSpacerLeft again
        ' afterwards.
        PnlSpacerLeft.Width = 0

        RDGrid1.Top = 0
        RDGrid1.Left = 0

        pBlock = iBlock
        RDGrid1.Name = "Static_" & pBlock.PositionInCollection

        ' Only the first row pattern of the static section decides whether the grid is filled.
        Dim lRowPatt As RDRowpattern = _
                DirectCast(pBlock.StaticBlockSection.RowPatterns.Item(1), RDRowpattern)

        If Not lRowPatt Is Nothing Then
            RDGrid1.UpdateView(iBlock, iInital)
        Else
            ' This control should be hidden (editable area in the grid of the report header)
            'component RDGridStatic, there is a grid with standard specification, but control grid  is maybe shown
            With RDGrid1.GridControl1
                ' With no row pattern the grid is emptied: no rows, no columns, no headers and no
                ' context menu.
                .ColCount = 0
                .RowCount = 0
                .Properties.ColHeaders = False
                .ContextMenu = Nothing
            End With
        End If

        ' Page borders get invisible/ near the lower grids border
        Me.Height = RDGrid1.GridHeight + 1
    End Sub

#End Region

#Region "Event Wiring"
    Private Sub RDGrid1_ElementSelected(ByRef iElement As RDSelection) Handles RDGrid1.ElementSelected
        RaiseEvent ElementSelected(iElement)
    End Sub
#End Region

#Region " Events "
    Public Event HeaderFooterCreated(ByVal iRowPatt As RDRowpattern, ByVal iType As RDCommon.eHeaderFooterType)

#End Region

End Class
