' Shows one report cell as a rendered picture and, when the cell is activated, lays an editing
' button bar over it. The cell's own events (key down, select, deselect, activate, deactivate,
' double click, edit text) are wired through the Cell property and follow the same path as mouse
' clicks. ActivateCellButtonBar opens the bar, KillControls closes it, and RenderMe redraws the
' picture and rebuilds any open bar. Selection is passed on through CellSelected and the global
' component-clicked notification, and the one piece of shared state is pCellButtonBar, which is
' Nothing whenever no bar is open.
#Region " Imports "


Imports Syncfusion.Windows
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Grid.GridControl

Imports com.sap.bi.et.common.appl

#End Region

#Region " Class RDHierCellLabel "

Public Class RDHierCellLabel

#Region " human-written code here "

    ''' <summary>
    ''' The cell shown here. Assign it only through Cell, so its event handlers move with it.
    ''' </summary>
    Private pCell As RDCell = Nothing
    Private pRenderBorders As Boolean = True
#Region " Constructor "

    Public Sub New(ByVal iRdcell As RDCell, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iRenderBorders As Boolean = True)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Assigned through the property rather than pCell, so the cell's events are hooked before
        ' the first render.
        Me.Cell = iRdcell
        pRenderBorders = iRenderBorders
        ' No bar is open yet, so this only sets the picture.
        RenderMe()
    End Sub

#End Region

#Region "Events"

    Public Event CellSelected(ByVal iCell As RDCell)
    Public Event CellDeselected(ByVal iCell As RDCell)
    Public Event CellRerender(ByVal iCell As RDCell)

    Private Sub MyRaiseEventCellSelected()
        ' A selection and ruler redraw is requested first, flagged as a selection-only change,
        ' before any listener hears of the selection.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Selection Or RDCommon.RedrawMode.RdRulers Or RDCommon.RedrawMode.OnlySelectionChanged, pCell)
        RaiseEvent CellSelected(pCell)
        RDGridGlobals.RaiseEventComponentClicked(pCell)
    End Sub
    Private Sub MyRaiseEventCellDeselected()
        RaiseEvent CellDeselected(pCell)
    End Sub
    Private Sub MyRaiseEventCellRerender()
        RaiseEvent CellRerender(pCell)
    End Sub
    ''' <summary>
    ''' Handler for the button bar's own CellSelected. Unlike MyRaiseEventCellSelected, it requests
    ''' no redraw through OnElementChanged.
    ''' </summary>
    Private Sub RaiseEventCellSelected(ByVal iCell As RDCell)
        RaiseEvent CellSelected(pCell)
        RDGridGlobals.RaiseEventComponentClicked(pCell)
    End Sub

#End Region

#Region " Access property "
    Public Property Cell() As RDCell
        Get
            Return pCell
        End Get
        Set(ByVal value As RDCell)
            ' Handlers come off the old cell first, so a label given a new cell stops reacting to
            ' the previous one.
            If pCell IsNot Nothing Then
                RemoveHandler pCell.KeyDown, AddressOf ProcessEventKeyDown
                RemoveHandler pCell.CellSelected, AddressOf MyRaiseEventCellSelected
                RemoveHandler pCell.CellDeselected, AddressOf MyRaiseEventCellDeselected
                RemoveHandler pCell.Activate, AddressOf ActivateCell
                RemoveHandler pCell.DeActivate, AddressOf DeActivateCell
                RemoveHandler pCell.DoubleClick, AddressOf DoubleClickCell
                RemoveHandler pCell.EditText, AddressOf EditTextCell
            End If
            pCell = value
            ' Nothing, set when the label is disposed, only detaches it.
            If pCell Is Nothing Then Exit Property
            AddHandler pCell.KeyDown, AddressOf ProcessEventKeyDown
            AddHandler pCell.CellSelected, AddressOf MyRaiseEventCellSelected
            AddHandler pCell.CellDeselected, AddressOf MyRaiseEventCellDeselected
            AddHandler pCell.Activate, AddressOf ActivateCell
            AddHandler pCell.DeActivate, AddressOf DeActivateCell
            AddHandler pCell.DoubleClick, AddressOf DoubleClickCell
            AddHandler pCell.EditText, AddressOf EditTextCell
        End Set
    End Property

    Public ReadOnly Property ExternalWidth() As Integer
        Get
            ' Read straight from the cell, so this fails while Cell is Nothing.
            Return Cell.MergedWidth
        End Get
    End Property
    Public ReadOnly Property ExternalHeight() As Integer
        Get
            Return Cell.MergedHeight
        End Get
    End Property

    ''' <summary>
    ''' Resizing re-renders, so the picture and any open bar match the new size.
    ''' </summary>
    Private Sub setWidth(ByVal iwidth As Integer)
        Me.Width = iwidth
        RenderMe()
    End Sub
    Private Sub setHeight(ByVal iheight As Integer)
        Me.Height = iheight
        RenderMe()
    End Sub

#End Region

#Region "EVENTS"

    Private Sub RDHierCellLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pctContent.MouseDown
        Try
            Log.Push(Log.Level.Trace, "RDHierCellLabel_Mousedown Button= " & e.Button.ToString & ", Clicks=" & e.Clicks, Nothing)

            ' Shift and Ctrl clicks return at once, so they neither open the bar nor select the
            ' cell.
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                Exit Sub
            ElseIf (ModifierKeys And Keys.Control) = Keys.Control Then
                Exit Sub 'right is not handled here
            End If

            If e.Clicks = 1 AndAlso e.Button = MouseButtons.Left Then
                ActivateCellButtonBar()
                ' A single click that lands on one of the bar's buttons is handled by the bar.
                ' Only a click elsewhere selects the cell.
                If (Not pCellButtonBar.ForwardedEventOnButton(sender, e)) Then
                    MyRaiseEventCellSelected()
                End If
            ElseIf e.Clicks = 2 AndAlso e.Button = MouseButtons.Left Then
                ActivateCellButtonBar()
                MyRaiseEventCellSelected()
                pCellButtonBar.InsertTextComponentIntoCell()
            End If

        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try

    End Sub

    Private Sub ActivateCell()
        ActivateCellButtonBar()
    End Sub
    Private Sub DeActivateCell()
        ' The bar closes first, so its pending edit is saved before listeners re-render and
        ' deselect the cell.
        KillControls()
        MyRaiseEventCellRerender()
        MyRaiseEventCellDeselected()
    End Sub
    Private Sub DoubleClickCell()
        ActivateCellButtonBar()
        pCellButtonBar.InsertTextComponentIntoCell()
    End Sub
    Private Sub EditTextCell(ByVal iComponent As RDCellComponent)
        ActivateCellButtonBar()
        pCellButtonBar.ActivateTextControl(iComponent)
    End Sub
    Private Sub ProcessEditingFinished()
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, pCell, Nothing)
    End Sub
    Sub ProcessEventKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If RDCommon.SuppressEvents Then Exit Sub

        ' While a bar is open it receives every key, and the key is marked handled. Otherwise only
        ' F2 does anything: it opens the bar and selects the cell, like a click.
        If pCellButtonBar IsNot Nothing Then
            pCellButtonBar.ProcessKeyDown(sender, e)
            e.Handled = True
        Else
            Select Case e.KeyCode
                Case Keys.F2
                    ActivateCellButtonBar()
                    MyRaiseEventCellSelected()
            End Select
        End If
    End Sub

