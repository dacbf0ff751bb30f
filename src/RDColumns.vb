''' <summary>
''' Treats each entry of the inherited Values collection as an RDRow, and MinimumRowsCount returns
''' the smallest cell count among them; with no rows it returns its starting value 999999999.
''' </summary>
Public Class RDColumns
    Inherits RDbElements

    Public Sub New()
        MyBase.New()
    End Sub


    Public ReadOnly Property MinimumRowsCount() As Integer
        Get
            Dim lRowCount As Integer
            Dim lMinNumber As Integer = 999999999
            Dim lRow As RDRow
            For Each lRow In Values
                lRowCount = lRow.getCells.Count
                If lRowCount < lMinNumber Then
                    lMinNumber = lRowCount
                End If
            Next
            Return lMinNumber
        End Get
    End Property
End Class
