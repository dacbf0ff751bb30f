Option Explicit On

''' <summary>
''' The OK and Cancel button bar at the bottom of a dialog.
''' </summary>
Public Class BExBCDlgButtonBar
    Inherits System.Windows.Forms.UserControl

#Region " Fields "

    Private WithEvents mOK As New System.Windows.Forms.Button
    Private WithEvents mCancel As New System.Windows.Forms.Button

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised when the OK button is clicked.
    ''' </summary>
    Public Event ClickedOK()

    ''' <summary>
    ''' Raised when the Cancel button is clicked.
    ''' </summary>
    Public Event ClickedCancel()

#End Region

#Region " Construct "

    ''' <summary>
    ''' Builds the bar with both buttons right-aligned.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mOK.Text = RDCommon.GetTextFromBW("469", "OK")
        mCancel.Text = RDCommon.GetTextFromBW("470", "Cancel")
        mOK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        mCancel.Anchor = mOK.Anchor
        Me.Size = New System.Drawing.Size(400, 32)
        mCancel.Location = New System.Drawing.Point(Me.Width - mCancel.Width - 6, 4)
        mOK.Location = New System.Drawing.Point(mCancel.Left - mOK.Width - 6, 4)
        Me.Controls.Add(mOK)
        Me.Controls.Add(mCancel)

    End Sub

#End Region

#Region " Handlers "

    Private Sub mOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mOK.Click
        RaiseEvent ClickedOK()
    End Sub

    Private Sub mCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCancel.Click
        RaiseEvent ClickedCancel()
    End Sub

#End Region

End Class
