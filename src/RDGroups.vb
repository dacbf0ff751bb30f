''' <summary>
''' Collection of RDGroup items, each stored under the next one-based position key.
''' </summary>
Public Class RDGroups
   Inherits RDbElements

   Public Sub New()
      MyBase.New()
   End Sub

   Public Overloads Sub Add(ByVal iGroup As RDGroup)
      MyBase.Add(Me.Count + 1, iGroup)
   End Sub
End Class
