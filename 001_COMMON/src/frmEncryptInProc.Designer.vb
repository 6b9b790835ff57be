<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEncryptInProc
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
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.lblEncrypt = New System.Windows.Forms.Label
        Me.bw1 = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(12, 46)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(304, 14)
        Me.pbStatus.Step = 1
        Me.pbStatus.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbStatus.TabIndex = 0
        '
        'lblEncrypt
        '
        Me.lblEncrypt.AutoSize = True
        Me.lblEncrypt.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEncrypt.Location = New System.Drawing.Point(39, 9)
        Me.lblEncrypt.Name = "lblEncrypt"
        Me.lblEncrypt.Size = New System.Drawing.Size(249, 25)
        Me.lblEncrypt.TabIndex = 1
        Me.lblEncrypt.Text = "Encrypting Submission..."
        '
        'bw1
        '
        Me.bw1.WorkerReportsProgress = True
        '
        'frmEncryptInProc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(328, 72)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblEncrypt)
        Me.Controls.Add(Me.pbStatus)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEncryptInProc"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Please Wait"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblEncrypt As System.Windows.Forms.Label
    Friend WithEvents bw1 As System.ComponentModel.BackgroundWorker
End Class
