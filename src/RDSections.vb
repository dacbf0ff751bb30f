''' <summary>
''' Adds nothing to RDbElements except a parameterless constructor that runs the base constructor.
''' </summary>
Public Class RDSections
    Inherits RDbElements

#Region "Constants, Enumerations"

#End Region

#Region "Member variables"
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

End Class
