' Undo and redo commands: RDCommandObject pairs a target element with an undo member name, a redo
' member name and a parameter list for each, and replays either side by invoking the named member
' on the element through reflection. The nested RDCommand classes only build those lists: each
' constructor wraps its values in RDParameter objects keyed by position in SortedLists and stores
' them in mCommandStruct, which GetParams exposes. The RDCommandObject constructor takes the same
' RDCommandParams type that GetParams returns, so a command's lists can be handed straight to it.
' The key order in each SortedList fixes the argument order at invocation time.
Imports com.sap.bi.et.common.appl

Public Class RDCommandObject
    ''' <summary>
    ''' Target of the reflected calls: its GetTypeofMe result supplies the member lookup, and the
    ''' instance itself receives the invocation.
    ''' </summary>
    Private pElement As IRD_Element
    Private pOperationStr As String
    ''' <summary>
    ''' Set once per instance by BExGUID.GetGuid25 and exposed read-only through GUID.
    ''' </summary>
    Private pGuid As String
    Private pUndoOperation As String
    Private pRedoOperation As String
    ''' <summary>
    ''' Both lists hold RDParameter values keyed by position; only each Value is used, and the
    ''' SortedList's ascending key order becomes the argument order.
    ''' </summary>
    Private pUndoParams As SortedList
    Private pRedoParams As SortedList

    ''' <summary>
    ''' Keeps references to the lists inside iParams rather than copies, so entries added to those
    ''' SortedList objects afterwards are still passed when Undo or Redo runs.
    ''' </summary>
    Public Sub New(ByVal iElement As IRD_Element, ByVal iOperationStr As String, ByVal iUndoOperation As String, ByVal iRedoOperation As String, ByVal iParams As RDReportCommon.RDCommandParams)
        pOperationStr = iOperationStr
        pElement = iElement
        pGuid = com.sap.bi.et.common.BExGUID.GetGuid25()
        pUndoParams = iParams.UndoParams
        pUndoOperation = iUndoOperation
        pRedoOperation = iRedoOperation
        pRedoParams = iParams.RedoParams
    End Sub
    Public ReadOnly Property GUID() As String
        Get
            Return pGuid
        End Get
    End Property
    Public ReadOnly Property Operation() As String
        Get
            Return pOperationStr
        End Get
    End Property
    ''' <summary>
    ''' Builds an Object array sized to the undo list, fills slot i with the i-th parameter value in
    ''' ascending key order, then calls the member named pUndoOperation on pElement with that array.
    ''' For a SetRowHeight command taken from 20 to 30, keys 1 and 2 give the arguments (20, False).
    ''' </summary>
    Public Sub Undo()
        Dim lArgs As Array
        Dim i As Integer
        Dim lType As System.Type
        lType = pElement.GetTypeofMe
        ' The array length equals the list count, so every slot is written by the loop below.
        lArgs = Array.CreateInstance(GetType(System.Object), (pUndoParams.Count))
        Dim lParameter As RDParameter
        For Each lParameter In pUndoParams.Values
            lArgs.SetValue(lParameter.Value, i)
            i = i + 1
        Next
        ' A failure to find a matching member, or an exception thrown by the member itself, is
        ' logged through Log.Trace.Exception and swallowed, so callers get no error and the
        ' element keeps whatever state the call reached.
        Try
            lType.InvokeMember(pUndoOperation, Reflection.BindingFlags.InvokeMethod, Nothing, pElement, CType(lArgs, Object()))
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Undo using pRedoOperation and the redo list; neither method changes the stored
    ''' lists or names, so each can be called any number of times in any order.
    ''' </summary>
    Public Sub Redo()
        Dim lArgs As Array
        Dim i As Integer

        Dim lType As System.Type
        lType = pElement.GetTypeofMe
        lArgs = Array.CreateInstance(GetType(System.Object), (pRedoParams.Count))
        Dim lParameter As RDParameter
        For Each lParameter In pRedoParams.Values
            lArgs.SetValue(lParameter.Value, i)
            i = i + 1
        Next
        Try

            lType.InvokeMember(pRedoOperation, Reflection.BindingFlags.InvokeMethod, Nothing, pElement, CType(lArgs, Object()))
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub
End Class


