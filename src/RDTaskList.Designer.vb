Partial Class RDTaskList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents Tasks As Syncfusion.Windows.Forms.Tools.TreeViewAdv
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RDTaskList))
        Dim TreeNodeAdvStyleInfo1 As Syncfusion.Windows.Forms.Tools.TreeNodeAdvStyleInfo = New Syncfusion.Windows.Forms.Tools.TreeNodeAdvStyleInfo
        Dim TreeNodeAdv1 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Me.Tasks = New Syncfusion.Windows.Forms.Tools.TreeViewAdv
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.Tasks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tasks
        '
        Me.Tasks.AllowDrop = True
        Me.Tasks.BaseStylePairs.AddRange(New Syncfusion.Windows.Forms.Tools.StyleNamePair() {New Syncfusion.Windows.Forms.Tools.StyleNamePair("Standard", TreeNodeAdvStyleInfo1)})
        Me.Tasks.BorderColor = System.Drawing.Color.Black
        Me.Tasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tasks.HelpTextControl.BackgroundColor = New Syncfusion.Drawing.BrushInfo
        Me.Tasks.HelpTextControl.Border3DStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.Tasks.HelpTextControl.BorderSingle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.Tasks.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tasks.HelpTextControl.IgnoreKeys = True
        Me.Tasks.HelpTextControl.Location = New System.Drawing.Point(732, 0)
        Me.Tasks.HelpTextControl.Name = "helpText"
        Me.Tasks.HelpTextControl.RestrictWidth = 0
        Me.Tasks.HelpTextControl.Size = New System.Drawing.Size(50, 17)
        Me.Tasks.HelpTextControl.TabIndex = 0
        Me.Tasks.HelpTextControl.Text = "help text"
        Me.Tasks.HelpTextControl.Visible = False
        Me.Tasks.HorizontalThumbTrack = True
        Me.Tasks.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.Tasks.Location = New System.Drawing.Point(0, 0)
        Me.Tasks.Name = "Tasks"
        TreeNodeAdv1.Expanded = True
        TreeNodeAdv1.ExpandedOnce = False
        TreeNodeAdv1.Optioned = True
        TreeNodeAdv1.ShowPlusMinus = False
        TreeNodeAdv1.Text = "Fehler 1"
        Me.Tasks.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv1})
        Me.Tasks.ShowLines = False
        Me.Tasks.Size = New System.Drawing.Size(800, 136)
        Me.Tasks.StateImageList = Me.ImageList1
        Me.Tasks.TabIndex = 0
        Me.Tasks.Text = "TreeViewAdv1"
        Me.Tasks.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.Tasks.ToolTipControl.BackgroundColor = New Syncfusion.Drawing.BrushInfo
        Me.Tasks.ToolTipControl.Border3DStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.Tasks.ToolTipControl.BorderSingle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.Tasks.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tasks.ToolTipControl.IgnoreKeys = True
        Me.Tasks.ToolTipControl.Location = New System.Drawing.Point(642, 0)
        Me.Tasks.ToolTipControl.Name = "toolTip"
        Me.Tasks.ToolTipControl.RestrictWidth = 0
        Me.Tasks.ToolTipControl.Size = New System.Drawing.Size(41, 17)
        Me.Tasks.ToolTipControl.TabIndex = 1
        Me.Tasks.ToolTipControl.Text = "toolTip"
        Me.Tasks.ToolTipControl.Visible = False
        Me.Tasks.VerticalThumbTrack = True
        Me.Tasks.VScrollPos = 1
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'RDTaskList
        '
        Me.Controls.Add(Me.Tasks)
        Me.Name = "RDTaskList"
        Me.Size = New System.Drawing.Size(800, 136)
        CType(Me.Tasks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
