Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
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
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()


        Me.grpImportOptions = New System.Windows.Forms.GroupBox()

        Me.grpAuditTrail = New System.Windows.Forms.GroupBox()
        Me.chkPrtAuditTrail = New System.Windows.Forms.CheckBox()
        Me.grpTgtFile = New System.Windows.Forms.GroupBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtFile = New System.Windows.Forms.TextBox()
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
        Me.grpImportOptions.SuspendLayout()
        Me.grpAuditTrail.SuspendLayout()
        Me.grpTgtFile.SuspendLayout()
        Me.grpCurSub.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpImportOptions
        '
        Me.grpImportOptions.Controls.Add(Me.grpAuditTrail)
        Me.grpImportOptions.Controls.Add(Me.grpTgtFile)
        Me.grpImportOptions.Controls.Add(Me.grpCurSub)
        Me.grpImportOptions.Location = New System.Drawing.Point(12, 12)
        Me.grpImportOptions.Name = "grpImportOptions"
        Me.grpImportOptions.Size = New System.Drawing.Size(331, 423)
        Me.grpImportOptions.TabIndex = 0
        Me.grpImportOptions.TabStop = False
        Me.grpImportOptions.Text = "Import Options"
        '
        'grpAuditTrail
        '
        Me.grpAuditTrail.Controls.Add(Me.chkPrtAuditTrail)
        Me.grpAuditTrail.Location = New System.Drawing.Point(6, 372)
        Me.grpAuditTrail.Name = "grpAuditTrail"
        Me.grpAuditTrail.Size = New System.Drawing.Size(157, 45)
        Me.grpAuditTrail.TabIndex = 2
        Me.grpAuditTrail.TabStop = False
        '
        'chkPrtAuditTrail
        '
        Me.chkPrtAuditTrail.AutoSize = True
        Me.chkPrtAuditTrail.Location = New System.Drawing.Point(6, 19)
        Me.chkPrtAuditTrail.Name = "chkPrtAuditTrail"
        Me.chkPrtAuditTrail.Size = New System.Drawing.Size(97, 17)
        Me.chkPrtAuditTrail.TabIndex = 0
        Me.chkPrtAuditTrail.Text = "Print Audit Trail"
        Me.chkPrtAuditTrail.UseVisualStyleBackColor = True
        '
        'grpTgtFile
        '
        Me.grpTgtFile.Controls.Add(Me.btnBrowse)
        Me.grpTgtFile.Controls.Add(Me.txtFile)
        Me.grpTgtFile.Location = New System.Drawing.Point(11, 148)
        Me.grpTgtFile.Name = "grpTgtFile"
        Me.grpTgtFile.Size = New System.Drawing.Size(304, 54)
        Me.grpTgtFile.TabIndex = 1
        Me.grpTgtFile.TabStop = False
        Me.grpTgtFile.Text = "Target File"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(235, 19)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(55, 20)
        Me.btnBrowse.TabIndex = 3
        Me.btnBrowse.Text = "B&rowse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(6, 19)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(213, 20)
        Me.txtFile.TabIndex = 2
        Me.txtFile.Text = "A:\HMDA.DAT"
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
        Me.grpCurSub.Location = New System.Drawing.Point(11, 23)
        Me.grpCurSub.Name = "grpCurSub"
        Me.grpCurSub.Size = New System.Drawing.Size(304, 119)
        Me.grpCurSub.TabIndex = 0
        Me.grpCurSub.TabStop = False
        Me.grpCurSub.Text = "Current Submission"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(120, 93)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(157, 13)
        Me.lblName.TabIndex = 15
        Me.lblName.Text = "NAME_PLACEHOLDER_TEXT"
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(120, 70)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(155, 13)
        Me.lblYear.TabIndex = 14
        Me.lblYear.Text = "YEAR_PLACEHOLDER_TEXT"
        '
        'lblAgency
        '
        Me.lblAgency.AutoSize = True
        Me.lblAgency.Location = New System.Drawing.Point(120, 47)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.Size = New System.Drawing.Size(170, 13)
        Me.lblAgency.TabIndex = 13
        Me.lblAgency.Text = "AGENCY_PLACEHOLDER_TEXT"
        '
        'lblRespID
        '
        Me.lblRespID.AutoSize = True
        Me.lblRespID.Location = New System.Drawing.Point(120, 24)
        Me.lblRespID.Name = "lblRespID"
        Me.lblRespID.Size = New System.Drawing.Size(137, 13)
        Me.lblRespID.TabIndex = 12
        Me.lblRespID.Text = "ID_PLACEHOLDER_TEXT"
        '
        'lblTxtName
        '
        Me.lblTxtName.AutoSize = True
        Me.lblTxtName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtName.Location = New System.Drawing.Point(71, 93)
        Me.lblTxtName.Name = "lblTxtName"
        Me.lblTxtName.Size = New System.Drawing.Size(43, 13)
        Me.lblTxtName.TabIndex = 11
        Me.lblTxtName.Text = "Name:"
        '
        'lblTxtYear
        '
        Me.lblTxtYear.AutoSize = True
        Me.lblTxtYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtYear.Location = New System.Drawing.Point(31, 70)
        Me.lblTxtYear.Name = "lblTxtYear"
        Me.lblTxtYear.Size = New System.Drawing.Size(83, 13)
        Me.lblTxtYear.TabIndex = 10
        Me.lblTxtYear.Text = "Activity Year:"
        '
        'lblTxtAgency
        '
        Me.lblTxtAgency.AutoSize = True
        Me.lblTxtAgency.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtAgency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtAgency.Location = New System.Drawing.Point(61, 47)
        Me.lblTxtAgency.Name = "lblTxtAgency"
        Me.lblTxtAgency.Size = New System.Drawing.Size(53, 13)
        Me.lblTxtAgency.TabIndex = 9
        Me.lblTxtAgency.Text = "Agency:"
        '
        'lblTxtRespId
        '
        Me.lblTxtRespId.AutoSize = True
        Me.lblTxtRespId.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTxtRespId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTxtRespId.Location = New System.Drawing.Point(18, 24)
        Me.lblTxtRespId.Name = "lblTxtRespId"
        Me.lblTxtRespId.Size = New System.Drawing.Size(96, 13)
        Me.lblTxtRespId.TabIndex = 8
        Me.lblTxtRespId.Text = "Respondent ID:"
        '
        'btnBegin
        '
        Me.btnBegin.Location = New System.Drawing.Point(349, 25)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(116, 39)
        Me.btnBegin.TabIndex = 1
        Me.btnBegin.Text = "&Begin"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(349, 70)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(116, 39)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(349, 142)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(116, 39)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AcceptButton = Me.btnBegin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(452, 431)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBegin)
        Me.Controls.Add(Me.grpImportOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import from"
        Me.grpImportOptions.ResumeLayout(False)
        Me.grpAuditTrail.ResumeLayout(False)
        Me.grpAuditTrail.PerformLayout()
        Me.grpTgtFile.ResumeLayout(False)
        Me.grpTgtFile.PerformLayout()
        Me.grpCurSub.ResumeLayout(False)
        Me.grpCurSub.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Protected Friend WithEvents lblName As Label
    Protected Friend WithEvents lblYear As Label
    Protected Friend WithEvents lblAgency As Label
    Protected Friend WithEvents lblRespID As Label
    Protected Friend WithEvents lblTxtName As Label
    Protected Friend WithEvents lblTxtYear As Label
    Protected Friend WithEvents lblTxtAgency As Label
    Protected Friend WithEvents lblTxtRespId As Label
    Protected Friend WithEvents grpTgtFile As GroupBox
    Protected Friend WithEvents btnBegin As Button
    Protected Friend WithEvents btnCancel As Button
    Protected Friend WithEvents btnHelp As Button
    Protected Friend WithEvents grpAuditTrail As GroupBox
    Protected Friend WithEvents btnBrowse As Button
    Protected Friend WithEvents txtFile As TextBox
    Protected Friend WithEvents chkPrtAuditTrail As CheckBox
    Protected Friend WithEvents grpImportOptions As GroupBox
    Protected Friend WithEvents grpCurSub As GroupBox
End Class
