Imports System.ComponentModel
Imports com.sap.bi.et.common.appl
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Tools

''' <summary>
''' TreeView class that notifies views wenn contextmenus be opened
''' </summary>
''' <remarks></remarks>
Partial Public Class RDTree : Inherits TreeViewAdv

#Region "declarations"
    ''' <summary>EventHandler for the node that is right-clicked before the contextmenu opens</summary>
    Public Delegate Sub NodeChangedBeforeContextmenuEventHandler(ByVal iNode As TreeNodeAdv)

    ''' <summary>event raised with the node that is right-clicked before the contextmenu opens</summary>
    Public Event NodeChangedBeforeContextmenu As NodeChangedBeforeContextmenuEventHandler
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This event is overwritten because ef Lost Focus Bug in AllThemes 5.030... 
    ''' e.g. looking in ExHP1 - a good place for Events that are to be canceled...
    ''' The except in this onLostFocus event will close ExHP1
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        Try
            ' Exceptions from the base handler are logged and swallowed rather than
            ' propagated.
            MyBase.OnLostFocus(e)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' overwritten onMouseDown event to find out if mouse is clicked with right mousebutton and
    ''' tell this anybody interested in it
    ''' </summary>
    ''' <param name="e">eventargs</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The event is raised before the base class handles the click, so listeners see the
        ' node before the context menu opens. lNode is Nothing when the click hits no node.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim lNode As TreeNodeAdv = Me.PointToNode(New System.Drawing.Point(e.X, e.Y))
            RaiseEvent NodeChangedBeforeContextmenu(lNode)
        End If

        ' Exceptions from the base handler are logged and swallowed, so a failing click never
        ' reaches the caller.
        Try
            MyBase.OnMouseDown(e)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

#Region "Methods"

    Public Function TreeToString() As String
        Dim lTreeString As String = ""
        Dim lNode As TreeNodeAdv = Root

        TreeToStringRecursive(lNode, lTreeString)

        Return lTreeString
    End Function

    Private Sub TreeToStringRecursive(ByVal lNode As TreeNodeAdv, ByRef lTreeString As String)
        ' The replacements keep the text from breaking the tags. For example, "A<B & C>"
        ' becomes "A[B and C]".
        lTreeString &= "<NODE TEXT=""" & lNode.Text.Replace("<", "[").Replace(">", "]").Replace("&", "and").Replace("""", "'") & """ >" & vbNewLine

        Dim lObject As TreeNodeAdv
        For Each lObject In lNode.Nodes
            TreeToStringRecursive(lObject, lTreeString)
        Next

        ' Each node closes only after all its children, so the output nests in depth-first
        ' order.
        lTreeString &= "</NODE>" & vbNewLine
    End Sub

    ''' <summary>
    ''' Returns the contextmenu for whole Tree.
    ''' Value CONTEXT_MENU_OK for a node if menu is created and accessible for that node is true
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContextMenuToString() As String
        Dim lTreeString As String = ""
        Dim lNode As TreeNodeAdv = Root

        ContextMenuToStringRecursive(lNode, lTreeString)
        Return lTreeString
    End Function

    ''' <summary>
    ''' Pendant to format TREE_SELECTION in the config XML file
    ''' </summary>
    ''' <param name="lNode"></param>
    ''' <param name="lTreeString"></param>
    ''' <remarks></remarks>
    Private Sub ContextMenuToStringRecursive(ByVal lNode As TreeNodeAdv, ByRef lTreeString As String)
        lTreeString &= "<NODE TEXT=""" & lNode.Text.Replace("<", "[").Replace(">", "]").Replace("&", "and").Replace("""", "'") & """ >" & vbNewLine
        ' A node without a Tag gets a context menu entry only when its text is "root".
        If lNode.Tag Is Nothing Then 'it is Report node
            If lNode.Text = "root" Then
                CreateContextMenuString(RDReportCommon.Controller.Report.GetContextMenu, lTreeString, "REPORT")
            End If
        Else
            ' A Tag that is not an RDbElement makes this cast throw.
            Dim lRDElement As RDbElement = CType(lNode.Tag, RDbElement)
            CreateContextMenuString(lRDElement.getContextMenu, lTreeString, lRDElement.DisplayString)
        End If

        Dim lObject As TreeNodeAdv
        For Each lObject In lNode.Nodes
            ContextMenuToStringRecursive(lObject, lTreeString)
        Next

        lTreeString &= "</NODE>" & vbNewLine
    End Sub

    Private Function CreateContextMenuString(ByVal lContextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu, _
                                             ByRef lTreeString As String, ByVal lComponentDesc As String) As String
        lTreeString &= "<CONTEXT_MENU_OK />" & vbNewLine
    End Function

    Private Function CreateContextMenuStringRecursive(ByVal lContextMenu As BarItem, ByRef lTreeString As String) As String
        If TypeOf lContextMenu Is ParentBarItem Then
            Dim lBarItem As BarItem
            For Each lBarItem In CType(lContextMenu, ParentBarItem).Items
                ' Items with text "-" are separators and are left out.
                If lBarItem.Text <> "-" Then
                    lTreeString &= "<ITEM text='" & lBarItem.Text & "'"
                    ' Only a ParentBarItem that has children gets nested items. Every other
                    ' item is written self-closing.
                    If TypeOf lBarItem Is ParentBarItem AndAlso CType(lBarItem, ParentBarItem).Items.Count > 0 Then
                        lTreeString &= " >" & vbNewLine
                        CreateContextMenuStringRecursive(lBarItem, lTreeString)
                        lTreeString &= "</ITEM>"
                    Else
                        lTreeString &= " />" & vbNewLine
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' helper function to reuse even for bw4hana because BICS and BICS-Tables
    ''' use another coordinates than "TABLE_AXIS/CELL" for the BW4HANA_Selectors node
    ''' </summary>
    ''' <param name="lCoordinates"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElementForTreeCoordinates(ByVal lCoordinates() As String) As Object
        Dim lNode As TreeNodeAdv = Root
        Return GetElementForTreeCoordinatesRecursive(lNode, lCoordinates, 0)
    End Function

    ''' <summary>
    ''' Coordinates are 1-based child positions, one per level. For example, {"2","1"} takes the
    ''' root's second child, then that node's first child, and returns its Tag.
    ''' </summary>
    Public Function GetElementForTreeCoordinatesRecursive(ByVal lNode As TreeNodeAdv, ByVal lCoordinates() As String, ByVal lLevel As Integer) As Object
        Dim lIndexForNode As Integer = -1
        Try
            ' A failed parse throws. An empty array, or a level past its end, also lands here.
            lIndexForNode = Integer.Parse(lCoordinates(lLevel))
        Catch ex As Exception
            ' Building the message reads lCoordinates(lLevel) again. If that read fails too
            ' (missing level or Nothing array), the message shows "N/A" instead.
            Dim lValue As String = "N/A"
            Try
                lValue = lCoordinates(lLevel)
            Catch ex1 As Exception
            End Try
            Throw New Exception("Provided index for node on level " & lLevel & " is not correct. Value: " & lValue)
        End Try

        Dim lCounter As Integer = 1
        Dim lObject As TreeNodeAdv
        For Each lObject In lNode.Nodes
            ' An index of 0, a negative index or one past the child count matches no node. The
            ' loop then ends without a Return, so the result is Nothing.
            If lCounter = lIndexForNode Then
                If lLevel = lCoordinates.Length - 1 Then
                    ' The last level returns the node's Tag, which may itself be Nothing.
                    Return CType(lObject.Tag, Object)
                Else
                    Return GetElementForTreeCoordinatesRecursive(lObject, lCoordinates, lLevel + 1)
                End If
            End If
            lCounter += 1
        Next
    End Function

#End Region
End Class
