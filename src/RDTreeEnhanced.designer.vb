Imports Syncfusion.Windows.Forms.Tools
Partial Class RDTreeEnhanced
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents InternalTreeView As RDTree

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim treeNodeAdvStyleInfo1 As TreeNodeAdvStyleInfo = New TreeNodeAdvStyleInfo
        Me.InternalTreeView = New RDTree
        CType(Me.InternalTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InternalTreeView
        '
        Me.InternalTreeView.AllowDrop = True
        treeNodeAdvStyleInfo1.EnsureDefaultOptionedChild = True
        treeNodeAdvStyleInfo1.ThemesEnabled = True
        Me.InternalTreeView.BaseStylePairs.AddRange(New Syncfusion.Windows.Forms.Tools.StyleNamePair() {New Syncfusion.Windows.Forms.Tools.StyleNamePair("Standard", treeNodeAdvStyleInfo1)})
        Me.InternalTreeView.BorderColor = System.Drawing.Color.Black
        Me.InternalTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        '
        '
        '
        Me.InternalTreeView.HelpTextControl.BackgroundColor = New Syncfusion.Drawing.BrushInfo
        Me.InternalTreeView.HelpTextControl.Border3DStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.InternalTreeView.HelpTextControl.BorderSingle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.InternalTreeView.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InternalTreeView.HelpTextControl.IgnoreKeys = True
        Me.InternalTreeView.HelpTextControl.Location = New System.Drawing.Point(732, 0)
        Me.InternalTreeView.HelpTextControl.Name = "helpText"
        Me.InternalTreeView.HelpTextControl.RestrictWidth = 0
        Me.InternalTreeView.HelpTextControl.Size = New System.Drawing.Size(50, 17)
        Me.InternalTreeView.HelpTextControl.TabIndex = 0
        Me.InternalTreeView.HelpTextControl.Text = "help text"
        Me.InternalTreeView.HelpTextControl.Visible = False
        Me.InternalTreeView.HideSelection = False
        Me.InternalTreeView.HorizontalThumbTrack = True
        Me.InternalTreeView.KeepDottedSelection = True
        Me.InternalTreeView.KeepDragCapturePoint = False
        Me.InternalTreeView.Location = New System.Drawing.Point(0, 0)
        Me.InternalTreeView.Name = "InternalTreeView"
        Me.InternalTreeView.PathSeparator = "/"
        Me.InternalTreeView.Size = New System.Drawing.Size(400, 424)
        Me.InternalTreeView.SmartSizeBox = False
        Me.InternalTreeView.TabIndex = 0
        Me.InternalTreeView.Text = "InternalTreeView"
        Me.InternalTreeView.ThemesEnabled = True
        '
        '
        '
        Me.InternalTreeView.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.InternalTreeView.ToolTipControl.BackgroundColor = New Syncfusion.Drawing.BrushInfo
        Me.InternalTreeView.ToolTipControl.Border3DStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.InternalTreeView.ToolTipControl.BorderSingle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.InternalTreeView.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InternalTreeView.ToolTipControl.IgnoreKeys = True
        Me.InternalTreeView.ToolTipControl.Location = New System.Drawing.Point(642, 0)
        Me.InternalTreeView.ToolTipControl.Name = "toolTip"
        Me.InternalTreeView.ToolTipControl.RestrictWidth = 0
        Me.InternalTreeView.ToolTipControl.Size = New System.Drawing.Size(41, 17)
        Me.InternalTreeView.ToolTipControl.TabIndex = 1
        Me.InternalTreeView.ToolTipControl.Text = "toolTip"
        Me.InternalTreeView.ToolTipControl.Visible = False
        Me.InternalTreeView.VerticalThumbTrack = True
        Me.InternalTreeView.VScrollPos = 1
        '
        'RDTreeEnhanced
        '
        Me.AllowDrop = True
        Me.Controls.Add(Me.InternalTreeView)
        Me.Name = "RDTreeEnhanced"
        Me.Size = New System.Drawing.Size(400, 424)
        CType(Me.InternalTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
