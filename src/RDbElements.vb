Imports com.sap.bi.et.common.appl

''' <summary>
''' This class holds the elements of a report, keyed by their position, and handles addition, insertion and removal.
''' </summary>
Public MustInherit Class RDbElements
    Inherits SortedList
    Implements IRD_Elements

#Region "c'tor/d'tor"
    Public Sub New()
    End Sub
#End Region

#Region "implementation IRd_Elements"
    Public Event Item_added As IRD_Elements.Item_addedEventHandler Implements IRD_Elements.Item_added
    Public Overloads Sub Add(ByVal iElement As IRD_Element) Implements IRD_Elements.Add
        ' Positions start at 1, so with keys 1 to 3 the new element is stored under key 4.
        Add(Count + 1, iElement)
    End Sub

    Public Overloads Sub Add(ByVal iElements As IRD_Elements) Implements IRD_Elements.Add
        Dim i As Integer
        For i = 1 To iElements.Count
            Dim sElement As IRD_Element = iElements.Item(i)
            Add(Count + 1, sElement)
        Next
    End Sub

    Public Overridable Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement) Implements IRD_Elements.Append_XML
        Dim lElement As IRD_Element
        ' Values come back in ascending key order, so the XML follows the element positions.
        For Each lElement In Me.Values
            lElement.Append_XML(lVersion, iParentNode)
        Next
    End Sub

    Public Function Item(ByVal iCount As Integer) As IRD_Element Implements IRD_Elements.Item
        ' This looks up by key, not by index, and a position with no element returns Nothing.
        Return CType(Me(iCount), IRD_Element)
    End Function

    ''' <summary>
    ''' This method inserts an element at a specific position and moves all positions below that position down one index.
    ''' </summary>
    ''' <param name="iElement">Element to be inserted.</param>
    ''' <param name="iPosition">Position to insert the element at</param>
    Public Overridable Sub InsertAt(ByVal iElement As IRD_Element, ByVal iPosition As Integer) Implements IRD_Elements.InsertAt
        Dim sLastRowIndex As Integer = Me.Count
        Dim sElement As IRD_Element
        ' Walking from the highest key down frees each target key before it is reused, since Add
        ' throws on a duplicate key. With keys 1 to 3 and iPosition 2, element 3 moves to 4,
        ' element 2 moves to 3, and the new element takes 2.
        For sCount As Integer = sLastRowIndex To iPosition Step -1
            sElement = CType(Me(sCount), IRD_Element)
            If Not sElement Is Nothing Then
                ' The element is removed under its own PositionInCollection, so that value must
                ' equal its key.
                MyBase.Remove(sElement.PositionInCollection)
                sElement.SetPositionInCollection(sElement.PositionInCollection + 1)

                Me.Add(sElement.PositionInCollection, sElement)
            End If

        Next

        iElement.SetPositionInCollection(iPosition)
        Me.Add(iElement.PositionInCollection, iElement)
    End Sub

    Public Sub RemoveKey(ByVal iPosition As Integer)
        'The values of the sortedlist are shifted one up, thus the key shifting

        Dim sElement As IRD_Element
        Dim sCount As Integer
        Dim pLastKey As Integer

        Try
            ' This is read before the removal because Count drops by one afterwards.
            pLastKey = Me.Count

            'Removing the element to be deleted
            MyBase.Remove(iPosition)

            'Looping all the following elements and renumbering them
            For sCount = iPosition + 1 To pLastKey
                ' Ascending order fills each freed key from the one above it. With keys 1 to 4,
                ' removing 2 moves 3 to 2 and then 4 to 3.
                sElement = CType(Me(sCount), IRD_Element)

                MyBase.Remove(sCount)
                sElement.SetPositionInCollection(sCount - 1)
                Me.Add(sCount - 1, sElement)
            Next

        Catch ex As Exception
            ' Exceptions are logged and not passed on to the caller.
            Log.Debug.Exception(ex)
        End Try
    End Sub

    Public Overloads Sub Remove(ByVal iKey As Object) Implements IRD_Elements.Remove
        ' Only integer keys cause renumbering; any other key is removed without shifting the rest.
        If (TypeOf iKey Is Int32) Then
            Me.RemoveKey(CType(iKey, Integer))
        Else
            MyBase.Remove(iKey)
        End If
    End Sub


    Public Overloads Sub Clear() Implements IRD_Elements.Clear
        MyBase.Clear()
    End Sub

    Public Function GetKeyByGuid(ByVal iGuid As String) As Object Implements IRD_Elements.GetKeyByGuid
        ' This is a linear scan in key order, so the first match wins; Nothing means no element
        ' has that Guid.
        For Each sKey As Object In Me.Keys

            Dim sElement As IRD_Element = CType(MyBase.Item(sKey), IRD_Element)
            If iGuid = sElement.Guid Then
                Return sKey
            End If
        Next
        Return Nothing
    End Function


#End Region

End Class
