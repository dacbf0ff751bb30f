<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RDPropertyColumn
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

    Friend WithEvents pnlMainRow As System.Windows.Forms.Panel
    Friend WithEvents pnlMainRowTopLine As System.Windows.Forms.Panel
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents grpColumn As System.Windows.Forms.GroupBox
    Friend WithEvents numWidth As Syncfusion.Windows.Forms.Tools.NumericUpDownExt

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpColumn = New System.Windows.Forms.GroupBox
        Me.numWidth = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
        Me.lblWidth = New System.Windows.Forms.Label
        Me.pnlMainRow = New System.Windows.Forms.Panel
        Me.pnlMainRowTopLine = New System.Windows.Forms.Panel
        Me.grpColumn.SuspendLayout()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainRow.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpColumn
        '
        Me.grpColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpColumn.Controls.Add(Me.numWidth)
        Me.grpColumn.Controls.Add(Me.lblWidth)
        Me.grpColumn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpColumn.Location = New System.Drawing.Point(5, 10)
        Me.grpColumn.Name = "grpColumn"
        Me.grpColumn.Size = New System.Drawing.Size(180, 48)
        Me.grpColumn.TabIndex = 4
        Me.grpColumn.TabStop = False
        Me.grpColumn.Text = "Column"
        '
        'numWidth
        '
        Me.numWidth.BorderColor = System.Drawing.Color.Black
        Me.numWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.numWidth.Location = New System.Drawing.Point(80, 20)
        Me.numWidth.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(60, 20)
        Me.numWidth.TabIndex = 2
        Me.numWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numWidth.ThemesEnabled = True
        '
        'lblWidth
        '
        Me.lblWidth.Location = New System.Drawing.Point(5, 20)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(70, 20)
        Me.lblWidth.TabIndex = 0
        Me.lblWidth.Text = "Width: "
        Me.lblWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMainRow
        '
        Me.pnlMainRow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainRow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainRow.Controls.Add(Me.pnlMainRowTopLine)
        Me.pnlMainRow.Controls.Add(Me.grpColumn)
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
        'RDPropertyColumn
        '
        Me.Controls.Add(Me.pnlMainRow)
        Me.Name = "RDPropertyColumn"
        Me.Size = New System.Drawing.Size(200, 235)
        Me.Controls.SetChildIndex(Me.pnlMainRow, 0)
        Me.grpColumn.ResumeLayout(False)
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainRow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
