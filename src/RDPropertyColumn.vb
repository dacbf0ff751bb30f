''' <summary>
''' Property panel for a column. Initialize fills the label texts and sets the width box from the
''' column's cell at index 1, and caps the position box at the block's column count. Editing the
''' width writes it back to the column and asks for a column-width redraw of the block.
''' </summary>
Public Class RDPropertyColumn
    Inherits RDPropertyRDbElement
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        ' Setting numWidth.Value below fires ValueChanged, and this flag makes
        ' numWidth_ValueChanged1 return without writing back to the column.
        InitializingJustNow = True

        InitializeBase(iRDbElement)

        lblWidth.Text = RDCommon.GetTextFromBW("405", "Width", "", "", "", "")
        grpColumn.Text = RDCommon.GetTextFromBW("016", "Column", "", "", "", "")
        ' 1. the RDElement the Form initialized with
        Dim lRDColumn As RDColumn = CType(iRDbElement, RDColumn)
        ' 2. a RDCell to get the FontInfos from and set the commonValues         
        Dim lRDCells As RDCells = CType(lRDColumn.GetChildCollection, RDCells)
        Dim cell As RDCell = RDReportCommon.cRDCell(lRDCells.Item(1))

        numPosition.Maximum = lRDColumn.GetCorrespondingBlock.GetCols
        ' set in the Form the current elements progerties     
        numWidth.Value = cell.Width
        numWidth.Increment = 1
        numWidth.Minimum = 1

        InitializingJustNow = False
    End Sub

    Private Sub numWidth_ValueChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numWidth.ValueChanged
        If InitializingJustNow Then Return
        CType(Me.pRDbElement, RDColumn).Width = CInt(numWidth.Value)
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.rdrmColumnWidth Or RDCommon.RedrawMode.rdrmElementChanged, Me.pRDbElement.GetCorrespondingBlock, Nothing)
    End Sub

End Class
