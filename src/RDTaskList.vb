''' <summary>
''' Shows task entries in the Tasks tree, with state icons from ImageList1.
''' </summary>
Public Class RDTaskList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub GridListControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class
