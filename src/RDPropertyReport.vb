' Shows a report's general properties: its technical name, read-only, and an editable description.
' Initialize fills the fields and raises InitializingJustNow while doing so. A changed description
' is written back to the report when the box loses focus or Enter is pressed, and a property
' redraw is then requested. PropertiesToXML reads the text boxes, not the report, so it reflects
' what is shown.
Option Explicit On 
Option Strict On

Imports System.ComponentModel
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports com.sap.bi.et.Communication

Public Class RDPropertyReport

    Private WithEvents treeNode As TreeViewAdv
    Private pRDReport As RDReport
    ''' <summary>
    ''' Backs InitializingJustNow; starts True and stays True until the first Initialize call with a
    ''' report completes.
    ''' </summary>
    Private pInInitialize As Boolean = True
    Private pToolTip As ToolTip = New ToolTip

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitDlg()

    End Sub

    Protected Property InitializingJustNow() As Boolean
        Get
            Return pInInitialize
        End Get
        Set(ByVal Value As Boolean)
            pInInitialize = Value
        End Set
    End Property

    Private Sub InitDlg()
        grpPropertiesGeneral.Text = RDCommon.GetTextFromBW("077", "General", "", "", "", "")
        lblName.Text = RDCommon.GetTextFromBW("401", "Name", "", "", "", "")
        lblDescription.Text = BExTextPool.BWTextReport("RSZTEXTS", "270", "Description", New String() {})
        ' The delay is in milliseconds, so 1000000 keeps a tooltip up for about 16.7 minutes.
        pToolTip.AutoPopDelay = 1000000
    End Sub

    Public Sub Initialize(ByVal iRDReport As RDReport)
        ' A Nothing report only hides the panel; pRDReport keeps whatever report was set before.
        If iRDReport Is Nothing Then
            pnlMainPropertiesGeneral.Visible = False
            Exit Sub
        End If
        InitializingJustNow = True
        pnlMainPropertiesGeneral.Visible = True
        pRDReport = iRDReport
        txtName.Text = iRDReport.TechName
        txtName.ReadOnly = True
        txtDescription.Text = iRDReport.Description
        InitializingJustNow = False
    End Sub

    Private Sub txtDescription_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDescription.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter commits at once through the Leave logic, which ignores its event argument.
            txtDescription_Leave(sender, Nothing)
        End If

    End Sub

    Private Sub txtDescription_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.Leave
        If txtDescription.ReadOnly Then Exit Sub
        ' Unchanged text returns early, so no redraw is raised.
        If txtDescription.Text = pRDReport.Description Then Exit Sub
        pRDReport.Description = txtDescription.Text
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.cPROP, Nothing, Nothing)
    End Sub

    Public Function PropertiesToXML() As String
        Dim lText As String = "<PROP>"
        If pRDReport Is Nothing Then
            lText &= "<OBJ>NOTHING</OBJ>"
        Else
            ' For example, name R1 and description Sales give <PROP><OBJ type="RDREPORT" name="R1"
            ' description="Sales" /></PROP>.
            lText &= "<OBJ type=""RDREPORT""" & _
                     " name=""" & txtName.Text & """" & _
                     " description=""" & txtDescription.Text & """" & _
                     " />"
        End If
        lText &= "</PROP>"
        Return lText
    End Function

End Class
