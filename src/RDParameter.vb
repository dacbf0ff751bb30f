''' <summary>
''' Plain holder for a named value and its declared type.
''' </summary>
Public Class RDParameter
   Public Name As String
   Public Value As Object
   Public Type As Type
End Class
