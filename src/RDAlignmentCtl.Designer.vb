Option Explicit On
Partial Class RDAlignmentCtl
	Inherits System.Windows.Forms.UserControl

	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnTopLeft As System.Windows.Forms.Button
    Friend WithEvents BtnTopCenter As System.Windows.Forms.Button
    Friend WithEvents BtnTopRight As System.Windows.Forms.Button
    Friend WithEvents BtnCenterRight As System.Windows.Forms.Button
    Friend WithEvents BtnCenterCenter As System.Windows.Forms.Button
    Friend WithEvents BtnCenterLeft As System.Windows.Forms.Button
    Friend WithEvents BtnBottomRight As System.Windows.Forms.Button
    Friend WithEvents BtnBottomCenter As System.Windows.Forms.Button
    Friend WithEvents BtnBottomLeft As System.Windows.Forms.Button
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        BtnTopLeft = New System.Windows.Forms.Button
        BtnTopCenter = New System.Windows.Forms.Button
        BtnTopRight = New System.Windows.Forms.Button
        BtnCenterRight = New System.Windows.Forms.Button
        BtnCenterCenter = New System.Windows.Forms.Button
        BtnCenterLeft = New System.Windows.Forms.Button
        BtnBottomRight = New System.Windows.Forms.Button
        BtnBottomCenter = New System.Windows.Forms.Button
        BtnBottomLeft = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'BtnTopLeft
        '
        BtnTopLeft.Location = New System.Drawing.Point(0, 0)
        BtnTopLeft.Name = "BtnTopLeft"
        BtnTopLeft.Size = New System.Drawing.Size(48, 16)
        BtnTopLeft.TabIndex = 0
        '
        'BtnTopCenter
        '
        BtnTopCenter.Location = New System.Drawing.Point(56, 0)
        BtnTopCenter.Name = "BtnTopCenter"
        BtnTopCenter.Size = New System.Drawing.Size(48, 16)
        BtnTopCenter.TabIndex = 1
        '
        'BtnTopRight
        '
        BtnTopRight.Location = New System.Drawing.Point(112, 0)
        BtnTopRight.Name = "BtnTopRight"
        BtnTopRight.Size = New System.Drawing.Size(48, 16)
        BtnTopRight.TabIndex = 2
        '
        'BtnCenterRight
        '
        BtnCenterRight.Location = New System.Drawing.Point(112, 24)
        BtnCenterRight.Name = "BtnCenterRight"
        BtnCenterRight.Size = New System.Drawing.Size(48, 16)
        BtnCenterRight.TabIndex = 5
        '
        'BtnCenterCenter
        '
        BtnCenterCenter.Location = New System.Drawing.Point(56, 24)
        BtnCenterCenter.Name = "BtnCenterCenter"
        BtnCenterCenter.Size = New System.Drawing.Size(48, 16)
        BtnCenterCenter.TabIndex = 4
        '
        'BtnCenterLeft
        '
        BtnCenterLeft.Location = New System.Drawing.Point(0, 24)
        BtnCenterLeft.Name = "BtnCenterLeft"
        BtnCenterLeft.Size = New System.Drawing.Size(48, 16)
        BtnCenterLeft.TabIndex = 3
        '
        'BtnBottomRight
        '
        BtnBottomRight.Location = New System.Drawing.Point(112, 48)
        BtnBottomRight.Name = "BtnBottomRight"
        BtnBottomRight.Size = New System.Drawing.Size(48, 16)
        BtnBottomRight.TabIndex = 8
        '
        'BtnBottomCenter
        '
        BtnBottomCenter.Location = New System.Drawing.Point(56, 48)
        BtnBottomCenter.Name = "BtnBottomCenter"
        BtnBottomCenter.Size = New System.Drawing.Size(48, 16)
        BtnBottomCenter.TabIndex = 7
        '
        'BtnBottomLeft
        '
        BtnBottomLeft.Location = New System.Drawing.Point(0, 48)
        BtnBottomLeft.Name = "BtnBottomLeft"
        BtnBottomLeft.Size = New System.Drawing.Size(48, 16)
        BtnBottomLeft.TabIndex = 6
        '
        'RDAlignmentCtl
        '
        Me.Controls.Add(BtnBottomRight)
        Me.Controls.Add(BtnBottomCenter)
        Me.Controls.Add(BtnBottomLeft)
        Me.Controls.Add(BtnCenterRight)
        Me.Controls.Add(BtnCenterCenter)
        Me.Controls.Add(BtnCenterLeft)
        Me.Controls.Add(BtnTopRight)
        Me.Controls.Add(BtnTopCenter)
        Me.Controls.Add(BtnTopLeft)
        Me.Name = "RDAlignmentCtl"
        Me.Size = New System.Drawing.Size(160, 64)
        Me.ResumeLayout(False)

    End Sub

End Class