Public Class RDCommand
    ''' <summary>
    ''' Filled only by the nested command constructors; a plain New RDCommand leaves it at its
    ''' default, which GetParams then returns unchanged.
    ''' </summary>
    Friend mCommandStruct As RDReportCommon.RDCommandParams

    Public Sub New()
    End Sub

#Region "RC Enhancement"
    Public ReadOnly Property GetParams() As RDReportCommon.RDCommandParams
        Get
            Return mCommandStruct
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Both lists carry the same component as their single argument under key 1, so undo and redo
    ''' differ only in the member name given to RDCommandObject.
    ''' </summary>
    Public Class CreateComponent
        Inherits RDCommand

        Public Sub New(ByVal iComponent As RDCellComponent)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter setting
            lParam = New RDParameter
            lParam.Name = "iField"
            lParam.Value = iComponent
            lUndoParams.Add(1, lParam)
            ' Redo parameter setting
            lParam = New RDParameter
            lParam.Name = "iField"
            lParam.Value = iComponent
            lRedoParams.Add(1, lParam)
            ' assign parameters value
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as CreateComponent; building the redo list first has no effect because the two
    ''' lists are separate objects.
    ''' </summary>
    Public Class DeleteComponent
        Inherits RDCommand

        Public Sub New(ByVal iComponent As RDCellComponent)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Redo parameter setting
            lParam = New RDParameter
            lParam.Name = "iField"
            lParam.Value = iComponent
            lRedoParams.Add(1, lParam)
            ' Undo parameter setting
            lParam = New RDParameter
            lParam.Name = "iField"
            lParam.Value = iComponent
            lUndoParams.Add(1, lParam)
            ' assign parameters value
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' Undo passes the old string and redo the new one, each as the only argument; the Name text is
    ''' not read by RDCommandObject, which passes values alone.
    ''' </summary>
    Public Class SetName
        Inherits RDCommand

        Public Sub New(ByVal iOldValue As String, ByVal iNewValue As String)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter
            lParam = New RDParameter
            lParam.Name = "iString"
            lParam.Value = iOldValue
            lUndoParams.Add(1, lParam)
            ' Redo parameter
            lParam = New RDParameter
            lParam.Name = "iString"
            lParam.Value = iNewValue
            lRedoParams.Add(1, lParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' Same structure as SetName: the old value for undo, the new value for redo, one argument
    ''' each.
    ''' </summary>
    Public Class SetDisplayString
        Inherits RDCommand

        Public Sub New(ByVal iOldValue As String, ByVal iNewValue As String)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter
            lParam = New RDParameter
            lParam.Name = "iString"
            lParam.Value = iOldValue
            lUndoParams.Add(1, lParam)
            ' Redo parameter
            lParam = New RDParameter
            lParam.Name = "iString"
            lParam.Value = iNewValue
            lRedoParams.Add(1, lParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' The same row object sits under key 1 on both sides, so the member names chosen in
    ''' RDCommandObject decide which action each side performs.
    ''' </summary>
    Public Class InsertRow
        Inherits RDCommand

        Public Sub New(ByVal iRow As RDRow)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter setting
            lParam = New RDParameter
            lParam.Name = "iRow"
            lParam.Value = iRow
            lUndoParams.Add(1, lParam)
            ' Redo parameter setting
            lParam = New RDParameter
            lParam.Name = "iRow"
            lParam.Value = iRow
            lRedoParams.Add(1, lParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' Same single-row argument as InsertRow on both sides.
    ''' </summary>
    Public Class DeleteRow
        Inherits RDCommand

        Public Sub New(ByVal iRow As RDRow)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter setting
            lParam = New RDParameter
            lParam.Name = "iRow"
            lParam.Value = iRow
            lUndoParams.Add(1, lParam)
            ' Redo parameter setting
            lParam = New RDParameter
            lParam.Name = "iRow"
            lParam.Value = iRow
            lRedoParams.Add(1, lParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    Public Class SetFormat
        Inherits RDCommand

        ''' <summary>
        ''' Swaps whole format objects: undo passes iOldValue and redo passes iNewValue, one
        ''' argument each.
        ''' </summary>
        Public Sub New(ByVal iOldValue As IRD_Format, ByVal iNewValue As IRD_Format)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter
            lParam = New RDParameter
            lParam.Name = "Format"
            lParam.Value = iOldValue
            lUndoParams.Add(1, lParam)
            ' Redo parameter
            lParam = New RDParameter
            lParam.Name = "Format"
            lParam.Value = iNewValue
            lRedoParams.Add(1, lParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
        ''' <summary>
        ''' Builds one RDFormats per side, keyed like iCells: undo maps each key to that cell's
        ''' VisibleFormat at construction time, and redo maps every key to the same iNewFormat. For
        ''' cells k1 and k2 showing f1 and f2, undo gets {k1: f1, k2: f2} and redo gets {k1: new,
        ''' k2: new}, each passed as one argument.
        ''' </summary>
        Public Sub New(ByVal iCells As RDCells, ByVal iNewFormat As RDbFormat)
            ' Undo and Redo parameters list

            Dim lUndoFormats As New RDFormats
            Dim lRedoFormats As New RDFormats
            Dim lUndoParam As New RDParameter
            Dim lRedoParam As New RDParameter
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList

            Dim lCell As RDCell
            Dim lKey As Object
            ' An empty iCells yields empty collections, but each side still passes one argument.
            For Each lKey In iCells.Keys
                lCell = RDReportCommon.cRDCell(iCells.Item(lKey))
                ' Formats are read here, so the command must be built before the new format is
                ' applied, or undo would restore the new format.
                lUndoFormats.Add(lKey, lCell.VisibleFormat)
                lRedoFormats.Add(lKey, iNewFormat)
            Next

            lUndoParam.Name = "Formats"
            lUndoParam.Value = lUndoFormats
            lUndoParams.Add(1, lUndoParam)
            lRedoParam.Name = "Formats"
            lRedoParam.Value = lRedoFormats
            lRedoParams.Add(1, lRedoParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' Each side passes two arguments, the height under key 1 and False under key 2; the SortedList
    ''' keys fix this order in the reflected call.
    ''' </summary>
    Public Class SetRowHeight
        Inherits RDCommand

        Public Sub New(ByVal iOldValue As Integer, ByVal iNewValue As Integer)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter
            lParam = New RDParameter
            lParam.Name = "Row Height"
            lParam.Value = iOldValue
            lUndoParams.Add(1, lParam)
            lParam = New RDParameter
            lParam.Name = "iFromEvent"
            lParam.Value = False
            lUndoParams.Add(2, lParam)
            ' Redo parameter
            lParam = New RDParameter
            lParam.Name = "Row Height"
            lParam.Value = iNewValue
            lRedoParams.Add(1, lParam)
            lParam = New RDParameter
            lParam.Name = "iFromEvent"
            lParam.Value = False
            lRedoParams.Add(2, lParam)

            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class

    ''' <summary>
    ''' Unlike SetRowHeight, each side passes the width as its only argument.
    ''' </summary>
    Public Class SetColumnWidth
        Inherits RDCommand
        Public Sub New(ByVal iOldValue As Integer, ByVal iNewValue As Integer)
            ' Undo and Redo parameters list
            Dim lUndoParams As New SortedList
            Dim lRedoParams As New SortedList
            Dim lParam As RDParameter
            ' Undo parameter
            lParam = New RDParameter
            lParam.Name = "Column Width"
            lParam.Value = iOldValue
            lUndoParams.Add(1, lParam)
            ' Redo parameter
            lParam = New RDParameter
            lParam.Name = "Column Width"
            lParam.Value = iNewValue
            lRedoParams.Add(1, lParam)
            ' Parameters value setting
            mCommandStruct.UndoParams = lUndoParams
            mCommandStruct.RedoParams = lRedoParams
        End Sub
    End Class
End Class
