<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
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
        Me.grpExOpts = New System.Windows.Forms.GroupBox()
        Me.grpCurSub = New System.Windows.Forms.GroupBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.lblAgency = New System.Windows.Forms.Label()
        Me.lblRespID = New System.Windows.Forms.Label()
        Me.lblTxtName = New System.Windows.Forms.Label()
        Me.lblTxtYear = New System.Windows.Forms.Label()
        Me.lblTxtAgency = New System.Windows.Forms.Label()
        Me.lblTxtRespId = New System.Windows.Forms.Label()
        Me.btnBegin = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.grpExOpts.SuspendLayout()
        Me.grpCurSub.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpExOpts
        '
        Me.grpExOpts.Controls.Add(Me.grpCurSub)
        Me.grpExOpts.Location = New System.Drawing.Point(12, 12)
        Me.grpExOpts.Name = "grpExOpts"
        Me.grpExOpts.Size = New System.Drawing.Size(421, 377)
        Me.grpExOpts.TabIndex = 0
        Me.grpExOpts.TabStop = False
        Me.grpExOpts.Text = "Export Options"
        '
        'grpCurSub
        '
        Me.grpCurSub.Controls.Add(Me.lblName)
        Me.grpCurSub.Controls.Add(Me.lblYear)
        Me.grpCurSub.Controls.Add(Me.lblAgency)
        Me.grpCurSub.Controls.Add(Me.lblRespID)
        Me.grpCurSub.Controls.Add(Me.lblTxtName)
        Me.grpCurSub.Controls.Add(Me.lblTxtYear)
        Me.grpCurSub.Controls.Add(Me.lblTxtAgency)
        Me.grpCurSub.Controls.Add(Me.lblTxtRespId)
        Me.grpCurSub.Location = New System.Drawing.Point(25, 19)
        Me.grpCurSub.Name = "grpCurSub"
        Me.grpCurSub.Size = New System.Drawing.Size(366, 134)
        Me.grpCurSub.TabIndex = 0
        Me.grpCurSub.TabStop = False
        Me.grpCurSub.Text = "Current Submission"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(128, 96)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(157, 13)
        Me.lblName.TabIndex = 7
        Me.lblName.Text = "NAME_PLACEHOLDER_TEXT"
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(128, 73)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(155, 13)
        Me.lblYear.TabIndex = 6
        Me.lblYear.Text = "YEAR_PLACEHOLDER_TEXT"
        '
        'lblAgency
        '
        Me.lblAgency.AutoSize = True
        Me.lblAgency.Location = New System.Drawing.Point(128, 50)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.Size = New System.Drawing.Size(170, 13)
        Me.lblAgency.TabIndex = 5
        Me.lblAgency.Text = "AGENCY_PLACEHOLDER_TEXT"
        '
        'lblRespID
        '
        Me.lblRespID.AutoSize = True
        Me.lblRespID.Location = New System.Drawing.Point(128, 27)
        Me.lblRespID.Name = "lblRespID"
        Me.lblRespID.Size = New System.Drawing.Size(137, 13)
        Me.lblRespID.TabIndex = 4
        Me.lblRespID.Text = "ID_PLACEHOLDER_TEXT"
        '
        'lblTxtName
        '
        Me.lblTxtName.AutoSize = True
        Me.lblTxtName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtName.Location = New System.Drawing.Point(79, 96)
        Me.lblTxtName.Name = "lblTxtName"
        Me.lblTxtName.Size = New System.Drawing.Size(43, 13)
        Me.lblTxtName.TabIndex = 3
        Me.lblTxtName.Text = "Name:"
        '
        'lblTxtYear
        '
        Me.lblTxtYear.AutoSize = True
        Me.lblTxtYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtYear.Location = New System.Drawing.Point(39, 73)
        Me.lblTxtYear.Name = "lblTxtYear"
        Me.lblTxtYear.Size = New System.Drawing.Size(83, 13)
        Me.lblTxtYear.TabIndex = 2
        Me.lblTxtYear.Text = "Activity Year:"
        '
        'lblTxtAgency
        '
        Me.lblTxtAgency.AutoSize = True
        Me.lblTxtAgency.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtAgency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtAgency.Location = New System.Drawing.Point(69, 50)
        Me.lblTxtAgency.Name = "lblTxtAgency"
        Me.lblTxtAgency.Size = New System.Drawing.Size(53, 13)
        Me.lblTxtAgency.TabIndex = 1
        Me.lblTxtAgency.Text = "Agency:"
        '
        'lblTxtRespId
        '
        Me.lblTxtRespId.AutoSize = True
        Me.lblTxtRespId.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtRespId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtRespId.Location = New System.Drawing.Point(26, 27)
        Me.lblTxtRespId.Name = "lblTxtRespId"
        Me.lblTxtRespId.Size = New System.Drawing.Size(96, 13)
        Me.lblTxtRespId.TabIndex = 0
        Me.lblTxtRespId.Text = "Respondent ID:"
        '
        'btnBegin
        '
        Me.btnBegin.Location = New System.Drawing.Point(461, 31)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(91, 40)
        Me.btnBegin.TabIndex = 1
        Me.btnBegin.Text = "&Begin"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(461, 77)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(91, 40)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(461, 169)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(91, 40)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmExport
        '
        Me.AcceptButton = Me.btnBegin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(564, 402)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBegin)
        Me.Controls.Add(Me.grpExOpts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmExport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export"
        Me.grpExOpts.ResumeLayout(False)
        Me.grpCurSub.ResumeLayout(False)
        Me.grpCurSub.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Protected Friend WithEvents grpCurSub As System.Windows.Forms.GroupBox
    Protected Friend WithEvents btnBegin As System.Windows.Forms.Button
    Protected Friend WithEvents btnCancel As System.Windows.Forms.Button
    Protected Friend WithEvents btnHelp As System.Windows.Forms.Button
    Protected Friend WithEvents lblTxtName As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtYear As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtAgency As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtRespId As System.Windows.Forms.Label
    Protected Friend WithEvents lblName As System.Windows.Forms.Label
    Protected Friend WithEvents lblYear As System.Windows.Forms.Label
    Protected Friend WithEvents lblAgency As System.Windows.Forms.Label
    Protected Friend WithEvents lblRespID As System.Windows.Forms.Label
    Protected Friend WithEvents grpExOpts As System.Windows.Forms.GroupBox
End Class
