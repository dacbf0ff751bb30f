' Modal dialog that asks whether hierarchy formatting for the dimension passed in through
' InfoObject should be based on hierarchy levels or on node types. InfoObject must be set before
' the form loads, because Load builds the prompt from its Hierarchy.Name and Text. OK stores the
' radio choice and is the only user action that lets the form close. The caller then reads
' HierFormatOption.
Option Strict On
Option Explicit On 

#Region "Imports"

Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.xmlserviceproxy

#End Region 'Imports 

Partial Public Class RDfHierarchyFormatting

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

    End Sub

#End Region 'Constructor 

#Region "Methods"

    Public WriteOnly Property InfoObject() As RDDimension
        Set(ByVal Value As RDDimension)
            pInfoObject = Value
        End Set
    End Property

    ''' <summary>
    ''' True when Levels of Hierarchy was chosen at OK; it stays False until OK is clicked.
    ''' </summary>
    Public ReadOnly Property HierFormatOption() As Boolean
        Get
            Return pHierFormatOptionLevel
        End Get
    End Property

#Region "Private"
#Region "Declaration(Members)"
    Private pHierFormatOptionLevel As Boolean
    Private pInfoObject As RDDimension
    ''' <summary>
    ''' The Closing handler reads this flag, so the close box and Alt+F4 cannot dismiss the
    ''' dialog. OK is the only way out for the user.
    ''' </summary>
    Private OkButtonClicked As Boolean = False
#End Region

#Region "Methods"

    Private Sub RDfHierarchyFormatting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = RDCommon.GetTextFromBW("487", "Format Hierarchy", "", "", "", "")
        btnOK.Text = RDCommon.GetTextFromBW("469", "OK", "", "", "", "")
        Log.Debug.Assert(Not (pInfoObject Is Nothing), "Set InfoObject for Hierarchy Format Option Dialog", "")
        Log.Debug.Assert(Not (pInfoObject.Hierarchy Is Nothing), "Set InfoObject.Hierarchy for Hierarchy Format Option Dialog", "")
        lblChooseOption.Text = RDCommon.GetTextFromBW("488", "Dataprovider contains active hierarchy", "", "", "", "") & vbCrLf & RDCommon.GetTextFromBW("293", "Hierarchy", "", "", "", "") + ": " + pInfoObject.Hierarchy.Name _
            + " (" + pInfoObject.Text + ")" + vbCrLf + vbCrLf + RDCommon.GetTextFromBW("489", "Select an option", "", "", "", "")
        grpOptions.Text = RDCommon.GetTextFromBW("490", "Formatting based on:", "", "", "", "")
        ' Levels is preselected, so pressing OK straight away yields True.
        rdbHierLevel.Checked = True
        rdbHierLevel.Text = RDCommon.GetTextFromBW("491", "Levels of Hierarchy", "", "", "", "")
        rdbHierNodeType.Text = RDCommon.GetTextFromBW("492", "Type of Hierarchy Nodes", "", "", "", "")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        pHierFormatOptionLevel = rdbHierLevel.Checked
        ' Must be set before DialogResult, since assigning DialogResult starts the close and the
        ' Closing handler would otherwise cancel it.
        OkButtonClicked = True
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub RDfHierarchyFormatting_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim closingArgs As Windows.Forms.FormClosingEventArgs = TryCast(e, Windows.Forms.FormClosingEventArgs)
        ' Cancels closing while OK has not been clicked and the reason is a user close, or is
        ' unknown because the arguments are not FormClosingEventArgs. Other reasons, such as a
        ' system shutdown, are let through.
        If Not OkButtonClicked AndAlso (closingArgs Is Nothing OrElse closingArgs.CloseReason = Windows.Forms.CloseReason.UserClosing) Then
            e.Cancel = True
        End If
    End Sub

#End Region 'Methods 

#End Region 'Private

#End Region 'Methods

End Class
