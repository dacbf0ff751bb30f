Partial Public Class RDPropertyRow
    Inherits RDPropertyRDbElement

    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpRow As System.Windows.Forms.GroupBox
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents pnlMainRow As System.Windows.Forms.Panel
    Friend WithEvents pnlMainRowTopLine As System.Windows.Forms.Panel
    Friend WithEvents numHeight As Syncfusion.Windows.Forms.Tools.NumericUpDownExt

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpRow = New System.Windows.Forms.GroupBox
        Me.numHeight = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblHeight = New System.Windows.Forms.Label
        Me.pnlMainRow = New System.Windows.Forms.Panel
        Me.pnlMainRowTopLine = New System.Windows.Forms.Panel
        Me.grpRow.SuspendLayout()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainRow.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpRow
        '
        Me.grpRow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRow.Controls.Add(Me.numHeight)
        Me.grpRow.Controls.Add(Me.lblHeight)
        Me.grpRow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRow.Location = New System.Drawing.Point(5, 10)
        Me.grpRow.Name = "grpRow"
        Me.grpRow.Size = New System.Drawing.Size(180, 48)
        Me.grpRow.TabIndex = 4
        Me.grpRow.TabStop = False
        Me.grpRow.Text = "Row"
        '
        'numHeight
        '
        Me.numHeight.BorderColor = System.Drawing.Color.Black
        Me.numHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.numHeight.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numHeight.Location = New System.Drawing.Point(80, 20)
        Me.numHeight.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(60, 20)
        Me.numHeight.TabIndex = 1
        Me.numHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numHeight.ThemesEnabled = True
        '
        'lblHeight
        '
        Me.lblHeight.Location = New System.Drawing.Point(5, 20)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(70, 20)
        Me.lblHeight.TabIndex = 0
        Me.lblHeight.Text = "Height: "
        Me.lblHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMainRow
        '
        Me.pnlMainRow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainRow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainRow.Controls.Add(Me.pnlMainRowTopLine)
        Me.pnlMainRow.Controls.Add(Me.grpRow)
        Me.pnlMainRow.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainRow.Name = "pnlMainRow"
        Me.pnlMainRow.Size = New System.Drawing.Size(190, 65)
        Me.pnlMainRow.TabIndex = 5
        '
        'pnlMainRowTopLine
        '
        Me.pnlMainRowTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainRowTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainRowTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainRowTopLine.Name = "pnlMainRowTopLine"
        Me.pnlMainRowTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainRowTopLine.TabIndex = 0
        '
        'RDPropertyRow
        '
        Me.Controls.Add(Me.pnlMainRow)
        Me.Name = "RDPropertyRow"
        Me.Size = New System.Drawing.Size(200, 230)
        Me.Controls.SetChildIndex(Me.pnlMainRow, 0)
        Me.grpRow.ResumeLayout(False)
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainRow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
