''' <summary>
''' Declares two RDbElements collections; RDCells totals the widths of leading cells sharing the
''' first cell's top coordinate.
''' </summary>
Public Class RDCellComponents
    Inherits RDbElements

End Class

Public Class RDCells
    Inherits RDbElements

    Public ReadOnly Property GetTotalWidth() As Integer
        Get
            Dim lWidth As Integer
            Dim lRDCell As RDCell
            Dim lTop As Integer


            ' With no first element the width is 0.
            If Me(1) Is Nothing Then Return 0
            lTop = RDReportCommon.cRDCell(Me(1)).GetCoordinates.Top
            For Each lRDCell In Values
                ' Summing stops at the first differing top, so later cells with the same top are
                ' not counted.
                If lRDCell.GetCoordinates.Top = lTop Then
                    lWidth += lRDCell.Width
                Else : Return lWidth
                End If
            Next
            Return lWidth

        End Get
    End Property
End Class
