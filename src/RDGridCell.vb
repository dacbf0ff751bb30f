' Grid cell style built from an RDCell: the constructor keeps the cell and copies the background
' color of its visible format into BackColor.
Imports com.sap.bi.et.common.appl

Public Class RDGridCell
    Inherits Syncfusion.Windows.Forms.Grid.GridStyleInfo

    Private pCell As RDCell

    Protected Overrides Function GetDefaultStyle() As Syncfusion.Styles.StyleInfoBase
        Log.Debug.Fail("NIY", "")
        Return Nothing
    End Function

    Public Sub New(ByVal iCell As RDCell)
        pCell = iCell
        Me.BackColor = iCell.VisibleFormat.CellStyle.BackgroundColor
    End Sub
End Class
