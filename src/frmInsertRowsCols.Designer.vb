<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsertRowsCols
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpDirection As System.Windows.Forms.GroupBox
    Friend WithEvents rbtAboveOrLeft As System.Windows.Forms.RadioButton
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents rbtBelowOrRight As System.Windows.Forms.RadioButton
    Friend WithEvents numNumber As Syncfusion.Windows.Forms.Tools.NumericUpDownExt

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInsertRowsCols))
        Me.numNumber = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.grpDirection = New System.Windows.Forms.GroupBox
        Me.rbtAboveOrLeft = New System.Windows.Forms.RadioButton
        Me.rbtBelowOrRight = New System.Windows.Forms.RadioButton
        CType(Me.numNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.grpDirection.SuspendLayout()
        Me.SuspendLayout()
        '
        'numNumber
        '
        Me.numNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numNumber.BorderColor = System.Drawing.Color.Black
        Me.numNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.numNumber.Location = New System.Drawing.Point(225, 15)
        Me.numNumber.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numNumber.Name = "numNumber"
        Me.numNumber.Size = New System.Drawing.Size(60, 20)
        Me.numNumber.TabIndex = 3
        Me.numNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numNumber.ThemesEnabled = True
        Me.numNumber.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'pnlBottom
        '
        Me.pnlBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Location = New System.Drawing.Point(-1, 120)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(298, 35)
        Me.pnlBottom.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(97, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 22)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(195, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 22)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(10, 15)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(210, 20)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Number of Rows / Columns"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpDirection
        '
        Me.grpDirection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpDirection.Controls.Add(Me.rbtAboveOrLeft)
        Me.grpDirection.Controls.Add(Me.rbtBelowOrRight)
        Me.grpDirection.Location = New System.Drawing.Point(10, 40)
        Me.grpDirection.Name = "grpDirection"
        Me.grpDirection.Size = New System.Drawing.Size(277, 75)
        Me.grpDirection.TabIndex = 8
        Me.grpDirection.TabStop = False
        Me.grpDirection.Text = "Direction"
        '
        'rbtAboveOrLeft
        '
        Me.rbtAboveOrLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbtAboveOrLeft.Location = New System.Drawing.Point(10, 20)
        Me.rbtAboveOrLeft.Name = "rbtAboveOrLeft"
        Me.rbtAboveOrLeft.Size = New System.Drawing.Size(260, 24)
        Me.rbtAboveOrLeft.TabIndex = 0
        Me.rbtAboveOrLeft.Text = "Above"
        '
        'rbtBelowOrRight
        '
        Me.rbtBelowOrRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbtBelowOrRight.Checked = True
        Me.rbtBelowOrRight.Location = New System.Drawing.Point(10, 45)
        Me.rbtBelowOrRight.Name = "rbtBelowOrRight"
        Me.rbtBelowOrRight.Size = New System.Drawing.Size(260, 24)
        Me.rbtBelowOrRight.TabIndex = 0
        Me.rbtBelowOrRight.TabStop = True
        Me.rbtBelowOrRight.Text = "Below"
        '
        'frmInsertRowsCols
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(294, 153)
        Me.Controls.Add(Me.grpDirection)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.numNumber)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertRowsCols"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Insert Rows / Columns"
        CType(Me.numNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.grpDirection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
