Public Class RDStatusBarTextPanel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Write-only: sets lblText, so the shown text cannot be read back.
    ''' </summary>
    Public WriteOnly Property Content() As String
        Set(ByVal Value As String)
            lblText.Text = Value
        End Set
    End Property

End Class
