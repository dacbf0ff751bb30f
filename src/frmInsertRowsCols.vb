' A dialog asks how many rows or columns to insert and on which side, then exposes the answer
' through read-only properties. The caller sets InsertionType before the form loads. Load then
' picks the captions and resets the count to 1. OK and Cancel only set DialogResult, which closes
' a form shown with ShowDialog. ProcessOffline fills the same controls from a "number\direction"
' string, so the properties can be read without user input.
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.ReportDesignerCommunicator

Public Class frmInsertRowsCols
    Inherits System.Windows.Forms.Form

    Public Enum eInsertionType
        Rows
        Columns
    End Enum

#Region "Properties"
    Public ReadOnly Property NumberOfRowsCols() As Integer
        Get
            ' The up-down control holds a Decimal, so it is converted to Integer here.
            Return CType(Me.numNumber.Value, Integer)
        End Get
    End Property

    ''' <summary>
    ''' The choice combines the checked radio button with InsertionType. For example,
    ''' rbtBelowOrRight with Columns gives Right, and with Rows gives Below.
    ''' </summary>
    Public ReadOnly Property Direction() As RDReportCommon.InsertDirection
        Get
            If rbtAboveOrLeft.Checked Then
                Select Case Me.InsertionType
                    Case eInsertionType.Columns
                        Return RDReportCommon.InsertDirection.Left
                    Case eInsertionType.Rows
                        Return RDReportCommon.InsertDirection.Above
                    Case Else
                        Log.Trace.Fail("NI", "")
                End Select
            ElseIf rbtBelowOrRight.Checked Then
                Select Case Me.InsertionType
                    Case eInsertionType.Columns
                        Return RDReportCommon.InsertDirection.Right
                    Case eInsertionType.Rows
                        Return RDReportCommon.InsertDirection.Below
                    Case Else
                        Log.Trace.Fail("NI", "")

                End Select
            Else
                Log.Debug.Fail("not possible", "")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Defaults to Rows, so a form shown without setting InsertionType uses the row captions.
    ''' </summary>
    Private mInsertionType As eInsertionType = eInsertionType.Rows
    Public Property InsertionType() As eInsertionType
        Get
            Return mInsertionType
        End Get
        Set(ByVal Value As eInsertionType)
            mInsertionType = Value
        End Set
    End Property
#End Region

    Private Sub frmInsertRowsCols_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load resets the count to 1 each time, so a reused form does not keep the previous value.
        numNumber.Value = 1
        Select Case mInsertionType
            Case eInsertionType.Rows
                ' Each caption is looked up by its key, with the English text as the fallback
                ' argument.
                Me.Text = RDCommon.GetTextFromBW("229", "Insert Rows", "", "", "", "")
                Me.lblDescription.Text = RDCommon.GetTextFromBW("480", "Number of Rows", "", "", "", "")
                Me.rbtAboveOrLeft.Text = RDCommon.GetTextFromBW("481", "Above", "", "", "", "")
                Me.rbtBelowOrRight.Text = RDCommon.GetTextFromBW("482", "Below", "", "", "", "")
                Me.grpDirection.Text = RDCommon.GetTextFromBW("484", "Direction", "", "", "", "")
            Case eInsertionType.Columns
                Me.Text = RDCommon.GetTextFromBW("228", "Insert Columns", "", "", "", "")
                Me.lblDescription.Text = RDCommon.GetTextFromBW("483", "Number of Columns", "", "", "", "")
                Me.rbtAboveOrLeft.Text = RDCommon.GetTextFromBW("447", "Left", "", "", "", "")
                Me.rbtBelowOrRight.Text = RDCommon.GetTextFromBW("448", "Right", "", "", "", "")
                Me.grpDirection.Text = RDCommon.GetTextFromBW("484", "Direction", "", "", "", "")
            Case Else
                Log.Trace.Fail("else", "")
        End Select
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#Region "ProcessOffline"
    Public Sub ProcessOffline()
        ' The input is split on the backslash. For example, "3\Left" yields "3" and "Left", which
        ' sets the count to 3 and checks rbtAboveOrLeft.
        Dim par As String = Log.Trace.Unit.InputString
        Dim parparts() As String = par.Split("\"c)

        If parparts.Length <> 2 Then
            Throw New Exception("wrong usage!, should be 'number\direction'")
        End If

        ' Integer.Parse throws on non-numeric text. The control also rejects values outside its
        ' own Minimum and Maximum.
        Me.numNumber.Value = Integer.Parse(parparts(0))

        ' Matching is case-insensitive. "left" and "above" check the same button, so "above" on a
        ' Columns form still gives Left.
        Select Case parparts(1).ToLower
            Case "left"
                Me.rbtAboveOrLeft.Checked = True
            Case "right"
                Me.rbtBelowOrRight.Checked = True
            Case "above"
                Me.rbtAboveOrLeft.Checked = True
            Case "below"
                Me.rbtBelowOrRight.Checked = True
            Case Else
                Throw New Exception("wrong usage direction! , should be 'left or right or above or belove'")
        End Select
    End Sub
#End Region
End Class
