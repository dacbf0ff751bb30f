#Region " Option Statements "
Option Explicit On 
Option Strict On
#End Region

Partial Class RDPropertyCellComponentBWField

    Private components As System.ComponentModel.IContainer

#Region " Component Designer generated code "

    Friend WithEvents pnlMainSpecific As System.Windows.Forms.Panel
    Friend WithEvents pnlMainSpecificTopLine As System.Windows.Forms.Panel
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents grpProgram As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextPreview As System.Windows.Forms.TextBox
    Friend WithEvents grpBWField As System.Windows.Forms.GroupBox
    Friend WithEvents scmbPresentation As Syncfusion.Windows.Forms.Tools.ComboBoxBase

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMainSpecific = New System.Windows.Forms.Panel
        Me.pnlMainSpecificTopLine = New System.Windows.Forms.Panel
        Me.grpBWField = New System.Windows.Forms.GroupBox
        Me.scmbPresentation = New Syncfusion.Windows.Forms.Tools.ComboBoxBase
        Me.lblPreview = New System.Windows.Forms.Label
        Me.grpProgram = New System.Windows.Forms.GroupBox
        Me.txtTextPreview = New System.Windows.Forms.TextBox
        Me.pnlMainSpecific.SuspendLayout()
        Me.grpBWField.SuspendLayout()
        CType(Me.scmbPresentation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMainSpecific
        '
        Me.pnlMainSpecific.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainSpecific.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainSpecific.Controls.Add(Me.pnlMainSpecificTopLine)
        Me.pnlMainSpecific.Controls.Add(Me.grpBWField)
        Me.pnlMainSpecific.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainSpecific.Name = "pnlMainSpecific"
        Me.pnlMainSpecific.Size = New System.Drawing.Size(190, 60)
        Me.pnlMainSpecific.TabIndex = 6
        '
        'pnlMainSpecificTopLine
        '
        Me.pnlMainSpecificTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainSpecificTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainSpecificTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainSpecificTopLine.Name = "pnlMainSpecificTopLine"
        Me.pnlMainSpecificTopLine.Size = New System.Drawing.Size(190, 5)
        Me.pnlMainSpecificTopLine.TabIndex = 0
        '
        'grpBWField
        '
        Me.grpBWField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBWField.Controls.Add(Me.scmbPresentation)
        Me.grpBWField.Controls.Add(Me.lblPreview)
        Me.grpBWField.Controls.Add(Me.grpProgram)
        Me.grpBWField.Controls.Add(Me.txtTextPreview)
        Me.grpBWField.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpBWField.Location = New System.Drawing.Point(5, 10)
        Me.grpBWField.Name = "grpBWField"
        Me.grpBWField.Size = New System.Drawing.Size(180, 45)
        Me.grpBWField.TabIndex = 5
        Me.grpBWField.TabStop = False
        Me.grpBWField.Text = "Display"
        '
        'scmbPresentation
        '
        Me.scmbPresentation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scmbPresentation.FlatStyle = Syncfusion.Windows.Forms.Tools.ComboFlatStyle.Popup
        Me.scmbPresentation.IgnoreThemeBackground = True
        Me.scmbPresentation.Location = New System.Drawing.Point(5, 16)
        Me.scmbPresentation.Name = "scmbPresentation"
        Me.scmbPresentation.Size = New System.Drawing.Size(170, 21)
        Me.scmbPresentation.SuppressDropDownEvent = False
        Me.scmbPresentation.TabIndex = 12
        Me.scmbPresentation.Text = "ComboBoxBase1"
        '
        'lblPreview
        '
        Me.lblPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPreview.Location = New System.Drawing.Point(15, 225)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(165, 20)
        Me.lblPreview.TabIndex = 11
        Me.lblPreview.Text = "Preview"
        Me.lblPreview.Visible = False
        '
        'grpProgram
        '
        Me.grpProgram.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProgram.Location = New System.Drawing.Point(10, 200)
        Me.grpProgram.Name = "grpProgram"
        Me.grpProgram.Size = New System.Drawing.Size(170, 70)
        Me.grpProgram.TabIndex = 9
        Me.grpProgram.TabStop = False
        Me.grpProgram.Visible = False
        '
        'txtTextPreview
        '
        Me.txtTextPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextPreview.Location = New System.Drawing.Point(10, 205)
        Me.txtTextPreview.Multiline = True
        Me.txtTextPreview.Name = "txtTextPreview"
        Me.txtTextPreview.ReadOnly = True
        Me.txtTextPreview.Size = New System.Drawing.Size(170, 65)
        Me.txtTextPreview.TabIndex = 4
        Me.txtTextPreview.Text = ""
        Me.txtTextPreview.Visible = False
        '
        'RDPropertyCellComponentBWField
        '
        Me.Controls.Add(Me.pnlMainSpecific)
        Me.Name = "RDPropertyCellComponentBWField"
        Me.Size = New System.Drawing.Size(200, 232)
        Me.Controls.SetChildIndex(Me.pnlMainSpecific, 0)
        Me.pnlMainSpecific.ResumeLayout(False)
        Me.grpBWField.ResumeLayout(False)
        CType(Me.scmbPresentation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
