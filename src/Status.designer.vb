<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Status
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPhase = New System.Windows.Forms.Label
        Me.ctlProgressBar = New System.Windows.Forms.ProgressBar
        Me.lblTask = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblPhase
        '
        Me.lblPhase.BackColor = System.Drawing.SystemColors.Control
        Me.lblPhase.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhase.Location = New System.Drawing.Point(17, 9)
        Me.lblPhase.Name = "lblPhase"
        Me.lblPhase.Size = New System.Drawing.Size(349, 20)
        Me.lblPhase.TabIndex = 1
        Me.lblPhase.Text = "Phase"
        Me.lblPhase.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlProgressBar
        '
        Me.ctlProgressBar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ctlProgressBar.BackColor = System.Drawing.SystemColors.Control
        Me.ctlProgressBar.Location = New System.Drawing.Point(17, 65)
        Me.ctlProgressBar.Name = "ctlProgressBar"
        Me.ctlProgressBar.Size = New System.Drawing.Size(349, 20)
        Me.ctlProgressBar.TabIndex = 3
        '
        'lblTask
        '
        Me.lblTask.BackColor = System.Drawing.SystemColors.Control
        Me.lblTask.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTask.Location = New System.Drawing.Point(17, 37)
        Me.lblTask.Name = "lblTask"
        Me.lblTask.Size = New System.Drawing.Size(349, 20)
        Me.lblTask.TabIndex = 4
        Me.lblTask.Text = "Task"
        Me.lblTask.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Status
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(383, 94)
        Me.Controls.Add(Me.lblTask)
        Me.Controls.Add(Me.ctlProgressBar)
        Me.Controls.Add(Me.lblPhase)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Status"
        Me.Text = "Converting Old Databases"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPhase As System.Windows.Forms.Label
    Friend WithEvents ctlProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTask As System.Windows.Forms.Label
End Class
