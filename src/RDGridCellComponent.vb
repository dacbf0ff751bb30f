''' <summary>
''' Read-only pairing of an RDCellComponent with an integer key, both set once by the constructor
''' and exposed through the Component and Key properties.
''' </summary>
Public Class RDGridCellComponent
    Private pCellComponent As RDCellComponent
    Private pCellKey As Integer
    Public ReadOnly Property Component() As RDCellComponent
        Get
            Return pCellComponent
        End Get
    End Property

    Public ReadOnly Property Key() As Integer
        Get
            Return pCellKey
        End Get
    End Property

    Public Sub New(ByVal iCom As RDCellComponent, ByVal iKey As Integer)
        pCellComponent = iCom
        pCellKey = iKey
    End Sub
End Class