#End Region

#Region " Rendering and button bar "

    ''' <summary>
    ''' Shows the cell as its rendered picture. An open button bar is built again, so its fields
    ''' show the cell as it now is.
    ''' </summary>
    Public Sub RenderMe()
        pctContent.Dock = DockStyle.Fill
        pctContent.Image = RDReportCommon.RenderImageForCell(pCell)
        If pCellButtonBar IsNot Nothing Then
            KillControls()
            ActivateCellButtonBar()
        End If
    End Sub

    ''' <summary>
    ''' Lays a button bar for the cell's components over the picture, unless one is open.
    ''' </summary>
    Private Sub ActivateCellButtonBar()
        ' Keeps at most one bar open, so a second call while one is shown does nothing.
        If pCellButtonBar IsNot Nothing Then Exit Sub
        pCellButtonBar = New RDCellButtonBar(pCell)
        AddHandler pCellButtonBar.CellSelected, AddressOf RaiseEventCellSelected
        AddHandler pCellButtonBar.EditingFinished, AddressOf ProcessEditingFinished
        pCellButtonBar.Dock = DockStyle.Fill
        Me.Controls.Add(pCellButtonBar)
        ' Brought to the front because the picture box also fills the label and would otherwise
        ' cover it.
        pCellButtonBar.BringToFront()
    End Sub

    ''' <summary>
    ''' Closes the button bar; disposing it saves a pending text edit.
    ''' </summary>
    Public Sub KillControls()
        If pCellButtonBar Is Nothing Then Exit Sub
        Dim lBar As RDCellButtonBar = pCellButtonBar
        ' Cleared before the handlers are removed and the bar is disposed. A nested KillControls
        ' during disposal then exits early, and ActivateCellButtonBar can open a fresh bar.
        pCellButtonBar = Nothing
        RemoveHandler lBar.CellSelected, AddressOf RaiseEventCellSelected
        RemoveHandler lBar.EditingFinished, AddressOf ProcessEditingFinished
        ' The source of an armed or running drag only leaves the cell; it disposes itself when the
        ' drag ends.
        If lBar.Dragging Then
            Me.Controls.Remove(lBar)
        Else
            lBar.Dispose()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The open button bar, or Nothing when none is shown. Whether it is set decides how keys and
    ''' re-renders are handled.
    ''' </summary>
    Private pCellButtonBar As RDCellButtonBar

#End Region

End Class

#End Region
