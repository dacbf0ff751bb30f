Partial Public Class RDbFormatDialog
    Inherits UserControl

#Region "Designer Form Code"
#End Region

End Class
