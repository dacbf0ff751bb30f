''' <summary>
''' Holds one application-wide clipboard entry in shared fields, together with a cut flag and state
''' for moving single cell components. SetClipBoardEntry accepts only an RDSelection, clearing all
''' state first, and then raises a clipboard redraw; Reset clears every field. The component fields
''' are set separately through their properties and assume the entry was set in cut mode.
''' </summary>
Public Class RDClipBoard

    Private Shared pClipBoardEntry As IRD_DragableObject
    Private Shared pCutMode As Boolean

    Shared pOriginalComponentForCut As RDCellComponent = Nothing
    Shared pIsComponentCopy As Boolean = False

    ''' <summary>
    ''' Only SetClipBoardEntry stores an entry, and it accepts only an RDSelection, so this is true
    ''' exactly when the clipboard is not empty.
    ''' </summary>
    Public Shared ReadOnly Property CanCopy() As Boolean
        Get
            If TypeOf pClipBoardEntry Is RDSelection Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Any other element is rejected with a trace failure and leaves the clipboard empty, yet the
    ''' redraw notification below still fires.
    ''' </summary>
    Public Shared Sub SetClipBoardEntry(ByVal iElement As IRD_DragableObject, ByVal iCutMode As Boolean)
        If TypeOf iElement Is RDSelection Then
            Reset()
            pClipBoardEntry = iElement
            pCutMode = iCutMode
        Else
            common.appl.Log.Trace.Fail("Must be selection", "")
            Reset()
        End If
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.RedrawClipBoardRepeatItem, RDReportCommon.Controller.RDControl.MainDocument.CurrentSelection, Nothing)
    End Sub

    'Deletion/Movement of single cellcomponents
    Public Shared Property IsComponentCopy() As Boolean
        Get
            Return pIsComponentCopy
        End Get
        Set(ByVal Value As Boolean)
            pIsComponentCopy = Value
        End Set
    End Property
    Public Shared Property OriginalComponentForCut() As RDCellComponent
        Get
            Return pOriginalComponentForCut
        End Get
        Set(ByVal Value As RDCellComponent)
            ' Expects a cut-mode entry to be in place before the original component is recorded;
            ' the value is stored even when the assertion fails.
            common.appl.Log.Trace.Assert(pCutMode, "No information provided")
            pOriginalComponentForCut = Value
        End Set
    End Property

    Public Shared Sub Reset()
        pClipBoardEntry = Nothing
        pCutMode = False

        'delete-move of components
        pOriginalComponentForCut = Nothing
        pIsComponentCopy = False

    End Sub

    Public Shared ReadOnly Property IsCutMode() As Boolean
        Get
            Return pCutMode
        End Get
    End Property

    Public Shared ReadOnly Property ClipboardEntry() As IRD_DragableObject
        Get
            Return pClipBoardEntry
        End Get
    End Property


    Public Shared ReadOnly Property isEmpty() As Boolean
        Get
            If pClipBoardEntry Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Shared ReadOnly Property StoredSelection() As RDSelection
        Get
            If pClipBoardEntry Is Nothing Then
                Return Nothing
            Else
                Return CType(pClipBoardEntry.GetObject, RDSelection)
            End If
        End Get
    End Property

End Class
