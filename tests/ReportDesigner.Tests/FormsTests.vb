Imports System.Linq
Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' The forms and controls with resources, and the window jobs of the main window (views, rulers, panes).
''' </summary>
Public Class FormsTests

    ''' <summary>
    ''' The forms and controls with resources that a job opens and no other test opens (the border
    ''' drop-down, Edit Format with its editor, the hierarchy formatting choice) can be built and disposed.
    ''' </summary>
    <Fact>
    Public Sub EachFormWithResourcesCanBeBuilt()
        Dim lFailed As New List(Of String)
        Dim lBuilds As New Dictionary(Of String, Func(Of IDisposable)) From {
            {"EditBorderCtl", Function() New EditBorderCtl},
            {"RDbFormatDialogForm", Function() New RDbFormatDialogForm},
            {"RDfHierarchyFormatting", Function() New RDfHierarchyFormatting}}
        RDCommon.Offline = True
        For Each lBuild As KeyValuePair(Of String, Func(Of IDisposable)) In lBuilds
            Try
                lBuild.Value.Invoke().Dispose()
            Catch ex As Exception
                lFailed.Add(lBuild.Key & ": " & ex.ToString())
            End Try
        Next
        Assert.True(lFailed.Count = 0, String.Join(vbCrLf, lFailed))
    End Sub

    ''' <summary>
    ''' The server error dialog shows its sentences, not their keys, and the exception's text.
    ''' </summary>
    <Fact>
    Public Sub TheServerErrorDialogShowsItsTextsAndTheError()
        Using lDialog As New BExServerError(New com.sap.bi.et.analyzer.api.BExApplication.BExConnectionLostException("Connection reset"))
            Assert.Equal({"Due to this, the connection had to be closed.", "Connection reset"}, {"lblConnectionClosed", "tbxErrorText"}.Select(Function(iName) lDialog.Controls.Find(iName, True)(0).Text))
        End Using
    End Sub

    ''' <summary>
    ''' Opens the main window's menu iMenu and clicks its entry iText, as the user does.
    ''' </summary>
    Private Shared Sub ClickMenu(ByVal iMenu As String, ByVal iText As String)
        Dim lMain As Form = Application.OpenForms.OfType(Of RDfMain).First()
        Dim lMenu As ToolStripMenuItem = Descendants(lMain).OfType(Of MenuStrip).SelectMany(Function(iStrip) iStrip.Items.OfType(Of ToolStripMenuItem)).First(Function(iItem) iItem.Text.Replace("&", "") = iMenu)
        lMenu.ShowDropDown()
        Dim lEntry As ToolStripItem = lMenu.DropDownItems.OfType(Of ToolStripItem).First(Function(iItem) iItem.Text.Replace("&", "") = iText)
        lMenu.HideDropDown()
        lEntry.PerformClick()
    End Sub

    ''' <summary>
    ''' A Friend control of iOwner (the designer's WithEvents fields).
    ''' </summary>
    Private Shared Function Part(ByVal iOwner As Object, ByVal iName As String) As Control
        Return CType(iOwner.GetType().GetProperty(iName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(iOwner), Control)
    End Function

    ''' <summary>
    ''' View menu: each docked pane, the rulers and the group-level column hide and show again.
    ''' </summary>
    <Fact>
    Public Sub ViewMenuHidesAndShowsPanesRulersAndGroupLevel()
        Dim lDesigner As New RDbReportDesigner
        Dim lStates As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
            Dim lControl As RDControl = iController.RDControl
            Dim lPanes As New Dictionary(Of String, String) From {{"Report Structure", "trvwReport"}, {"Field Catalog", "trvwFieldCatalog"}, {"Properties", "RdPropertyContainer"}, {"Format Catalog", "sgrdFormat"}}
            For Each lPane As KeyValuePair(Of String, String) In lPanes
                ClickMenu("View", lPane.Key)
                lStates.Add(lPane.Key & Part(lControl, lPane.Value).Visible)
                ClickMenu("View", lPane.Key)
                lStates.Add(lPane.Key & Part(lControl, lPane.Value).Visible)
            Next
            For lTimes As Integer = 1 To 2
                ClickMenu("View", "Ruler")
                lStates.Add("Ruler" & Part(lControl.MainDocument, "ctlRulerHorizontal").Visible)
                ClickMenu("View", "Group Level")
                lStates.Add("Group Level" & lControl.MainDocument.MainPage.ShowGroupLevel)
            Next
        End Sub)
        Assert.Equal({"Report StructureFalse", "Report StructureTrue", "Field CatalogFalse", "Field CatalogTrue", "PropertiesFalse", "PropertiesTrue",
                      "Format CatalogFalse", "Format CatalogTrue", "RulerFalse", "Group LevelFalse", "RulerTrue", "Group LevelTrue"}, lStates)
    End Sub

    ''' <summary>
    ''' A unit chosen on a ruler's menu reaches both rulers and the status bar, not the report's design unit.
    ''' </summary>
    <Fact>
    Public Sub RulerUnitChosenOnTheRulerReachesBothRulersAndStatusBar()
        Dim lDesigner As New RDbReportDesigner
        Dim lUnits As New List(Of String)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
            Dim lDocument As RDDocument = iController.RDControl.MainDocument
            Dim lMain As Form = Application.OpenForms.OfType(Of RDfMain).First()
            Dim lHorizontal As RDRulerControl.RulerControl = CType(Part(lDocument, "ctlRulerHorizontal"), RDRulerControl.RulerControl)
            Dim lVertical As RDRulerControl.RulerControl = CType(Part(lDocument, "ctlRulerVertical"), RDRulerControl.RulerControl)
            lHorizontal.ContextMenu.MenuItems.OfType(Of MenuItem).First(Function(iItem) iItem.Text = "cm").PerformClick()
            lUnits.Add(CStr(lVertical.ScaleMode = RDRulerControl.enumScaleMode.cm))
            lUnits.Add(CStr(Descendants(lMain).OfType(Of RDStatusBarTextPanel).Any(Function(iPanel) iPanel.Controls(0).Text = "cm")))
            lUnits.Add(iController.Report.DesignUnit.ToString)
        End Sub)
        Assert.Equal({"True", "True", "pixel"}, lUnits)
    End Sub

    ''' <summary>
    ''' A node clicked in the report-structure tree selects its element in the page, also after another selection.
    ''' </summary>
    <Fact>
    Public Sub ReportTreeNodeSelectsItsElement()
        Dim lDesigner As New RDbReportDesigner
        Dim lSelected As New List(Of Boolean)
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
            Dim lTree As RDTreeEnhanced = CType(Part(iController.RDControl, "trvwReport"), RDTreeEnhanced)
            Dim lNodes As New List(Of Syncfusion.Windows.Forms.Tools.TreeNodeAdv)
            Dim lAdd As Action(Of Syncfusion.Windows.Forms.Tools.TreeNodeAdvCollection) = Nothing
            lAdd = Sub(iNodes)
                       For Each lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In iNodes
                           lNodes.Add(lNode)
                           lAdd(lNode.Nodes)
                       Next
                   End Sub
            lAdd(lTree.InternalTreeView.Nodes)
            For Each lType As Type In {GetType(RDCell), GetType(RDGroup), GetType(RDRow), GetType(RDBlock)}
                Dim lNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = lNodes.First(Function(iNode) lType.IsInstanceOfType(iNode.Tag))
                lTree.SelectedNode = lNode
                lSelected.Add(iController.RDControl.MainDocument.CurrentSelection IsNot Nothing AndAlso iController.RDControl.MainDocument.CurrentSelection.RDElement Is lNode.Tag)
            Next
        End Sub)
        Assert.Equal({True, True, True, True}, lSelected)
    End Sub

    ''' <summary>
    ''' The status bar shows the text of the last operation in its message panel (unit-test mode: the
    ''' format catalog, which posts texts too, is rebuilt at once and not later by a thread).
    ''' </summary>
    <Fact>
    Public Sub StatusBarShowsTheLastOperation()
        Dim lDesigner As New RDbReportDesigner
        Dim lText As String = Nothing
        DesignerSession.WhileShown(Sub() lDesigner.Run(True), Sub(iController)
            ClickMenu("Insert", "Report Section")
            Dim lMain As Form = Application.OpenForms.OfType(Of RDfMain).First()
            Dim lBar As com.sap.bi.et.common.BExSB.BExStatusBar = Descendants(lMain).OfType(Of com.sap.bi.et.common.BExSB.BExStatusBar).First()
            lText = If(lBar.Panels(0).Visible, lBar.Panels(0).Text, "")
        End Sub, "")
        Assert.Equal("New section has been inserted", lText)
    End Sub

End Class
