Partial Class EditBorderCtl
    Inherits System.Windows.Forms.UserControl

    'EditBorderCtl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents BorderNone As System.Windows.Forms.Button
    Friend WithEvents BorderAll As System.Windows.Forms.Button
    Friend WithEvents BorderTop As System.Windows.Forms.Button
    Friend WithEvents BorderBottom As System.Windows.Forms.Button
    Friend WithEvents BorderRight As System.Windows.Forms.Button
    Friend WithEvents BorderLeft As System.Windows.Forms.Button
    Friend WithEvents ImgLBorder As System.Windows.Forms.ImageList
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EditBorderCtl))
        Me.BorderNone = New System.Windows.Forms.Button
        Me.ImgLBorder = New System.Windows.Forms.ImageList(Me.components)
        Me.BorderTop = New System.Windows.Forms.Button
        Me.BorderBottom = New System.Windows.Forms.Button
        Me.BorderRight = New System.Windows.Forms.Button
        Me.BorderLeft = New System.Windows.Forms.Button
        Me.BorderAll = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'BorderNone
        '
        Me.BorderNone.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BorderNone.ImageIndex = 6
        Me.BorderNone.ImageList = Me.ImgLBorder
        Me.BorderNone.Location = New System.Drawing.Point(8, 8)
        Me.BorderNone.Name = "BorderNone"
        Me.BorderNone.Size = New System.Drawing.Size(18, 18)
        Me.BorderNone.TabIndex = 0
        '
        'ImgLBorder
        '
        Me.ImgLBorder.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgLBorder.ImageStream = CType(resources.GetObject("ImgLBorder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLBorder.TransparentColor = System.Drawing.Color.White
        '
        'BorderTop
        '
        Me.BorderTop.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BorderTop.ImageIndex = 0
        Me.BorderTop.ImageList = Me.ImgLBorder
        Me.BorderTop.Location = New System.Drawing.Point(32, 8)
        Me.BorderTop.Name = "BorderTop"
        Me.BorderTop.Size = New System.Drawing.Size(18, 18)
        Me.BorderTop.TabIndex = 0
        '
        'BorderBottom
        '
        Me.BorderBottom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BorderBottom.ImageIndex = 5
        Me.BorderBottom.ImageList = Me.ImgLBorder
        Me.BorderBottom.Location = New System.Drawing.Point(56, 8)
        Me.BorderBottom.Name = "BorderBottom"
        Me.BorderBottom.Size = New System.Drawing.Size(18, 18)
        Me.BorderBottom.TabIndex = 0
        '
        'BorderRight
        '
        Me.BorderRight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BorderRight.ImageIndex = 2
        Me.BorderRight.ImageList = Me.ImgLBorder
        Me.BorderRight.Location = New System.Drawing.Point(32, 32)
        Me.BorderRight.Name = "BorderRight"
        Me.BorderRight.Size = New System.Drawing.Size(18, 18)
        Me.BorderRight.TabIndex = 0
        '
        'BorderLeft
        '
        Me.BorderLeft.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BorderLeft.ImageIndex = 1
        Me.BorderLeft.ImageList = Me.ImgLBorder
        Me.BorderLeft.Location = New System.Drawing.Point(8, 32)
        Me.BorderLeft.Name = "BorderLeft"
        Me.BorderLeft.Size = New System.Drawing.Size(18, 18)
        Me.BorderLeft.TabIndex = 0
        '
        'BorderAll
        '
        Me.BorderAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BorderAll.ImageIndex = 3
        Me.BorderAll.ImageList = Me.ImgLBorder
        Me.BorderAll.Location = New System.Drawing.Point(56, 32)
        Me.BorderAll.Name = "BorderAll"
        Me.BorderAll.Size = New System.Drawing.Size(17, 17)
        Me.BorderAll.TabIndex = 0
        '
        'EditBorderCtl
        '
        Me.Controls.Add(Me.BorderNone)
        Me.Controls.Add(Me.BorderTop)
        Me.Controls.Add(Me.BorderBottom)
        Me.Controls.Add(Me.BorderRight)
        Me.Controls.Add(Me.BorderLeft)
        Me.Controls.Add(Me.BorderAll)
        Me.Name = "EditBorderCtl"
        Me.Size = New System.Drawing.Size(82, 56)
        Me.ResumeLayout(False)

    End Sub

End Class
