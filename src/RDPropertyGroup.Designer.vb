'Derived from RDPropertyRDbElement only to get the header and footer frameworks for all property forms, but not 
'to make this panels content from RDPropertyRDbElement too (LineThickness etc.).
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RDPropertyGroup
    Inherits com.sap.bi.et.ReportDesigner.RDPropertyRDbElement

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpGroup As System.Windows.Forms.GroupBox
    Friend WithEvents chkRepeatHeader As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepGroupTogether As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMainGroup As System.Windows.Forms.Panel
    Friend WithEvents pnlMainGroupTopLine As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpGroup = New System.Windows.Forms.GroupBox
        Me.chkRepeatHeader = New System.Windows.Forms.CheckBox
        Me.chkKeepGroupTogether = New System.Windows.Forms.CheckBox
        Me.pnlMainGroup = New System.Windows.Forms.Panel
        Me.pnlMainGroupTopLine = New System.Windows.Forms.Panel
        Me.grpGroup.SuspendLayout()
        Me.pnlMainGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpGroup
        '
        Me.grpGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpGroup.Controls.Add(Me.chkRepeatHeader)
        Me.grpGroup.Controls.Add(Me.chkKeepGroupTogether)
        Me.grpGroup.Location = New System.Drawing.Point(5, 10)
        Me.grpGroup.Name = "grpGroup"
        Me.grpGroup.Size = New System.Drawing.Size(180, 85)
        Me.grpGroup.TabIndex = 4
        Me.grpGroup.TabStop = False
        Me.grpGroup.Text = "Group"
        '
        'chkRepeatHeader
        '
        Me.chkRepeatHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRepeatHeader.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRepeatHeader.Location = New System.Drawing.Point(5, 20)
        Me.chkRepeatHeader.Name = "chkRepeatHeader"
        Me.chkRepeatHeader.Size = New System.Drawing.Size(165, 30)
        Me.chkRepeatHeader.TabIndex = 0
        Me.chkRepeatHeader.Text = "Repeat Header"
        '
        'chkKeepGroupTogether
        '
        Me.chkKeepGroupTogether.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkKeepGroupTogether.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkKeepGroupTogether.Location = New System.Drawing.Point(5, 50)
        Me.chkKeepGroupTogether.Name = "chkKeepGroupTogether"
        Me.chkKeepGroupTogether.Size = New System.Drawing.Size(165, 30)
        Me.chkKeepGroupTogether.TabIndex = 0
        Me.chkKeepGroupTogether.Text = "Keep Together"
        '
        'pnlMainGroup
        '
        Me.pnlMainGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainGroup.Controls.Add(Me.pnlMainGroupTopLine)
        Me.pnlMainGroup.Controls.Add(Me.grpGroup)
        Me.pnlMainGroup.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainGroup.Name = "pnlMainGroup"
        Me.pnlMainGroup.Size = New System.Drawing.Size(190, 100)
        Me.pnlMainGroup.TabIndex = 5
        '
        'pnlMainGroupTopLine
        '
        Me.pnlMainGroupTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainGroupTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainGroupTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainGroupTopLine.Name = "pnlMainGroupTopLine"
        Me.pnlMainGroupTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainGroupTopLine.TabIndex = 0
        '
        'RDPropertyGroup
        '
        Me.Controls.Add(Me.pnlMainGroup)
        Me.Name = "RDPropertyGroup"
        Me.Size = New System.Drawing.Size(200, 272)
        Me.Controls.SetChildIndex(Me.pnlMainGroup, 0)
        Me.grpGroup.ResumeLayout(False)
        Me.pnlMainGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
