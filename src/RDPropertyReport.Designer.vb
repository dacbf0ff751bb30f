Partial Public Class RDPropertyReport
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents grpPropertiesGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents pnlMainPropertiesGeneral As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents pnlMainPropertiesGeneralTopLine As System.Windows.Forms.Panel
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpPropertiesGeneral = New System.Windows.Forms.GroupBox
        Me.lblName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.pnlMainPropertiesGeneral = New System.Windows.Forms.Panel
        Me.pnlMainPropertiesGeneralTopLine = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.grpPropertiesGeneral.SuspendLayout()
        Me.pnlMainPropertiesGeneral.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPropertiesGeneral
        '
        Me.grpPropertiesGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPropertiesGeneral.Controls.Add(Me.lblDescription)
        Me.grpPropertiesGeneral.Controls.Add(Me.lblName)
        Me.grpPropertiesGeneral.Controls.Add(Me.txtDescription)
        Me.grpPropertiesGeneral.Controls.Add(Me.txtName)
        Me.grpPropertiesGeneral.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpPropertiesGeneral.Location = New System.Drawing.Point(5, 10)
        Me.grpPropertiesGeneral.Name = "grpPropertiesGeneral"
        Me.grpPropertiesGeneral.Size = New System.Drawing.Size(180, 75)
        Me.grpPropertiesGeneral.TabIndex = 3
        Me.grpPropertiesGeneral.TabStop = False
        Me.grpPropertiesGeneral.Text = "General"
        '
        'lblName
        '
        Me.lblName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblName.Location = New System.Drawing.Point(5, 20)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(70, 20)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtName.Location = New System.Drawing.Point(80, 20)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(95, 20)
        Me.txtName.TabIndex = 1
        '
        'pnlMainPropertiesGeneral
        '
        Me.pnlMainPropertiesGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainPropertiesGeneral.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainPropertiesGeneral.Controls.Add(Me.grpPropertiesGeneral)
        Me.pnlMainPropertiesGeneral.Controls.Add(Me.pnlMainPropertiesGeneralTopLine)
        Me.pnlMainPropertiesGeneral.Location = New System.Drawing.Point(5, 5)
        Me.pnlMainPropertiesGeneral.Name = "pnlMainPropertiesGeneral"
        Me.pnlMainPropertiesGeneral.Size = New System.Drawing.Size(190, 89)
        Me.pnlMainPropertiesGeneral.TabIndex = 4
        '
        'pnlMainPropertiesGeneralTopLine
        '
        Me.pnlMainPropertiesGeneralTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainPropertiesGeneralTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainPropertiesGeneralTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainPropertiesGeneralTopLine.Name = "pnlMainPropertiesGeneralTopLine"
        Me.pnlMainPropertiesGeneralTopLine.Size = New System.Drawing.Size(188, 5)
        Me.pnlMainPropertiesGeneralTopLine.TabIndex = 5
        '
        'lblDescription
        '
        Me.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDescription.Location = New System.Drawing.Point(6, 49)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(70, 20)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtDescription.Location = New System.Drawing.Point(80, 46)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(95, 20)
        Me.txtDescription.TabIndex = 1
        '
        'RDPropertyRDbElement
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.pnlMainPropertiesGeneral)
        Me.Name = "RDPropertyRDbElement"
        Me.Size = New System.Drawing.Size(200, 98)
        Me.grpPropertiesGeneral.ResumeLayout(False)
        Me.grpPropertiesGeneral.PerformLayout()
        Me.pnlMainPropertiesGeneral.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
