<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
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
        Me.grpFind = New System.Windows.Forms.GroupBox
        Me.txtBranchPrefix = New System.Windows.Forms.TextBox
        Me.txtLoanNumber = New System.Windows.Forms.TextBox
        Me.lblLoanNumber = New System.Windows.Forms.Label
        Me.btnFind = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnFrontPage = New System.Windows.Forms.Button
        Me.grpFindLoan = New System.Windows.Forms.GroupBox
        Me.btnPrevLoan = New System.Windows.Forms.Button
        Me.btnNextLoan = New System.Windows.Forms.Button
        Me.btnLastLoan = New System.Windows.Forms.Button
        Me.btnFirstLoan = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.grpFind.SuspendLayout()
        Me.grpFindLoan.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFind
        '
        Me.grpFind.Controls.Add(Me.txtBranchPrefix)
        Me.grpFind.Controls.Add(Me.txtLoanNumber)
        Me.grpFind.Controls.Add(Me.lblLoanNumber)
        Me.grpFind.Controls.Add(Me.btnFind)
        Me.grpFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFind.Location = New System.Drawing.Point(2, 12)
        Me.grpFind.Name = "grpFind"
        Me.grpFind.Size = New System.Drawing.Size(393, 56)
        Me.grpFind.TabIndex = 0
        Me.grpFind.TabStop = False
        Me.grpFind.Text = "Find Loan Record by Loan Number..."
        '
        'txtBranchPrefix
        '
        Me.txtBranchPrefix.Location = New System.Drawing.Point(76, 25)
        Me.txtBranchPrefix.MaxLength = 4
        Me.txtBranchPrefix.Name = "txtBranchPrefix"
        Me.txtBranchPrefix.ReadOnly = True
        Me.txtBranchPrefix.Size = New System.Drawing.Size(51, 20)
        Me.txtBranchPrefix.TabIndex = 15
        Me.txtBranchPrefix.TabStop = False
        Me.txtBranchPrefix.Visible = False
        '
        'txtLoanNumber
        '
        Me.txtLoanNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoanNumber.Location = New System.Drawing.Point(76, 25)
        Me.txtLoanNumber.MaxLength = 25
        Me.txtLoanNumber.Name = "txtLoanNumber"
        Me.txtLoanNumber.Size = New System.Drawing.Size(165, 20)
        Me.txtLoanNumber.TabIndex = 1
        '
        'lblLoanNumber
        '
        Me.lblLoanNumber.AutoSize = True
        Me.lblLoanNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoanNumber.Location = New System.Drawing.Point(6, 28)
        Me.lblLoanNumber.Name = "lblLoanNumber"
        Me.lblLoanNumber.Size = New System.Drawing.Size(71, 13)
        Me.lblLoanNumber.TabIndex = 0
        Me.lblLoanNumber.Text = "Loan Number"
        '
        'btnFind
        '
        Me.btnFind.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnFind.Location = New System.Drawing.Point(317, 19)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(70, 30)
        Me.btnFind.TabIndex = 2
        Me.btnFind.Text = "FIN&D"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnHelp.Location = New System.Drawing.Point(401, 119)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(95, 39)
        Me.btnHelp.TabIndex = 10
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnFrontPage
        '
        Me.btnFrontPage.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnFrontPage.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFrontPage.Location = New System.Drawing.Point(401, 74)
        Me.btnFrontPage.Name = "btnFrontPage"
        Me.btnFrontPage.Size = New System.Drawing.Size(95, 39)
        Me.btnFrontPage.TabIndex = 9
        Me.btnFrontPage.Text = "&Front Page"
        '
        'grpFindLoan
        '
        Me.grpFindLoan.Controls.Add(Me.btnPrevLoan)
        Me.grpFindLoan.Controls.Add(Me.btnNextLoan)
        Me.grpFindLoan.Controls.Add(Me.btnLastLoan)
        Me.grpFindLoan.Controls.Add(Me.btnFirstLoan)
        Me.grpFindLoan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFindLoan.Location = New System.Drawing.Point(2, 74)
        Me.grpFindLoan.Name = "grpFindLoan"
        Me.grpFindLoan.Size = New System.Drawing.Size(393, 100)
        Me.grpFindLoan.TabIndex = 3
        Me.grpFindLoan.TabStop = False
        Me.grpFindLoan.Text = "Find..."
        '
        'btnPrevLoan
        '
        Me.btnPrevLoan.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPrevLoan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevLoan.Location = New System.Drawing.Point(199, 58)
        Me.btnPrevLoan.Name = "btnPrevLoan"
        Me.btnPrevLoan.Size = New System.Drawing.Size(190, 36)
        Me.btnPrevLoan.TabIndex = 7
        Me.btnPrevLoan.Text = "&Previous Incomplete Loan Record"
        '
        'btnNextLoan
        '
        Me.btnNextLoan.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnNextLoan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextLoan.Location = New System.Drawing.Point(199, 16)
        Me.btnNextLoan.Name = "btnNextLoan"
        Me.btnNextLoan.Size = New System.Drawing.Size(190, 36)
        Me.btnNextLoan.TabIndex = 5
        Me.btnNextLoan.Text = "&Next Incomplete Loan Record"
        '
        'btnLastLoan
        '
        Me.btnLastLoan.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnLastLoan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLastLoan.Location = New System.Drawing.Point(3, 58)
        Me.btnLastLoan.Name = "btnLastLoan"
        Me.btnLastLoan.Size = New System.Drawing.Size(195, 36)
        Me.btnLastLoan.TabIndex = 6
        Me.btnLastLoan.Text = "&Last Loan Record"
        '
        'btnFirstLoan
        '
        Me.btnFirstLoan.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnFirstLoan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFirstLoan.Location = New System.Drawing.Point(3, 16)
        Me.btnFirstLoan.Name = "btnFirstLoan"
        Me.btnFirstLoan.Size = New System.Drawing.Size(195, 36)
        Me.btnFirstLoan.TabIndex = 4
        Me.btnFirstLoan.Text = "F&irst Loan Record"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(401, 29)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(95, 39)
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmFind
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(499, 181)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpFindLoan)
        Me.Controls.Add(Me.grpFind)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnFrontPage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Loan"
        Me.grpFind.ResumeLayout(False)
        Me.grpFind.PerformLayout()
        Me.grpFindLoan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpFindLoan As System.Windows.Forms.GroupBox
    Friend WithEvents lblLoanNumber As System.Windows.Forms.Label
    Friend WithEvents btnLastLoan As System.Windows.Forms.Button
    Friend WithEvents btnFirstLoan As System.Windows.Forms.Button
    Friend WithEvents txtBranchPrefix As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtLoanNumber As System.Windows.Forms.TextBox
    Protected Friend WithEvents btnPrevLoan As System.Windows.Forms.Button
    Protected Friend WithEvents btnNextLoan As System.Windows.Forms.Button
    Protected Friend WithEvents btnHelp As System.Windows.Forms.Button
    Protected Friend WithEvents btnFrontPage As System.Windows.Forms.Button
    Protected Friend WithEvents btnFind As System.Windows.Forms.Button
    Protected Friend WithEvents grpFind As System.Windows.Forms.GroupBox
    Protected Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
