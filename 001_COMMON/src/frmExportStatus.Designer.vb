<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportStatus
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
        Me.bw1 = New System.ComponentModel.BackgroundWorker()
        Me.lblTxtPctC = New System.Windows.Forms.Label()
        Me.lblPctC = New System.Windows.Forms.Label()
        Me.prgExport = New System.Windows.Forms.ProgressBar()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'bw1
        '
        Me.bw1.WorkerReportsProgress = True
        Me.bw1.WorkerSupportsCancellation = True
        '
        'lblTxtPctC
        '
        Me.lblTxtPctC.AutoSize = True
        Me.lblTxtPctC.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtPctC.Location = New System.Drawing.Point(221, 74)
        Me.lblTxtPctC.Name = "lblTxtPctC"
        Me.lblTxtPctC.Size = New System.Drawing.Size(207, 29)
        Me.lblTxtPctC.TabIndex = 9
        Me.lblTxtPctC.Text = "Percent Complete"
        '
        'lblPctC
        '
        Me.lblPctC.AutoSize = True
        Me.lblPctC.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPctC.Location = New System.Drawing.Point(173, 74)
        Me.lblPctC.Name = "lblPctC"
        Me.lblPctC.Size = New System.Drawing.Size(27, 29)
        Me.lblPctC.TabIndex = 8
        Me.lblPctC.Text = "0"
        '
        'prgExport
        '
        Me.prgExport.ForeColor = System.Drawing.Color.DarkRed
        Me.prgExport.Location = New System.Drawing.Point(24, 22)
        Me.prgExport.Name = "prgExport"
        Me.prgExport.Size = New System.Drawing.Size(559, 49)
        Me.prgExport.Step = 1
        Me.prgExport.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.prgExport.TabIndex = 7
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(226, 116)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(151, 36)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'frmExportStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(606, 175)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTxtPctC)
        Me.Controls.Add(Me.lblPctC)
        Me.Controls.Add(Me.prgExport)
        Me.Controls.Add(Me.btnCancel)
        Me.Name = "frmExportStatus"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents bw1 As System.ComponentModel.BackgroundWorker
    Protected Friend WithEvents btnCancel As System.Windows.Forms.Button
    Protected Friend WithEvents lblTxtPctC As System.Windows.Forms.Label
    Protected Friend WithEvents lblPctC As System.Windows.Forms.Label
    Protected Friend WithEvents prgExport As System.Windows.Forms.ProgressBar
End Class
