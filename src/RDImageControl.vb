Public Class RDImageControl

    ''' <summary>
    ''' Shows the component's image instead of the designer default, stretched to fill.
    ''' </summary>
    Public Sub New(ByVal irdcellComponent As RDCellComponent)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.PictureBox1.Image = irdcellComponent.Image


    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub
End Class
