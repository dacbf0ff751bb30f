Partial Class RDPropertyRDbElement
  Inherits System.Windows.Forms.UserControl

  'RDPropertyRDbElement overrides dispose to clean up the component list.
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
  Friend WithEvents lblPosit As System.Windows.Forms.Label
  Friend WithEvents lblName As System.Windows.Forms.Label
  Friend WithEvents txtName As System.Windows.Forms.TextBox
  Friend WithEvents lblFormat As System.Windows.Forms.Label
  Friend WithEvents numPosition As Syncfusion.Windows.Forms.Tools.NumericUpDownExt
  Friend WithEvents grpPropertiesGeneral As System.Windows.Forms.GroupBox
  Friend WithEvents pnlMainPropertiesGeneral As System.Windows.Forms.Panel
  Friend WithEvents pnlMainPropertiesGeneralTopLine As System.Windows.Forms.Panel
  Friend WithEvents lblDataProvider As System.Windows.Forms.Label
  Friend WithEvents txtDataProvider As System.Windows.Forms.TextBox
  Friend WithEvents pnlFormatContent As System.Windows.Forms.Panel
  Friend WithEvents pnlFormatBreakLine As System.Windows.Forms.Panel
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.grpPropertiesGeneral = New System.Windows.Forms.GroupBox
      Me.pnlFormatBreakLine = New System.Windows.Forms.Panel
      Me.pnlFormatContent = New System.Windows.Forms.Panel
      Me.txtDataProvider = New System.Windows.Forms.TextBox
      Me.lblDataProvider = New System.Windows.Forms.Label
      Me.numPosition = New Syncfusion.Windows.Forms.Tools.NumericUpDownExt
      Me.lblPosit = New System.Windows.Forms.Label
      Me.lblName = New System.Windows.Forms.Label
      Me.txtName = New System.Windows.Forms.TextBox
      Me.lblFormat = New System.Windows.Forms.Label
      Me.pnlMainPropertiesGeneral = New System.Windows.Forms.Panel
      Me.pnlMainPropertiesGeneralTopLine = New System.Windows.Forms.Panel
      Me.grpPropertiesGeneral.SuspendLayout()
      CType(Me.numPosition, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.pnlMainPropertiesGeneral.SuspendLayout()
      Me.SuspendLayout()
      '
      'grpPropertiesGeneral
      '
      Me.grpPropertiesGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.grpPropertiesGeneral.Controls.Add(Me.pnlFormatBreakLine)
      Me.grpPropertiesGeneral.Controls.Add(Me.pnlFormatContent)
      Me.grpPropertiesGeneral.Controls.Add(Me.txtDataProvider)
      Me.grpPropertiesGeneral.Controls.Add(Me.lblDataProvider)
      Me.grpPropertiesGeneral.Controls.Add(Me.numPosition)
      Me.grpPropertiesGeneral.Controls.Add(Me.lblPosit)
      Me.grpPropertiesGeneral.Controls.Add(Me.lblName)
      Me.grpPropertiesGeneral.Controls.Add(Me.txtName)
      Me.grpPropertiesGeneral.Controls.Add(Me.lblFormat)
      Me.grpPropertiesGeneral.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.grpPropertiesGeneral.Location = New System.Drawing.Point(5, 10)
      Me.grpPropertiesGeneral.Name = "grpPropertiesGeneral"
      Me.grpPropertiesGeneral.Size = New System.Drawing.Size(180, 135)
      Me.grpPropertiesGeneral.TabIndex = 3
      Me.grpPropertiesGeneral.TabStop = False
      Me.grpPropertiesGeneral.Text = "General"
      '
      'pnlFormatBreakLine
      '
      Me.pnlFormatBreakLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.pnlFormatBreakLine.BackColor = System.Drawing.SystemColors.ControlDark
      Me.pnlFormatBreakLine.Location = New System.Drawing.Point(5, 95)
      Me.pnlFormatBreakLine.Name = "pnlFormatBreakLine"
      Me.pnlFormatBreakLine.Size = New System.Drawing.Size(170, 1)
      Me.pnlFormatBreakLine.TabIndex = 10
      '
      'pnlFormatContent
      '
      Me.pnlFormatContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.pnlFormatContent.BackColor = System.Drawing.SystemColors.Window
      Me.pnlFormatContent.Location = New System.Drawing.Point(55, 100)
      Me.pnlFormatContent.Name = "pnlFormatContent"
      Me.pnlFormatContent.Size = New System.Drawing.Size(120, 32)
      Me.pnlFormatContent.TabIndex = 9
      '
      'txtDataProvider
      '
      Me.txtDataProvider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtDataProvider.AutoSize = False
      Me.txtDataProvider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.txtDataProvider.Location = New System.Drawing.Point(80, 70)
      Me.txtDataProvider.Name = "txtDataProvider"
      Me.txtDataProvider.ReadOnly = True
      Me.txtDataProvider.Size = New System.Drawing.Size(95, 20)
      Me.txtDataProvider.TabIndex = 8
      Me.txtDataProvider.Text = ""
      '
      'lblDataProvider
      '
      Me.lblDataProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.lblDataProvider.Location = New System.Drawing.Point(5, 70)
      Me.lblDataProvider.Name = "lblDataProvider"
      Me.lblDataProvider.Size = New System.Drawing.Size(70, 20)
      Me.lblDataProvider.TabIndex = 7
      Me.lblDataProvider.Text = "DataProvider"
      Me.lblDataProvider.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'numPosition
      '
      Me.numPosition.BorderColor = System.Drawing.Color.Black
      Me.numPosition.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.numPosition.Location = New System.Drawing.Point(80, 45)
      Me.numPosition.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
      Me.numPosition.Name = "numPosition"
      Me.numPosition.Size = New System.Drawing.Size(40, 20)
      Me.numPosition.TabIndex = 6
      Me.numPosition.ThemesEnabled = True
      Me.numPosition.Value = New Decimal(New Integer() {1, 0, 0, 0})
      '
      'lblPosit
      '
      Me.lblPosit.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.lblPosit.Location = New System.Drawing.Point(5, 45)
      Me.lblPosit.Name = "lblPosit"
      Me.lblPosit.Size = New System.Drawing.Size(70, 20)
      Me.lblPosit.TabIndex = 0
      Me.lblPosit.Text = "Position"
      Me.lblPosit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
      Me.txtName.Text = ""
      '
      'lblFormat
      '
      Me.lblFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.lblFormat.Location = New System.Drawing.Point(5, 100)
      Me.lblFormat.Name = "lblFormat"
      Me.lblFormat.Size = New System.Drawing.Size(50, 32)
      Me.lblFormat.TabIndex = 4
      Me.lblFormat.Text = "Format"
      Me.lblFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
      Me.pnlMainPropertiesGeneral.Size = New System.Drawing.Size(190, 150)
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
      'RDPropertyRDbElement
      '
      Me.BackColor = System.Drawing.SystemColors.Window
      Me.Controls.Add(Me.pnlMainPropertiesGeneral)
      Me.Name = "RDPropertyRDbElement"
      Me.Size = New System.Drawing.Size(200, 160)
      Me.grpPropertiesGeneral.ResumeLayout(False)
      CType(Me.numPosition, System.ComponentModel.ISupportInitialize).EndInit()
      Me.pnlMainPropertiesGeneral.ResumeLayout(False)
      Me.ResumeLayout(False)

  End Sub

End Class
