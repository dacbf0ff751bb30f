''' <summary>
''' Contract for an object carried during a drag: the object itself, plus a flag marking it as a
''' format.
''' </summary>
Public Interface IRD_DragableObject
    ReadOnly Property isFormat() As Boolean
    ReadOnly Property GetObject() As Object
End Interface
