<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSort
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.grpSort = New System.Windows.Forms.GroupBox()
        Me.rbtnlDate = New System.Windows.Forms.RadioButton()
        Me.rbtnlLoanNumber = New System.Windows.Forms.RadioButton()
        Me.rbtnlEntryOrder = New System.Windows.Forms.RadioButton()
        Me.grpSort.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(246, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(95, 39)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(246, 50)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 39)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnHelp.Location = New System.Drawing.Point(246, 95)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(95, 39)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'grpSort
        '
        Me.grpSort.Controls.Add(Me.rbtnlDate)
        Me.grpSort.Controls.Add(Me.rbtnlLoanNumber)
        Me.grpSort.Controls.Add(Me.rbtnlEntryOrder)
        Me.grpSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSort.Location = New System.Drawing.Point(12, 5)
        Me.grpSort.Name = "grpSort"
        Me.grpSort.Size = New System.Drawing.Size(200, 121)
        Me.grpSort.TabIndex = 3
        Me.grpSort.TabStop = False
        Me.grpSort.Text = "Sort By..."
        '
        'rbtnlDate
        '
        Me.rbtnlDate.AutoSize = True
        Me.rbtnlDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnlDate.Location = New System.Drawing.Point(34, 79)
        Me.rbtnlDate.Name = "rbtnlDate"
        Me.rbtnlDate.Size = New System.Drawing.Size(115, 17)
        Me.rbtnlDate.TabIndex = 2
        Me.rbtnlDate.Text = "Action Taken Date"
        Me.rbtnlDate.UseVisualStyleBackColor = True
        '
        'rbtnlLoanNumber
        '
        Me.rbtnlLoanNumber.AutoSize = True
        Me.rbtnlLoanNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnlLoanNumber.Location = New System.Drawing.Point(34, 56)
        Me.rbtnlLoanNumber.Name = "rbtnlLoanNumber"
        Me.rbtnlLoanNumber.Size = New System.Drawing.Size(89, 17)
        Me.rbtnlLoanNumber.TabIndex = 1
        Me.rbtnlLoanNumber.Text = "Loan Number"
        Me.rbtnlLoanNumber.UseVisualStyleBackColor = True
        '
        'rbtnlEntryOrder
        '
        Me.rbtnlEntryOrder.AutoSize = True
        Me.rbtnlEntryOrder.Checked = True
        Me.rbtnlEntryOrder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnlEntryOrder.Location = New System.Drawing.Point(34, 33)
        Me.rbtnlEntryOrder.Name = "rbtnlEntryOrder"
        Me.rbtnlEntryOrder.Size = New System.Drawing.Size(78, 17)
        Me.rbtnlEntryOrder.TabIndex = 0
        Me.rbtnlEntryOrder.TabStop = True
        Me.rbtnlEntryOrder.Text = "Entry Order"
        Me.rbtnlEntryOrder.UseVisualStyleBackColor = True
        '
        'frmSort
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(353, 138)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpSort)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSort"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sort"
        Me.grpSort.ResumeLayout(False)
        Me.grpSort.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSort As System.Windows.Forms.GroupBox
    Protected WithEvents rbtnlLoanNumber As System.Windows.Forms.RadioButton
    Protected WithEvents rbtnlEntryOrder As System.Windows.Forms.RadioButton
    Protected WithEvents rbtnlDate As System.Windows.Forms.RadioButton
    Protected Friend WithEvents btnOK As System.Windows.Forms.Button
    Protected Friend WithEvents btnCancel As System.Windows.Forms.Button
    Protected Friend WithEvents btnHelp As System.Windows.Forms.Button

End Class
