Partial Class RDPropertyCell
    Inherits RDPropertyRDbElement

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDownExt2 As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlMainCell As System.Windows.Forms.Panel
    Friend WithEvents pnlMainCellTopLine As System.Windows.Forms.Panel

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumericUpDownExt2 = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.pnlMainCell = New System.Windows.Forms.Panel
        Me.pnlMainCellTopLine = New System.Windows.Forms.Panel
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDownExt2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainCell.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.NumericUpDownExt2)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(5, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(180, 50)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cell"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Indent"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDownExt2
        '
        Me.NumericUpDownExt2.BorderColor = System.Drawing.Color.Black
        Me.NumericUpDownExt2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NumericUpDownExt2.Location = New System.Drawing.Point(80, 20)
        Me.NumericUpDownExt2.Name = "NumericUpDownExt2"
        Me.NumericUpDownExt2.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownExt2.TabIndex = 5
        Me.NumericUpDownExt2.ThemesEnabled = True
        '
        'pnlMainCell
        '
        Me.pnlMainCell.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainCell.Controls.Add(Me.pnlMainCellTopLine)
        Me.pnlMainCell.Controls.Add(Me.GroupBox2)
        Me.pnlMainCell.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainCell.Name = "pnlMainCell"
        Me.pnlMainCell.Size = New System.Drawing.Size(190, 65)
        Me.pnlMainCell.TabIndex = 5
        Me.pnlMainCell.Visible = False
        '
        'pnlMainCellTopLine
        '
        Me.pnlMainCellTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainCellTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainCellTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainCellTopLine.Name = "pnlMainCellTopLine"
        Me.pnlMainCellTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainCellTopLine.TabIndex = 0
        '
        'RDPropertyCell
        '
        Me.Controls.Add(Me.pnlMainCell)
        Me.Name = "RDPropertyCell"
        Me.Size = New System.Drawing.Size(200, 235)
        Me.Controls.SetChildIndex(Me.pnlMainCell, 0)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.NumericUpDownExt2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainCell.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
