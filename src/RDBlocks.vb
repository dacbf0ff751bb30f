Public Class RDBlocks
    Inherits RDbElements

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' returns the header/body/footer block of the given type
    ''' </summary>
    Public Overloads ReadOnly Property GetBlocks(ByVal iType As RDConstants.RDBlocktypes) As RDBlocks
        Get
            ' The result holds at most one block, the first match in Values order.
            Dim htmlColl As New RDBlocks

            For Each iElem As RDBlock In Me.Values
                If iElem.BlockType Is iType Then
                    htmlColl.Add(iElem)
                    'Be aware! the return state here is of importance.
                    'If there is more than one block of this type it is only meanigful to take the
                    'the first one
                    Return htmlColl
                End If
            Next
            ' No match gives Nothing rather than an empty collection, so callers must check
            ' for it.
            Return Nothing
        End Get
    End Property


    Public ReadOnly Property GetMaxReportWidth() As Integer
        Get
            Dim oColl As ICollection = Values
            Dim oBlock As RDBlock
            Dim iProf, iMaxProf As Integer

            For Each oBlock In oColl
                iProf = oBlock.Width
                If iProf > iMaxProf Then
                    iMaxProf = iProf
                End If
            Next
            ' The maximum starts at zero, so an empty collection or only non-positive widths
            ' gives 0.
            Return iMaxProf

        End Get
    End Property
End Class
