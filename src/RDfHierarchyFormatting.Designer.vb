Partial Public Class RDfHierarchyFormatting
    Inherits System.Windows.Forms.Form

#Region "Required by the Windows Form Designer"

    Private components As System.ComponentModel.IContainer

#End Region 'Required by the Windows Form Designer 

#Region "Declared Controls"

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents rdbHierLevel As System.Windows.Forms.RadioButton
    Friend WithEvents lblChooseOption As System.Windows.Forms.Label
    Friend WithEvents rdbHierNodeType As System.Windows.Forms.RadioButton
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox

#End Region 'Declared Controls 

#Region "Dispose"

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region 'Dispose 

#Region "The Windows Form Designer generated code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDfHierarchyFormatting))
        Me.btnOK = New System.Windows.Forms.Button
        Me.rdbHierLevel = New System.Windows.Forms.RadioButton
        Me.lblChooseOption = New System.Windows.Forms.Label
        Me.rdbHierNodeType = New System.Windows.Forms.RadioButton
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.grpOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(104, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'rdbHierLevel
        '
        Me.rdbHierLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdbHierLevel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbHierLevel.Location = New System.Drawing.Point(8, 16)
        Me.rdbHierLevel.Name = "rdbHierLevel"
        Me.rdbHierLevel.Size = New System.Drawing.Size(256, 24)
        Me.rdbHierLevel.TabIndex = 1
        Me.rdbHierLevel.TabStop = True
        Me.rdbHierLevel.Text = "Level"
        '
        'lblChooseOption
        '
        Me.lblChooseOption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChooseOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblChooseOption.Location = New System.Drawing.Point(8, 8)
        Me.lblChooseOption.Name = "lblChooseOption"
        Me.lblChooseOption.Size = New System.Drawing.Size(368, 56)
        Me.lblChooseOption.TabIndex = 9
        Me.lblChooseOption.Text = "Choose Hierarchy Formatting option:"
        '
        'rdbHierNodeType
        '
        Me.rdbHierNodeType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdbHierNodeType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbHierNodeType.Location = New System.Drawing.Point(8, 40)
        Me.rdbHierNodeType.Name = "rdbHierNodeType"
        Me.rdbHierNodeType.Size = New System.Drawing.Size(256, 24)
        Me.rdbHierNodeType.TabIndex = 2
        Me.rdbHierNodeType.TabStop = True
        Me.rdbHierNodeType.Text = "Node Type"
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.rdbHierLevel)
        Me.grpOptions.Controls.Add(Me.rdbHierNodeType)
        Me.grpOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOptions.Location = New System.Drawing.Point(8, 64)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(272, 72)
        Me.grpOptions.TabIndex = 0
        Me.grpOptions.TabStop = False
        '
        'RDfHierarchyFormatting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 170)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.lblChooseOption)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 400)
        Me.MinimumSize = New System.Drawing.Size(296, 200)
        Me.Name = "RDfHierarchyFormatting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RDfHierarchyFormatting"
        Me.grpOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region 'The Windows Form Designer generated code

End Class
