Imports System.Linq
Imports com.sap.bi.et.ReportDesigner
Imports Syncfusion.Windows.Forms.Tools.XPMenus

' The designer keeps its state in shared members: its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the designer the way the launcher does and works in its window while it is shown.
''' </summary>
Friend Module DesignerSession

    ''' <summary>
    ''' Calls iStart (a Run of the designer, which shows its window and returns when it closes) and,
    ''' once the window is shown, iJob on its thread; then closes the window. A failure of iJob is
    ''' thrown again after Run returned. With iAnswers, the designer runs in its unit-test mode and
    ''' its questions take these answers (separated by backslashes) instead of waiting for a user.
    ''' </summary>
    Public Sub WhileShown(ByVal iStart As Action, ByVal iJob As Action(Of RDController), Optional ByVal iAnswers As String = Nothing)
        Dim lError As Exception = Nothing
        com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = iAnswers IsNot Nothing
        com.sap.bi.et.common.appl.Log.Trace.Unit.InputString = iAnswers
        Dim lTimer As New Timer With {.Interval = 200}
        AddHandler lTimer.Tick, Sub()
                                    Dim lMain As Form = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(iForm) TypeOf iForm Is RDfMain AndAlso iForm.Visible)
                                    If lMain Is Nothing Then Return
                                    lTimer.Stop()
                                    Try
                                        iJob(RDReportCommon.Controller)
                                    Catch ex As Exception
                                        lError = ex
                                    End Try
                                    lMain.Close()
                                End Sub
        lTimer.Start()
        Try
            iStart()
        Finally
            lTimer.Dispose()
            com.sap.bi.et.common.appl.Log.Trace.UnitTestsMode = False
        End Try
        If lError IsNot Nothing Then Throw New Exception("The job failed in the designer's window", lError)
    End Sub

    ''' <summary>The controls below iControl, at any depth.</summary>
    Public Function Descendants(ByVal iControl As Control) As IEnumerable(Of Control)
        Return iControl.Controls.Cast(Of Control).SelectMany(Function(iChild) {iChild}.Concat(Descendants(iChild)))
    End Function

    ''' <summary>
    ''' The item of a menu or its sub-menus whose text (without its access-key mark) starts with iText.
    ''' </summary>
    Public Function FindMenuItem(ByVal iParent As ParentBarItem, ByVal iText As String) As BarItem
        For Each lItem As BarItem In iParent.Items
            If lItem.Text.Replace("&", "").StartsWith(iText) Then Return lItem
            If TypeOf lItem Is ParentBarItem Then
                Dim lFound As BarItem = FindMenuItem(CType(lItem, ParentBarItem), iText)
                If lFound IsNot Nothing Then Return lFound
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The item iID of the shown main window's menus and bars; its PerformClick runs the command as
    ''' the window's dispatcher does (not while it is disabled).
    ''' </summary>
    Public Function Command(ByVal iID As String) As BarItem
        Dim lMain As Form = Application.OpenForms.OfType(Of RDfMain).First(Function(iForm) iForm.Visible)
        Dim lManager As MainFrameBarManager = CType(GetType(RDfMain).GetProperty("ctlMainFrameBarManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(lMain), MainFrameBarManager)
        Return lManager.Items.OfType(Of BarItem).First(Function(iItem) iItem.ID = iID)
    End Function

    ''' <summary>
    ''' Selects iRange (grid coordinates, header row and column 0) in the page grid of iBlock as the
    ''' mouse does: the designer builds its selection from the grid's SelectionChanged.
    ''' </summary>
    Public Sub SelectInGrid(ByVal iBlock As RDBlock, ByVal iRange As Syncfusion.Windows.Forms.Grid.GridRangeInfo)
        Dim lControls As New Queue(Of Control)({RDReportCommon.Controller.RDControl.MainDocument})
        Do
            Dim lControl As Control = lControls.Dequeue()
            If TypeOf lControl Is RDGrid AndAlso CType(lControl, RDGrid).Block Is iBlock Then
                CType(lControl, RDGrid).GridControl1.Selections.Clear()
                CType(lControl, RDGrid).GridControl1.Selections.SelectRange(iRange, True)
                Return
            End If
            For Each lChild As Control In lControl.Controls
                lControls.Enqueue(lChild)
            Next
        Loop
    End Sub

    Public Function Cell(ByVal iBlock As Integer, ByVal iRow As Integer, ByVal iColumn As Integer) As RDCell
        Dim lBlock As RDBlock = RDReportCommon.cRDBlock(RDReportCommon.Controller.Report.Blocks(iBlock))
        Dim lRow As RDRow = lBlock.GetRows.Values.OfType(Of RDRow).ElementAt(iRow - 1)
        Return lRow.getCells.Values.OfType(Of RDCell).ElementAt(iColumn - 1)
    End Function

    ''' <summary>Selects iElement in the page as a click in the report tree does.</summary>
    Public Function SelectInPage(ByVal iElement As IRD_Element) As RDControl
        Dim lControl As RDControl = RDReportCommon.Controller.RDControl
        lControl.MainDocument.MainPage.SelectElement(iElement)
        lControl.MainDocument.CurrentSelection = New RDSelection(iElement)
        Return lControl
    End Function

    ''' <summary>Clicks the item of iMenu whose text starts with iText (searched in submenus too).</summary>
    Public Sub ClickMenu(ByVal iMenu As PopupMenu, ByVal iText As String)
        FindMenuItem(iMenu.ParentBarItem, iText).PerformClick()
    End Sub

    ''' <summary>Once a dialog shows over the main window, hands it to iAnswer.</summary>
    Public Sub WhenDialog(ByVal iAnswer As Action(Of Form))
        Dim lTimer As New Timer With {.Interval = 200}
        AddHandler lTimer.Tick, Sub()
                                    Dim lDialog As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(iForm) iForm.Modal AndAlso iForm.Visible AndAlso Not TypeOf iForm Is RDfMain)
                                    If lDialog Is Nothing Then Return
                                    lTimer.Dispose()
                                    iAnswer(lDialog)
                                End Sub
        lTimer.Start()
    End Sub

End Module
