Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class RDfMain
    Inherits System.Windows.Forms.Form

#Region "main menu declarations"

#End Region 'main menu delcarations

End Class

'End of Namespace
