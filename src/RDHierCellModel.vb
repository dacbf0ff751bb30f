Imports Syncfusion.Windows.Forms.Grid
Imports System.Runtime.Serialization
Imports Syncfusion

Public Class RDHierCellModel
    Inherits GridGenericControlCellModel

    ''' <summary>
    ''' Lets the cell model be rebuilt from serialized grid data.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Public Sub New(ByVal grid As GridModel)
        MyBase.New(grid)
        ' Keeps the cell's content from floating over the cells next to it.
        Me.AllowFloating = False
    End Sub

    Public Overrides Function CreateRenderer(ByVal control As GridControlBase) As GridCellRendererBase
        ' Each grid control gets its own renderer tied to this model.
        Return New RDHierCellRenderer(control, Me)
    End Function
End Class

''////////////////////////////////////////////////////////////////////
''//
''// RDHierCellRenderer
''//
''// A control hosting cell renderer.

Public Class RDHierCellRenderer
    Inherits GridGenericControlCellRenderer

    ' Initializes the renderer with grid and cellmodel
    Public Sub New(ByVal grid As GridControlBase, ByVal cellModel As GridCellModelBase)
        MyBase.New(grid, cellModel)

        ' Enables rendering of focus frame for this renderer (if not a read-only cell)
        Me.SupportsFocusControl = True
    End Sub


    ''' <summary>
    ''' The override is empty and has no MyBase call, so the base renderer's click handling does not
    ''' run.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal rowIndex As System.Int32, ByVal colIndex As System.Int32, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

End Class
