Partial Class RDPropertyRowPattern
    Inherits com.sap.bi.et.ReportDesigner.RDPropertyRDbElement

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents groupRowpattProp As System.Windows.Forms.GroupBox
    Friend WithEvents chkPageBreakBefore As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMainRowPattern As System.Windows.Forms.Panel
    Friend WithEvents pnlMainRowPatternTopLine As System.Windows.Forms.Panel
    Friend WithEvents chkpagebreakafter As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.groupRowpattProp = New System.Windows.Forms.GroupBox
        Me.chkpagebreakafter = New System.Windows.Forms.CheckBox
        Me.chkPageBreakBefore = New System.Windows.Forms.CheckBox
        Me.pnlMainRowPattern = New System.Windows.Forms.Panel
        Me.pnlMainRowPatternTopLine = New System.Windows.Forms.Panel
        Me.groupRowpattProp.SuspendLayout()
        Me.pnlMainRowPattern.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupRowpattProp
        '
        Me.groupRowpattProp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupRowpattProp.Controls.Add(Me.chkpagebreakafter)
        Me.groupRowpattProp.Controls.Add(Me.chkPageBreakBefore)
        Me.groupRowpattProp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.groupRowpattProp.Location = New System.Drawing.Point(5, 8)
        Me.groupRowpattProp.Name = "groupRowpattProp"
        Me.groupRowpattProp.Size = New System.Drawing.Size(180, 70)
        Me.groupRowpattProp.TabIndex = 4
        Me.groupRowpattProp.TabStop = False
        Me.groupRowpattProp.Text = "Rowpattern"
        '
        'chkpagebreakafter
        '
        Me.chkpagebreakafter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkpagebreakafter.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkpagebreakafter.Location = New System.Drawing.Point(5, 45)
        Me.chkpagebreakafter.Name = "chkpagebreakafter"
        Me.chkpagebreakafter.Size = New System.Drawing.Size(170, 20)
        Me.chkpagebreakafter.TabIndex = 1
        Me.chkpagebreakafter.Text = "Pagebreak After"
        '
        'chkPageBreakBefore
        '
        Me.chkPageBreakBefore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPageBreakBefore.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPageBreakBefore.Location = New System.Drawing.Point(5, 20)
        Me.chkPageBreakBefore.Name = "chkPageBreakBefore"
        Me.chkPageBreakBefore.Size = New System.Drawing.Size(170, 20)
        Me.chkPageBreakBefore.TabIndex = 0
        Me.chkPageBreakBefore.Text = "Pagebreak Before"
        '
        'pnlMainRowPattern
        '
        Me.pnlMainRowPattern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainRowPattern.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainRowPattern.Controls.Add(Me.pnlMainRowPatternTopLine)
        Me.pnlMainRowPattern.Controls.Add(Me.groupRowpattProp)
        Me.pnlMainRowPattern.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainRowPattern.Name = "pnlMainRowPattern"
        Me.pnlMainRowPattern.Size = New System.Drawing.Size(190, 85)
        Me.pnlMainRowPattern.TabIndex = 5
        '
        'pnlMainRowPatternTopLine
        '
        Me.pnlMainRowPatternTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainRowPatternTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainRowPatternTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainRowPatternTopLine.Name = "pnlMainRowPatternTopLine"
        Me.pnlMainRowPatternTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainRowPatternTopLine.TabIndex = 0
        '
        'RDPropertyRowPattern
        '
        Me.Controls.Add(Me.pnlMainRowPattern)
        Me.Name = "RDPropertyRowPattern"
        Me.Size = New System.Drawing.Size(200, 250)
        Me.Controls.SetChildIndex(Me.pnlMainRowPattern, 0)
        Me.groupRowpattProp.ResumeLayout(False)
        Me.pnlMainRowPattern.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
