Public Class RDGridDerived
    Inherits Syncfusion.Windows.Forms.Grid.GridControl
    Public Event DerivedDragOver(ByRef drgevent As System.Windows.Forms.DragEventArgs)

    Public Sub New()

        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        Me.BorderStyle = BorderStyle.FixedSingle

    End Sub

#Region " Inherited Methods - Event Firing "
    Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        ' The base handler is not called, so subscribers decide the drag result and receive the
        ' args ByRef.
        RaiseEvent DerivedDragOver(drgevent)
    End Sub

    ' Change occours by doubkle click - doesn't fire event ClickRowCelChanged
    'in other places have you two tipes of events click and treeclick by try of debugging
    'I found in the grid control (In this case, GridControl2) that has you two different
    'methods the one call in order "onmouseclick" and the other is "ontreeclick", can
    'help you a lot in the differents situations between his implementation in you
    'component and the original (grid control)
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Double clicks never reach the base grid; only single clicks run the base mouse-down
        ' handling.
        If Not e.Clicks = 2 Then MyBase.OnMouseDown(e)
    End Sub
#End Region

End Class
