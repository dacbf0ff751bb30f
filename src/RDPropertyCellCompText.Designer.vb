Partial Class RDPropertyCellCompText
    Inherits RDPropertyRDbElement

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlMainSpecific As System.Windows.Forms.Panel
    Friend WithEvents pnlMainSpecificTopLine As System.Windows.Forms.Panel
    Friend WithEvents grpText As System.Windows.Forms.GroupBox
    Friend WithEvents rbtIndependent As System.Windows.Forms.RadioButton
    Friend WithEvents rbtBExText As System.Windows.Forms.RadioButton
    Friend WithEvents sTabLanguageTextType As Syncfusion.Windows.Forms.Tools.TabControlAdv
    Friend WithEvents sTabLocal As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents sTabBEx As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents sTabBW3x As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents lblInfoLocal As System.Windows.Forms.Label
    Friend WithEvents cmbTextListLocal As System.Windows.Forms.ComboBox
    Friend WithEvents lblKeyLocal As System.Windows.Forms.Label
    Friend WithEvents txtKeyLocal As System.Windows.Forms.TextBox
    Friend WithEvents txtTextLocal As System.Windows.Forms.TextBox
    Friend WithEvents txtKeyCentral As System.Windows.Forms.TextBox
    Friend WithEvents lblKeyCentral As System.Windows.Forms.Label
    Friend WithEvents cmbTextListCentral As System.Windows.Forms.ComboBox
    Friend WithEvents lblInfoCentral As System.Windows.Forms.Label
    Friend WithEvents txtKeyBW3x As System.Windows.Forms.TextBox
    Friend WithEvents lblKeyBW3x As System.Windows.Forms.Label
    Friend WithEvents lblInfoBW3x As System.Windows.Forms.Label
    Friend WithEvents lblABAPReport As System.Windows.Forms.Label
    Friend WithEvents txtABAPReport As System.Windows.Forms.TextBox
    Friend WithEvents txtTextBW3x As System.Windows.Forms.TextBox
    Friend WithEvents txtTextInput As System.Windows.Forms.TextBox
    Friend WithEvents btnGetBW3xText As System.Windows.Forms.Button
    Friend WithEvents btnEditCentralText As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDPropertyCellCompText))
        Me.pnlMainSpecific = New System.Windows.Forms.Panel()
        Me.pnlMainSpecificTopLine = New System.Windows.Forms.Panel()
        Me.grpText = New System.Windows.Forms.GroupBox()
        Me.sTabLanguageTextType = New Syncfusion.Windows.Forms.Tools.TabControlAdv()
        Me.sTabLocal = New Syncfusion.Windows.Forms.Tools.TabPageAdv()
        Me.txtTextLocal = New System.Windows.Forms.TextBox()
        Me.txtKeyLocal = New System.Windows.Forms.TextBox()
        Me.lblKeyLocal = New System.Windows.Forms.Label()
        Me.cmbTextListLocal = New System.Windows.Forms.ComboBox()
        Me.lblInfoLocal = New System.Windows.Forms.Label()
        Me.sTabBEx = New Syncfusion.Windows.Forms.Tools.TabPageAdv()
        Me.btnEditCentralText = New System.Windows.Forms.Button()
        Me.txtKeyCentral = New System.Windows.Forms.TextBox()
        Me.lblKeyCentral = New System.Windows.Forms.Label()
        Me.cmbTextListCentral = New System.Windows.Forms.ComboBox()
        Me.lblInfoCentral = New System.Windows.Forms.Label()
        Me.sTabBW3x = New Syncfusion.Windows.Forms.Tools.TabPageAdv()
        Me.txtABAPReport = New System.Windows.Forms.TextBox()
        Me.btnGetBW3xText = New System.Windows.Forms.Button()
        Me.lblABAPReport = New System.Windows.Forms.Label()
        Me.txtTextBW3x = New System.Windows.Forms.TextBox()
        Me.txtKeyBW3x = New System.Windows.Forms.TextBox()
        Me.lblKeyBW3x = New System.Windows.Forms.Label()
        Me.lblInfoBW3x = New System.Windows.Forms.Label()
        Me.rbtIndependent = New System.Windows.Forms.RadioButton()
        Me.rbtBExText = New System.Windows.Forms.RadioButton()
        Me.txtTextInput = New System.Windows.Forms.TextBox()
        Me.pnlMainSpecific.SuspendLayout()
        Me.grpText.SuspendLayout()
        CType(Me.sTabLanguageTextType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sTabLanguageTextType.SuspendLayout()
        Me.sTabLocal.SuspendLayout()
        Me.sTabBEx.SuspendLayout()
        Me.sTabBW3x.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMainSpecific
        '
        Me.pnlMainSpecific.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainSpecific.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainSpecific.Controls.Add(Me.pnlMainSpecificTopLine)
        Me.pnlMainSpecific.Controls.Add(Me.grpText)
        Me.pnlMainSpecific.Location = New System.Drawing.Point(5, 160)
        Me.pnlMainSpecific.Name = "pnlMainSpecific"
        Me.pnlMainSpecific.Size = New System.Drawing.Size(190, 335)
        Me.pnlMainSpecific.TabIndex = 5
        '
        'pnlMainSpecificTopLine
        '
        Me.pnlMainSpecificTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMainSpecificTopLine.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlMainSpecificTopLine.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainSpecificTopLine.Name = "pnlMainSpecificTopLine"
        Me.pnlMainSpecificTopLine.Size = New System.Drawing.Size(199, 5)
        Me.pnlMainSpecificTopLine.TabIndex = 0
        '
        'grpText
        '
        Me.grpText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpText.Controls.Add(Me.sTabLanguageTextType)
        Me.grpText.Controls.Add(Me.rbtIndependent)
        Me.grpText.Controls.Add(Me.rbtBExText)
        Me.grpText.Controls.Add(Me.txtTextInput)
        Me.grpText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpText.Location = New System.Drawing.Point(5, 10)
        Me.grpText.Name = "grpText"
        Me.grpText.Size = New System.Drawing.Size(180, 320)
        Me.grpText.TabIndex = 5
        Me.grpText.TabStop = False
        Me.grpText.Text = "Text"
        '
        'sTabLanguageTextType
        '
        Me.sTabLanguageTextType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sTabLanguageTextType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sTabLanguageTextType.Controls.Add(Me.sTabLocal)
        Me.sTabLanguageTextType.Controls.Add(Me.sTabBEx)
        Me.sTabLanguageTextType.Controls.Add(Me.sTabBW3x)
        Me.sTabLanguageTextType.Location = New System.Drawing.Point(5, 65)
        Me.sTabLanguageTextType.Name = "sTabLanguageTextType"
        Me.sTabLanguageTextType.Size = New System.Drawing.Size(170, 250)
        Me.sTabLanguageTextType.TabIndex = 12
        Me.sTabLanguageTextType.ThemesEnabled = True
        '
        'sTabLocal
        '
        Me.sTabLocal.Controls.Add(Me.txtTextLocal)
        Me.sTabLocal.Controls.Add(Me.txtKeyLocal)
        Me.sTabLocal.Controls.Add(Me.lblKeyLocal)
        Me.sTabLocal.Controls.Add(Me.cmbTextListLocal)
        Me.sTabLocal.Controls.Add(Me.lblInfoLocal)
        Me.sTabLocal.Location = New System.Drawing.Point(3, 28)
        Me.sTabLocal.Name = "sTabLocal"
        Me.sTabLocal.Size = New System.Drawing.Size(164, 219)
        Me.sTabLocal.TabIndex = 1
        Me.sTabLocal.Text = "Local"
        Me.sTabLocal.ThemesEnabled = True
        '
        'txtTextLocal
        '
        Me.txtTextLocal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextLocal.Location = New System.Drawing.Point(5, 136)
        Me.txtTextLocal.Multiline = True
        Me.txtTextLocal.Name = "txtTextLocal"
        Me.txtTextLocal.Size = New System.Drawing.Size(153, 80)
        Me.txtTextLocal.TabIndex = 4
        Me.txtTextLocal.Text = "Text"
        '
        'txtKeyLocal
        '
        Me.txtKeyLocal.Location = New System.Drawing.Point(72, 112)
        Me.txtKeyLocal.Name = "txtKeyLocal"
        Me.txtKeyLocal.Size = New System.Drawing.Size(60, 20)
        Me.txtKeyLocal.TabIndex = 3
        Me.txtKeyLocal.Text = "001"
        '
        'lblKeyLocal
        '
        Me.lblKeyLocal.BackColor = System.Drawing.SystemColors.Window
        Me.lblKeyLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblKeyLocal.Location = New System.Drawing.Point(8, 112)
        Me.lblKeyLocal.Name = "lblKeyLocal"
        Me.lblKeyLocal.Size = New System.Drawing.Size(60, 20)
        Me.lblKeyLocal.TabIndex = 2
        Me.lblKeyLocal.Text = "Key:"
        Me.lblKeyLocal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbTextListLocal
        '
        Me.cmbTextListLocal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTextListLocal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextListLocal.Location = New System.Drawing.Point(8, 88)
        Me.cmbTextListLocal.Name = "cmbTextListLocal"
        Me.cmbTextListLocal.Size = New System.Drawing.Size(153, 21)
        Me.cmbTextListLocal.TabIndex = 1
        '
        'lblInfoLocal
        '
        Me.lblInfoLocal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfoLocal.BackColor = System.Drawing.SystemColors.Window
        Me.lblInfoLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfoLocal.Location = New System.Drawing.Point(5, 8)
        Me.lblInfoLocal.Name = "lblInfoLocal"
        Me.lblInfoLocal.Size = New System.Drawing.Size(153, 75)
        Me.lblInfoLocal.TabIndex = 0
        Me.lblInfoLocal.Text = "Automatic Translation and Transport"
        '
        'sTabBEx
        '
        Me.sTabBEx.Controls.Add(Me.btnEditCentralText)
        Me.sTabBEx.Controls.Add(Me.txtKeyCentral)
        Me.sTabBEx.Controls.Add(Me.lblKeyCentral)
        Me.sTabBEx.Controls.Add(Me.cmbTextListCentral)
        Me.sTabBEx.Controls.Add(Me.lblInfoCentral)
        Me.sTabBEx.Location = New System.Drawing.Point(3, 28)
        Me.sTabBEx.Name = "sTabBEx"
        Me.sTabBEx.Size = New System.Drawing.Size(164, 219)
        Me.sTabBEx.TabIndex = 2
        Me.sTabBEx.Text = "Central"
        Me.sTabBEx.ThemesEnabled = True
        '
        'btnEditCentralText
        '
        Me.btnEditCentralText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditCentralText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEditCentralText.Location = New System.Drawing.Point(56, 136)
        Me.btnEditCentralText.Name = "btnEditCentralText"
        Me.btnEditCentralText.Size = New System.Drawing.Size(104, 23)
        Me.btnEditCentralText.TabIndex = 11
        Me.btnEditCentralText.Text = "Edit Texts ..."
        '
        'txtKeyCentral
        '
        Me.txtKeyCentral.Location = New System.Drawing.Point(72, 88)
        Me.txtKeyCentral.Name = "txtKeyCentral"
        Me.txtKeyCentral.Size = New System.Drawing.Size(60, 20)
        Me.txtKeyCentral.TabIndex = 8
        Me.txtKeyCentral.Text = "001"
        '
        'lblKeyCentral
        '
        Me.lblKeyCentral.BackColor = System.Drawing.SystemColors.Window
        Me.lblKeyCentral.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblKeyCentral.Location = New System.Drawing.Point(8, 88)
        Me.lblKeyCentral.Name = "lblKeyCentral"
        Me.lblKeyCentral.Size = New System.Drawing.Size(60, 23)
        Me.lblKeyCentral.TabIndex = 7
        Me.lblKeyCentral.Text = "Key:"
        Me.lblKeyCentral.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbTextListCentral
        '
        Me.cmbTextListCentral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTextListCentral.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextListCentral.Location = New System.Drawing.Point(6, 112)
        Me.cmbTextListCentral.Name = "cmbTextListCentral"
        Me.cmbTextListCentral.Size = New System.Drawing.Size(153, 21)
        Me.cmbTextListCentral.TabIndex = 6
        '
        'lblInfoCentral
        '
        Me.lblInfoCentral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfoCentral.BackColor = System.Drawing.SystemColors.Window
        Me.lblInfoCentral.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfoCentral.Location = New System.Drawing.Point(5, 7)
        Me.lblInfoCentral.Name = "lblInfoCentral"
        Me.lblInfoCentral.Size = New System.Drawing.Size(153, 75)
        Me.lblInfoCentral.TabIndex = 5
        Me.lblInfoCentral.Text = "Self-Translatation, transport Table RS_BEXTEXTS"
        '
        'sTabBW3x
        '
        Me.sTabBW3x.Controls.Add(Me.txtABAPReport)
        Me.sTabBW3x.Controls.Add(Me.btnGetBW3xText)
        Me.sTabBW3x.Controls.Add(Me.lblABAPReport)
        Me.sTabBW3x.Controls.Add(Me.txtTextBW3x)
        Me.sTabBW3x.Controls.Add(Me.txtKeyBW3x)
        Me.sTabBW3x.Controls.Add(Me.lblKeyBW3x)
        Me.sTabBW3x.Controls.Add(Me.lblInfoBW3x)
        Me.sTabBW3x.Location = New System.Drawing.Point(3, 28)
        Me.sTabBW3x.Name = "sTabBW3x"
        Me.sTabBW3x.Size = New System.Drawing.Size(164, 219)
        Me.sTabBW3x.TabIndex = 3
        Me.sTabBW3x.Text = "Admin"
        Me.sTabBW3x.ThemesEnabled = True
        '
        'txtABAPReport
        '
        Me.txtABAPReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtABAPReport.Location = New System.Drawing.Point(8, 120)
        Me.txtABAPReport.Name = "txtABAPReport"
        Me.txtABAPReport.Size = New System.Drawing.Size(154, 20)
        Me.txtABAPReport.TabIndex = 12
        Me.txtABAPReport.Text = "Report Name"
        '
        'btnGetBW3xText
        '
        Me.btnGetBW3xText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetBW3xText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGetBW3xText.Location = New System.Drawing.Point(72, 192)
        Me.btnGetBW3xText.Name = "btnGetBW3xText"
        Me.btnGetBW3xText.Size = New System.Drawing.Size(88, 23)
        Me.btnGetBW3xText.TabIndex = 11
        Me.btnGetBW3xText.Text = "Get Text ..."
        '
        'lblABAPReport
        '
        Me.lblABAPReport.BackColor = System.Drawing.SystemColors.Window
        Me.lblABAPReport.Location = New System.Drawing.Point(8, 96)
        Me.lblABAPReport.Name = "lblABAPReport"
        Me.lblABAPReport.Size = New System.Drawing.Size(153, 23)
        Me.lblABAPReport.TabIndex = 10
        Me.lblABAPReport.Text = "ABAP Report:"
        Me.lblABAPReport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTextBW3x
        '
        Me.txtTextBW3x.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextBW3x.Location = New System.Drawing.Point(8, 168)
        Me.txtTextBW3x.Name = "txtTextBW3x"
        Me.txtTextBW3x.ReadOnly = True
        Me.txtTextBW3x.Size = New System.Drawing.Size(154, 20)
        Me.txtTextBW3x.TabIndex = 9
        Me.txtTextBW3x.Text = "Text"
        '
        'txtKeyBW3x
        '
        Me.txtKeyBW3x.Location = New System.Drawing.Point(72, 144)
        Me.txtKeyBW3x.Name = "txtKeyBW3x"
        Me.txtKeyBW3x.Size = New System.Drawing.Size(60, 20)
        Me.txtKeyBW3x.TabIndex = 8
        Me.txtKeyBW3x.Text = "001"
        '
        'lblKeyBW3x
        '
        Me.lblKeyBW3x.BackColor = System.Drawing.SystemColors.Window
        Me.lblKeyBW3x.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblKeyBW3x.Location = New System.Drawing.Point(8, 144)
        Me.lblKeyBW3x.Name = "lblKeyBW3x"
        Me.lblKeyBW3x.Size = New System.Drawing.Size(60, 24)
        Me.lblKeyBW3x.TabIndex = 7
        Me.lblKeyBW3x.Text = "Key"
        Me.lblKeyBW3x.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInfoBW3x
        '
        Me.lblInfoBW3x.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfoBW3x.BackColor = System.Drawing.SystemColors.Window
        Me.lblInfoBW3x.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfoBW3x.Location = New System.Drawing.Point(5, 7)
        Me.lblInfoBW3x.Name = "lblInfoBW3x"
        Me.lblInfoBW3x.Size = New System.Drawing.Size(153, 86)
        Me.lblInfoBW3x.TabIndex = 5
        Me.lblInfoBW3x.Text = "Need admin rights to edit texts. Content Development."
        '
        'rbtIndependent
        '
        Me.rbtIndependent.Location = New System.Drawing.Point(5, 20)
        Me.rbtIndependent.Name = "rbtIndependent"
        Me.rbtIndependent.Size = New System.Drawing.Size(170, 20)
        Me.rbtIndependent.TabIndex = 5
        Me.rbtIndependent.Text = "Language Independent"
        '
        'rbtBExText
        '
        Me.rbtBExText.Location = New System.Drawing.Point(5, 40)
        Me.rbtBExText.Name = "rbtBExText"
        Me.rbtBExText.Size = New System.Drawing.Size(172, 20)
        Me.rbtBExText.TabIndex = 5
        Me.rbtBExText.Text = "Language Dependent"
        '
        'txtTextInput
        '
        Me.txtTextInput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextInput.Location = New System.Drawing.Point(5, 65)
        Me.txtTextInput.Multiline = True
        Me.txtTextInput.Name = "txtTextInput"
        Me.txtTextInput.Size = New System.Drawing.Size(170, 250)
        Me.txtTextInput.TabIndex = 14
        Me.txtTextInput.Text = ""
        Me.txtTextInput.Visible = False
        '
        'RDPropertyCellCompText
        '
        Me.Controls.Add(Me.pnlMainSpecific)
        Me.Name = "RDPropertyCellCompText"
        Me.Size = New System.Drawing.Size(200, 500)
        Me.Controls.SetChildIndex(Me.pnlMainSpecific, 0)
        Me.pnlMainSpecific.ResumeLayout(False)
        Me.grpText.ResumeLayout(False)
        CType(Me.sTabLanguageTextType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sTabLanguageTextType.ResumeLayout(False)
        Me.sTabLocal.ResumeLayout(False)
        Me.sTabBEx.ResumeLayout(False)
        Me.sTabBW3x.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
