''' <summary>
''' Keeps shared undo and redo stacks of RDCommandObject instances. Undoing pops a command, pushes
''' it onto the other stack and runs its Undo or Redo, so the same command moves back and forth.
''' While a command runs, pUndoing makes AddUndo ignore any commands recorded as a side effect.
''' </summary>
Public Class RDUndoFrameWork


    Private Shared pUndo As New System.Collections.Stack
    Private Shared pRedo As New System.Collections.Stack
    Private Shared pUndoing As Boolean = False

#Region "Lists"
    Public Shared ReadOnly Property UndoList() As Collection
        Get
            Return GetList(pUndo)
        End Get
    End Property

    Public Shared ReadOnly Property RedoList() As Collection
        Get
            Return GetList(pRedo)
        End Get
    End Property

    Public Shared Sub ClearUndoRedoLists()
        pUndo.Clear()
        pRedo.Clear()
        RDReportCommon.OnUndoStackChanged()
    End Sub

#End Region

#Region "Operation With the Stack Lists"
    Public Shared Sub AddUndo(ByVal iUndo As RDCommandObject)
        If Not pUndoing Then
            pUndo.Push(iUndo)
        End If
    End Sub


    Public Shared Sub UnDo()
        MoveAction(pUndo, pRedo)
    End Sub

    Public Shared Sub Redo()
        MoveAction(pRedo, pUndo)
    End Sub

    Public Shared Sub UndoAction(ByVal iIndex As Integer)
        MoveActions(iIndex, pUndo, pRedo)
    End Sub

    Public Shared Sub RedoAction(ByVal iIndex As Integer)
        MoveActions(iIndex, pRedo, pUndo)
    End Sub

    ''' <summary>
    ''' Stack enumeration starts at the top, so item 1 of the returned 1-based Collection is the
    ''' newest command and matches index 0 of UndoAction or RedoAction.
    ''' </summary>
    Private Shared Function GetList(ByVal iStack As System.Collections.Stack) As Collection
        Dim lList As New Collection
        Dim lTempIEnumerator As System.Collections.IEnumerator

        lTempIEnumerator = iStack.GetEnumerator
        While lTempIEnumerator.MoveNext
            lList.Add(CType(lTempIEnumerator.Current, RDCommandObject).Operation)
        End While

        Return lList
    End Function

    ''' <summary>
    ''' Moves iIndex + 1 commands with events suppressed and per-step notification off; for example,
    ''' iIndex 2 undoes the three newest. The prior SuppressEvents value is restored, and one stack
    ''' change and a full redraw are raised, even if a step throws; that exception is swallowed.
    ''' </summary>
    Private Shared Sub MoveActions(ByVal iIndex As Integer, ByVal iFromStack As System.Collections.Stack, ByVal iToStack As System.Collections.Stack)
        Dim i As Integer
        Dim lSave As Boolean

        Try
            lSave = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            For i = 0 To iIndex
                MoveAction(iFromStack, iToStack, False)
            Next

        Catch e As Exception
            pUndoing = False
        Finally
            RDCommon.SuppressEvents = lSave
            RDReportCommon.OnUndoStackChanged()
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawAll, Nothing, Nothing)
        End Try

    End Sub

    Private Shared Sub MoveAction(ByVal iFromStack As System.Collections.Stack, ByVal iToStack As System.Collections.Stack, Optional ByVal iRefresh As Boolean = True)
        Dim lCommand As RDCommandObject

        ' An empty source stack makes Pop throw; MoveActions catches that, while UnDo and Redo let
        ' it propagate.
        lCommand = iFromStack.Pop
        iToStack.Push(lCommand)
        pUndoing = True
        If iFromStack Is pUndo Then
            lCommand.Undo()
        Else
            lCommand.Redo()
        End If
        pUndoing = False
        If iRefresh Then
            RDReportCommon.OnUndoStackChanged()
        End If
    End Sub
#End Region

End Class
