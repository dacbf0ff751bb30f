Partial Class RDbFormatDialog
    Inherits System.Windows.Forms.UserControl

End Class
