<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportWebService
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
        Me.prgCreate = New System.Windows.Forms.ProgressBar
        Me.prgTransmit = New System.Windows.Forms.ProgressBar
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBegin = New System.Windows.Forms.Button
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.lblStatus4 = New System.Windows.Forms.Label
        Me.lblStatus3 = New System.Windows.Forms.Label
        Me.lblStatus2 = New System.Windows.Forms.Label
        Me.lblStatus1 = New System.Windows.Forms.Label
        Me.lblClosing = New System.Windows.Forms.Label
        Me.lblTransmit = New System.Windows.Forms.Label
        Me.lblConnecting = New System.Windows.Forms.Label
        Me.lblCreateData = New System.Windows.Forms.Label
        Me.grpCurSub = New System.Windows.Forms.GroupBox
        Me.lblName = New System.Windows.Forms.Label
        Me.lblYear = New System.Windows.Forms.Label
        Me.lblAgency = New System.Windows.Forms.Label
        Me.lblRespID = New System.Windows.Forms.Label
        Me.lblTxtName = New System.Windows.Forms.Label
        Me.lblTxtYear = New System.Windows.Forms.Label
        Me.lblTxtAgency = New System.Windows.Forms.Label
        Me.lblTxtRespId = New System.Windows.Forms.Label
        Me.grpButtons.SuspendLayout()
        Me.grpMain.SuspendLayout()
        Me.grpCurSub.SuspendLayout()
        Me.SuspendLayout()
        '
        'prgCreate
        '
        Me.prgCreate.Location = New System.Drawing.Point(21, 45)
        Me.prgCreate.Name = "prgCreate"
        Me.prgCreate.Size = New System.Drawing.Size(265, 21)
        Me.prgCreate.TabIndex = 0
        '
        'prgTransmit
        '
        Me.prgTransmit.Location = New System.Drawing.Point(21, 157)
        Me.prgTransmit.Name = "prgTransmit"
        Me.prgTransmit.Size = New System.Drawing.Size(265, 23)
        Me.prgTransmit.TabIndex = 1
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnHelp)
        Me.grpButtons.Controls.Add(Me.btnCancel)
        Me.grpButtons.Controls.Add(Me.btnBegin)
        Me.grpButtons.Location = New System.Drawing.Point(486, 12)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(117, 396)
        Me.grpButtons.TabIndex = 2
        Me.grpButtons.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(6, 151)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(105, 60)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(6, 85)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(105, 60)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnBegin
        '
        Me.btnBegin.Location = New System.Drawing.Point(6, 19)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(105, 60)
        Me.btnBegin.TabIndex = 0
        Me.btnBegin.Text = "&Begin "
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.lblStatus4)
        Me.grpMain.Controls.Add(Me.lblStatus3)
        Me.grpMain.Controls.Add(Me.lblStatus2)
        Me.grpMain.Controls.Add(Me.lblStatus1)
        Me.grpMain.Controls.Add(Me.lblClosing)
        Me.grpMain.Controls.Add(Me.lblTransmit)
        Me.grpMain.Controls.Add(Me.lblConnecting)
        Me.grpMain.Controls.Add(Me.lblCreateData)
        Me.grpMain.Controls.Add(Me.prgTransmit)
        Me.grpMain.Controls.Add(Me.prgCreate)
        Me.grpMain.Location = New System.Drawing.Point(12, 169)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(468, 239)
        Me.grpMain.TabIndex = 3
        Me.grpMain.TabStop = False
        '
        'lblStatus4
        '
        Me.lblStatus4.AutoSize = True
        Me.lblStatus4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus4.ForeColor = System.Drawing.Color.Green
        Me.lblStatus4.Location = New System.Drawing.Point(330, 197)
        Me.lblStatus4.Name = "lblStatus4"
        Me.lblStatus4.Size = New System.Drawing.Size(67, 25)
        Me.lblStatus4.TabIndex = 9
        Me.lblStatus4.Text = "Done"
        Me.lblStatus4.Visible = False
        '
        'lblStatus3
        '
        Me.lblStatus3.AutoSize = True
        Me.lblStatus3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus3.ForeColor = System.Drawing.Color.Green
        Me.lblStatus3.Location = New System.Drawing.Point(330, 125)
        Me.lblStatus3.Name = "lblStatus3"
        Me.lblStatus3.Size = New System.Drawing.Size(67, 25)
        Me.lblStatus3.TabIndex = 8
        Me.lblStatus3.Text = "Done"
        Me.lblStatus3.Visible = False
        '
        'lblStatus2
        '
        Me.lblStatus2.AutoSize = True
        Me.lblStatus2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus2.ForeColor = System.Drawing.Color.Green
        Me.lblStatus2.Location = New System.Drawing.Point(330, 81)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(67, 25)
        Me.lblStatus2.TabIndex = 7
        Me.lblStatus2.Text = "Done"
        Me.lblStatus2.Visible = False
        '
        'lblStatus1
        '
        Me.lblStatus1.AutoSize = True
        Me.lblStatus1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus1.ForeColor = System.Drawing.Color.Green
        Me.lblStatus1.Location = New System.Drawing.Point(330, 16)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(67, 25)
        Me.lblStatus1.TabIndex = 6
        Me.lblStatus1.Text = "Done"
        Me.lblStatus1.Visible = False
        '
        'lblClosing
        '
        Me.lblClosing.AutoSize = True
        Me.lblClosing.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClosing.ForeColor = System.Drawing.Color.Gray
        Me.lblClosing.Location = New System.Drawing.Point(6, 197)
        Me.lblClosing.Name = "lblClosing"
        Me.lblClosing.Size = New System.Drawing.Size(164, 20)
        Me.lblClosing.TabIndex = 5
        Me.lblClosing.Text = "Closing Connection"
        '
        'lblTransmit
        '
        Me.lblTransmit.AutoSize = True
        Me.lblTransmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransmit.ForeColor = System.Drawing.Color.Gray
        Me.lblTransmit.Location = New System.Drawing.Point(6, 125)
        Me.lblTransmit.Name = "lblTransmit"
        Me.lblTransmit.Size = New System.Drawing.Size(186, 20)
        Me.lblTransmit.TabIndex = 4
        Me.lblTransmit.Text = "Transmitting Data File"
        '
        'lblConnecting
        '
        Me.lblConnecting.AutoSize = True
        Me.lblConnecting.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnecting.ForeColor = System.Drawing.Color.Gray
        Me.lblConnecting.Location = New System.Drawing.Point(6, 85)
        Me.lblConnecting.Name = "lblConnecting"
        Me.lblConnecting.Size = New System.Drawing.Size(232, 20)
        Me.lblConnecting.TabIndex = 3
        Me.lblConnecting.Text = "Connecting to Remote Host"
        '
        'lblCreateData
        '
        Me.lblCreateData.AutoSize = True
        Me.lblCreateData.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateData.ForeColor = System.Drawing.Color.Gray
        Me.lblCreateData.Location = New System.Drawing.Point(6, 16)
        Me.lblCreateData.Name = "lblCreateData"
        Me.lblCreateData.Size = New System.Drawing.Size(155, 20)
        Me.lblCreateData.TabIndex = 2
        Me.lblCreateData.Text = "Creating Data File"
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
        Me.grpCurSub.Location = New System.Drawing.Point(12, 12)
        Me.grpCurSub.Name = "grpCurSub"
        Me.grpCurSub.Size = New System.Drawing.Size(468, 151)
        Me.grpCurSub.TabIndex = 4
        Me.grpCurSub.TabStop = False
        Me.grpCurSub.Text = "Current Submission"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(191, 102)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(157, 13)
        Me.lblName.TabIndex = 7
        Me.lblName.Text = "NAME_PLACEHOLDER_TEXT"
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(191, 79)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(155, 13)
        Me.lblYear.TabIndex = 6
        Me.lblYear.Text = "YEAR_PLACEHOLDER_TEXT"
        '
        'lblAgency
        '
        Me.lblAgency.AutoSize = True
        Me.lblAgency.Location = New System.Drawing.Point(191, 56)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.Size = New System.Drawing.Size(170, 13)
        Me.lblAgency.TabIndex = 5
        Me.lblAgency.Text = "AGENCY_PLACEHOLDER_TEXT"
        '
        'lblRespID
        '
        Me.lblRespID.AutoSize = True
        Me.lblRespID.Location = New System.Drawing.Point(191, 33)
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
        Me.lblTxtName.Location = New System.Drawing.Point(142, 102)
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
        Me.lblTxtYear.Location = New System.Drawing.Point(102, 79)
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
        Me.lblTxtAgency.Location = New System.Drawing.Point(132, 56)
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
        Me.lblTxtRespId.Location = New System.Drawing.Point(89, 33)
        Me.lblTxtRespId.Name = "lblTxtRespId"
        Me.lblTxtRespId.Size = New System.Drawing.Size(96, 13)
        Me.lblTxtRespId.TabIndex = 0
        Me.lblTxtRespId.Text = "Respondent ID:"
        '
        'frmExportWebService
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(599, 404)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpCurSub)
        Me.Controls.Add(Me.grpMain)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportWebService"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Submission via Web"
        Me.grpButtons.ResumeLayout(False)
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        Me.grpCurSub.ResumeLayout(False)
        Me.grpCurSub.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Protected Friend WithEvents grpCurSub As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblName As System.Windows.Forms.Label
    Protected Friend WithEvents lblYear As System.Windows.Forms.Label
    Protected Friend WithEvents lblAgency As System.Windows.Forms.Label
    Protected Friend WithEvents lblRespID As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtName As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtYear As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtAgency As System.Windows.Forms.Label
    Protected Friend WithEvents lblTxtRespId As System.Windows.Forms.Label
    Protected Friend WithEvents prgTransmit As System.Windows.Forms.ProgressBar
    Protected Friend WithEvents btnHelp As System.Windows.Forms.Button
    Protected Friend WithEvents btnCancel As System.Windows.Forms.Button
    Protected Friend WithEvents btnBegin As System.Windows.Forms.Button
    Protected Friend WithEvents lblConnecting As System.Windows.Forms.Label
    Protected Friend WithEvents lblClosing As System.Windows.Forms.Label
    Protected Friend WithEvents lblTransmit As System.Windows.Forms.Label
    Protected Friend WithEvents lblStatus4 As System.Windows.Forms.Label
    Protected Friend WithEvents lblStatus3 As System.Windows.Forms.Label
    Protected Friend WithEvents lblStatus2 As System.Windows.Forms.Label
    Protected Friend WithEvents lblStatus1 As System.Windows.Forms.Label
    Protected Friend WithEvents prgCreate As System.Windows.Forms.ProgressBar
    Protected Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblCreateData As System.Windows.Forms.Label
End Class
