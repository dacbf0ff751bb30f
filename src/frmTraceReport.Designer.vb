Partial Class frmTraceReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlCalls As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblStatus As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTraceReport))
        Me.pnlCalls = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblDiff = New System.Windows.Forms.LinkLabel
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlStatusAll = New System.Windows.Forms.Panel
        Me.lblUpdaterefs = New System.Windows.Forms.LinkLabel
        Me.lblCheckIn = New System.Windows.Forms.LinkLabel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnlCalls
        '
        Me.pnlCalls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCalls.AutoScroll = True
        Me.pnlCalls.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCalls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCalls.Location = New System.Drawing.Point(10, 40)
        Me.pnlCalls.Name = "pnlCalls"
        Me.pnlCalls.Size = New System.Drawing.Size(570, 345)
        Me.pnlCalls.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(15, 10)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(90, 20)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "Status"
        '
        'lblDiff
        '
        Me.lblDiff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDiff.BackColor = System.Drawing.SystemColors.Control
        Me.lblDiff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDiff.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDiff.Location = New System.Drawing.Point(25, 395)
        Me.lblDiff.Name = "lblDiff"
        Me.lblDiff.Size = New System.Drawing.Size(265, 20)
        Me.lblDiff.TabIndex = 2
        Me.lblDiff.TabStop = True
        Me.lblDiff.Text = "Run Difference Tool (WinDiff)"
        Me.lblDiff.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(490, 435)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 22)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'pnlStatusAll
        '
        Me.pnlStatusAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStatusAll.BackColor = System.Drawing.SystemColors.Window
        Me.pnlStatusAll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStatusAll.Location = New System.Drawing.Point(115, 5)
        Me.pnlStatusAll.Name = "pnlStatusAll"
        Me.pnlStatusAll.Size = New System.Drawing.Size(465, 25)
        Me.pnlStatusAll.TabIndex = 4
        '
        'lblUpdaterefs
        '
        Me.lblUpdaterefs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUpdaterefs.BackColor = System.Drawing.SystemColors.Control
        Me.lblUpdaterefs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdaterefs.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblUpdaterefs.Location = New System.Drawing.Point(25, 415)
        Me.lblUpdaterefs.Name = "lblUpdaterefs"
        Me.lblUpdaterefs.Size = New System.Drawing.Size(265, 20)
        Me.lblUpdaterefs.TabIndex = 2
        Me.lblUpdaterefs.TabStop = True
        Me.lblUpdaterefs.Text = "Update References (With CheckOut)"
        Me.lblUpdaterefs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCheckIn
        '
        Me.lblCheckIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCheckIn.BackColor = System.Drawing.SystemColors.Control
        Me.lblCheckIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheckIn.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCheckIn.Location = New System.Drawing.Point(25, 435)
        Me.lblCheckIn.Name = "lblCheckIn"
        Me.lblCheckIn.Size = New System.Drawing.Size(265, 20)
        Me.lblCheckIn.TabIndex = 2
        Me.lblCheckIn.TabStop = True
        Me.lblCheckIn.Text = "Check-In Trace"
        Me.lblCheckIn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(10, 395)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(5, 60)
        Me.Panel1.TabIndex = 5
        '
        'frmTraceReport
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(587, 463)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlStatusAll)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblDiff)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pnlCalls)
        Me.Controls.Add(Me.lblUpdaterefs)
        Me.Controls.Add(Me.lblCheckIn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTraceReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Trace Report"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDiff As System.Windows.Forms.LinkLabel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlStatusAll As System.Windows.Forms.Panel
    Friend WithEvents lblUpdaterefs As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCheckIn As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
