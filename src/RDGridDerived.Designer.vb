Partial Class RDGridDerived
    Inherits Syncfusion.Windows.Forms.Grid.GridControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '''  <summary>
    '''  Required method for Designer support - do not modify
    '''  the contents of this method with the code editor.
    '''  </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
