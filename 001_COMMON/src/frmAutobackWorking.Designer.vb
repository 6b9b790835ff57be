<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutobackWorking
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAutobackMessage = New System.Windows.Forms.Label
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'lblAutobackMessage
        '
        Me.lblAutobackMessage.AutoSize = True
        Me.lblAutobackMessage.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAutobackMessage.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblAutobackMessage.Location = New System.Drawing.Point(9, 20)
        Me.lblAutobackMessage.Name = "lblAutobackMessage"
        Me.lblAutobackMessage.Size = New System.Drawing.Size(535, 24)
        Me.lblAutobackMessage.TabIndex = 0
        Me.lblAutobackMessage.Text = "Autoback is currently backing up your submission..."
        '
        'frmAutobackWorking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Red
        Me.ClientSize = New System.Drawing.Size(552, 64)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblAutobackMessage)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAutobackWorking"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmAutobackWorking"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAutobackMessage As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
