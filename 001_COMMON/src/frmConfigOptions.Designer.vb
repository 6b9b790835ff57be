<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigOptions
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
        Me.TabPage = New System.Windows.Forms.TabControl()
        Me.tpGeneral = New System.Windows.Forms.TabPage()
        Me.grpAutoBack = New System.Windows.Forms.GroupBox()
        Me.grpBackupRet = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBackupCopies = New System.Windows.Forms.TextBox()
        Me.grpBackFreq = New System.Windows.Forms.GroupBox()
        Me.optOnceADay = New System.Windows.Forms.RadioButton()
        Me.optAlways = New System.Windows.Forms.RadioButton()
        Me.grpBackupOptions = New System.Windows.Forms.GroupBox()
        Me.optPrompt = New System.Windows.Forms.RadioButton()
        Me.optNoPrompt = New System.Windows.Forms.RadioButton()
        Me.optNoBackup = New System.Windows.Forms.RadioButton()
        Me.grpBranch = New System.Windows.Forms.GroupBox()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.lblPrefix = New System.Windows.Forms.Label()
        Me.chkBranch = New System.Windows.Forms.CheckBox()
        Me.grpEntryOptions = New System.Windows.Forms.GroupBox()
        Me.chkEditBeforeSave = New System.Windows.Forms.CheckBox()
        Me.chkAutotab = New System.Windows.Forms.CheckBox()
        Me.chkDispLocNames = New System.Windows.Forms.CheckBox()
        Me.chkWarnBeforeSave = New System.Windows.Forms.CheckBox()
        Me.chkSaveIncomplete = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpDirectories = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtAutoBackDir = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnlDefaultDirectory = New System.Windows.Forms.Panel()
        Me.btnImExBrowse = New System.Windows.Forms.Button()
        Me.txtCensusDir = New System.Windows.Forms.TextBox()
        Me.txtSubDir = New System.Windows.Forms.TextBox()
        Me.txtDataDir = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtImExDir = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.TabPage.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.grpAutoBack.SuspendLayout()
        Me.grpBackupRet.SuspendLayout()
        Me.grpBackFreq.SuspendLayout()
        Me.grpBackupOptions.SuspendLayout()
        Me.grpBranch.SuspendLayout()
        Me.grpEntryOptions.SuspendLayout()
        Me.tpDirectories.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlDefaultDirectory.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPage
        '
        Me.TabPage.Controls.Add(Me.tpGeneral)
        Me.TabPage.Controls.Add(Me.tpDirectories)
        Me.TabPage.Location = New System.Drawing.Point(1, 1)
        Me.TabPage.Name = "TabPage"
        Me.TabPage.SelectedIndex = 0
        Me.TabPage.Size = New System.Drawing.Size(467, 327)
        Me.TabPage.TabIndex = 0
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.grpAutoBack)
        Me.tpGeneral.Controls.Add(Me.grpBranch)
        Me.tpGeneral.Controls.Add(Me.grpEntryOptions)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tpGeneral.Size = New System.Drawing.Size(459, 301)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        Me.tpGeneral.UseVisualStyleBackColor = True
        '
        'grpAutoBack
        '
        Me.grpAutoBack.Controls.Add(Me.grpBackupRet)
        Me.grpAutoBack.Controls.Add(Me.grpBackFreq)
        Me.grpAutoBack.Controls.Add(Me.grpBackupOptions)
        Me.grpAutoBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAutoBack.Location = New System.Drawing.Point(8, 153)
        Me.grpAutoBack.Name = "grpAutoBack"
        Me.grpAutoBack.Size = New System.Drawing.Size(445, 144)
        Me.grpAutoBack.TabIndex = 2
        Me.grpAutoBack.TabStop = False
        Me.grpAutoBack.Text = "Auto Backup"
        '
        'grpBackupRet
        '
        Me.grpBackupRet.Controls.Add(Me.Label3)
        Me.grpBackupRet.Controls.Add(Me.Label2)
        Me.grpBackupRet.Controls.Add(Me.txtBackupCopies)
        Me.grpBackupRet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBackupRet.Location = New System.Drawing.Point(202, 98)
        Me.grpBackupRet.Name = "grpBackupRet"
        Me.grpBackupRet.Size = New System.Drawing.Size(237, 40)
        Me.grpBackupRet.TabIndex = 2
        Me.grpBackupRet.TabStop = False
        Me.grpBackupRet.Text = "Backup Retention"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(71, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(149, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "backup copies per submission"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Retain"
        '
        'txtBackupCopies
        '
        Me.txtBackupCopies.Location = New System.Drawing.Point(47, 17)
        Me.txtBackupCopies.MaxLength = 1
        Me.txtBackupCopies.Name = "txtBackupCopies"
        Me.txtBackupCopies.Size = New System.Drawing.Size(18, 20)
        Me.txtBackupCopies.TabIndex = 0
        Me.txtBackupCopies.Text = "3"
        '
        'grpBackFreq
        '
        Me.grpBackFreq.Controls.Add(Me.optOnceADay)
        Me.grpBackFreq.Controls.Add(Me.optAlways)
        Me.grpBackFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBackFreq.Location = New System.Drawing.Point(202, 19)
        Me.grpBackFreq.Name = "grpBackFreq"
        Me.grpBackFreq.Size = New System.Drawing.Size(237, 72)
        Me.grpBackFreq.TabIndex = 1
        Me.grpBackFreq.TabStop = False
        Me.grpBackFreq.Text = "Backup Frequency"
        '
        'optOnceADay
        '
        Me.optOnceADay.AutoSize = True
        Me.optOnceADay.Location = New System.Drawing.Point(7, 44)
        Me.optOnceADay.Name = "optOnceADay"
        Me.optOnceADay.Size = New System.Drawing.Size(195, 17)
        Me.optOnceADay.TabIndex = 1
        Me.optOnceADay.Text = "Limit to once per day per submission"
        Me.optOnceADay.UseVisualStyleBackColor = True
        '
        'optAlways
        '
        Me.optAlways.AutoSize = True
        Me.optAlways.Checked = True
        Me.optAlways.Location = New System.Drawing.Point(7, 20)
        Me.optAlways.Name = "optAlways"
        Me.optAlways.Size = New System.Drawing.Size(217, 17)
        Me.optAlways.TabIndex = 0
        Me.optAlways.TabStop = True
        Me.optAlways.Text = "Always backup before exiting submission"
        Me.optAlways.UseVisualStyleBackColor = True
        '
        'grpBackupOptions
        '
        Me.grpBackupOptions.Controls.Add(Me.optPrompt)
        Me.grpBackupOptions.Controls.Add(Me.optNoPrompt)
        Me.grpBackupOptions.Controls.Add(Me.optNoBackup)
        Me.grpBackupOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBackupOptions.Location = New System.Drawing.Point(9, 19)
        Me.grpBackupOptions.Name = "grpBackupOptions"
        Me.grpBackupOptions.Size = New System.Drawing.Size(187, 119)
        Me.grpBackupOptions.TabIndex = 0
        Me.grpBackupOptions.TabStop = False
        Me.grpBackupOptions.Text = "Backup Option"
        '
        'optPrompt
        '
        Me.optPrompt.AutoSize = True
        Me.optPrompt.Checked = True
        Me.optPrompt.Location = New System.Drawing.Point(7, 78)
        Me.optPrompt.Name = "optPrompt"
        Me.optPrompt.Size = New System.Drawing.Size(130, 17)
        Me.optPrompt.TabIndex = 2
        Me.optPrompt.TabStop = True
        Me.optPrompt.Text = "Prompt before backup"
        Me.optPrompt.UseVisualStyleBackColor = True
        '
        'optNoPrompt
        '
        Me.optNoPrompt.AutoSize = True
        Me.optNoPrompt.Location = New System.Drawing.Point(7, 54)
        Me.optNoPrompt.Name = "optNoPrompt"
        Me.optNoPrompt.Size = New System.Drawing.Size(158, 17)
        Me.optNoPrompt.TabIndex = 1
        Me.optNoPrompt.Text = "Auto-backup without prompt"
        Me.optNoPrompt.UseVisualStyleBackColor = True
        '
        'optNoBackup
        '
        Me.optNoBackup.AutoSize = True
        Me.optNoBackup.Location = New System.Drawing.Point(7, 30)
        Me.optNoBackup.Name = "optNoBackup"
        Me.optNoBackup.Size = New System.Drawing.Size(158, 17)
        Me.optNoBackup.TabIndex = 0
        Me.optNoBackup.Text = "Do NOT backup submission"
        Me.optNoBackup.UseVisualStyleBackColor = True
        '
        'grpBranch
        '
        Me.grpBranch.Controls.Add(Me.txtPrefix)
        Me.grpBranch.Controls.Add(Me.lblPrefix)
        Me.grpBranch.Controls.Add(Me.chkBranch)
        Me.grpBranch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBranch.Location = New System.Drawing.Point(257, 7)
        Me.grpBranch.Name = "grpBranch"
        Me.grpBranch.Size = New System.Drawing.Size(196, 140)
        Me.grpBranch.TabIndex = 1
        Me.grpBranch.TabStop = False
        Me.grpBranch.Text = "Branch Site Setup"
        '
        'txtPrefix
        '
        Me.txtPrefix.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPrefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrefix.Location = New System.Drawing.Point(127, 54)
        Me.txtPrefix.MaxLength = 4
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(63, 20)
        Me.txtPrefix.TabIndex = 2
        Me.txtPrefix.Visible = False
        '
        'lblPrefix
        '
        Me.lblPrefix.AutoSize = True
        Me.lblPrefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrefix.Location = New System.Drawing.Point(24, 57)
        Me.lblPrefix.Name = "lblPrefix"
        Me.lblPrefix.Size = New System.Drawing.Size(97, 13)
        Me.lblPrefix.TabIndex = 1
        Me.lblPrefix.Text = "Loan number prefix"
        Me.lblPrefix.Visible = False
        '
        'chkBranch
        '
        Me.chkBranch.AutoSize = True
        Me.chkBranch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBranch.Location = New System.Drawing.Point(7, 33)
        Me.chkBranch.Name = "chkBranch"
        Me.chkBranch.Size = New System.Drawing.Size(120, 17)
        Me.chkBranch.TabIndex = 0
        Me.chkBranch.Text = "This is a branch site"
        Me.chkBranch.UseVisualStyleBackColor = True
        '
        'grpEntryOptions
        '
        Me.grpEntryOptions.Controls.Add(Me.chkEditBeforeSave)
        Me.grpEntryOptions.Controls.Add(Me.chkAutotab)
        Me.grpEntryOptions.Controls.Add(Me.chkDispLocNames)
        Me.grpEntryOptions.Controls.Add(Me.chkWarnBeforeSave)
        Me.grpEntryOptions.Controls.Add(Me.chkSaveIncomplete)
        Me.grpEntryOptions.Controls.Add(Me.Label1)
        Me.grpEntryOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpEntryOptions.Location = New System.Drawing.Point(8, 7)
        Me.grpEntryOptions.Name = "grpEntryOptions"
        Me.grpEntryOptions.Size = New System.Drawing.Size(243, 140)
        Me.grpEntryOptions.TabIndex = 0
        Me.grpEntryOptions.TabStop = False
        Me.grpEntryOptions.Text = "Entry Screen Options"
        '
        'chkEditBeforeSave
        '
        Me.chkEditBeforeSave.AutoSize = True
        Me.chkEditBeforeSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEditBeforeSave.Location = New System.Drawing.Point(28, 53)
        Me.chkEditBeforeSave.Name = "chkEditBeforeSave"
        Me.chkEditBeforeSave.Size = New System.Drawing.Size(111, 17)
        Me.chkEditBeforeSave.TabIndex = 5
        Me.chkEditBeforeSave.Text = "Edit before saving"
        Me.chkEditBeforeSave.UseVisualStyleBackColor = True
        Me.chkEditBeforeSave.Visible = False
        '
        'chkAutotab
        '
        Me.chkAutotab.AutoSize = True
        Me.chkAutotab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutotab.Location = New System.Drawing.Point(9, 120)
        Me.chkAutotab.Name = "chkAutotab"
        Me.chkAutotab.Size = New System.Drawing.Size(163, 17)
        Me.chkAutotab.TabIndex = 4
        Me.chkAutotab.Text = "Autotab at completion of field"
        Me.chkAutotab.UseVisualStyleBackColor = True
        '
        'chkDispLocNames
        '
        Me.chkDispLocNames.AutoSize = True
        Me.chkDispLocNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDispLocNames.Location = New System.Drawing.Point(9, 97)
        Me.chkDispLocNames.Name = "chkDispLocNames"
        Me.chkDispLocNames.Size = New System.Drawing.Size(140, 17)
        Me.chkDispLocNames.TabIndex = 3
        Me.chkDispLocNames.Text = "Display Location Names"
        Me.chkDispLocNames.UseVisualStyleBackColor = True
        '
        'chkWarnBeforeSave
        '
        Me.chkWarnBeforeSave.AutoSize = True
        Me.chkWarnBeforeSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWarnBeforeSave.Location = New System.Drawing.Point(9, 74)
        Me.chkWarnBeforeSave.Name = "chkWarnBeforeSave"
        Me.chkWarnBeforeSave.Size = New System.Drawing.Size(119, 17)
        Me.chkWarnBeforeSave.TabIndex = 2
        Me.chkWarnBeforeSave.Text = "Warn before saving"
        Me.chkWarnBeforeSave.UseVisualStyleBackColor = True
        '
        'chkSaveIncomplete
        '
        Me.chkSaveIncomplete.AutoSize = True
        Me.chkSaveIncomplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveIncomplete.Location = New System.Drawing.Point(9, 33)
        Me.chkSaveIncomplete.Name = "chkSaveIncomplete"
        Me.chkSaveIncomplete.Size = New System.Drawing.Size(205, 17)
        Me.chkSaveIncomplete.TabIndex = 1
        Me.chkSaveIncomplete.Text = "Save incomplete or erroneous records"
        Me.chkSaveIncomplete.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "(Micro loan records only)"
        '
        'tpDirectories
        '
        Me.tpDirectories.Controls.Add(Me.Panel1)
        Me.tpDirectories.Controls.Add(Me.pnlDefaultDirectory)
        Me.tpDirectories.Location = New System.Drawing.Point(4, 22)
        Me.tpDirectories.Name = "tpDirectories"
        Me.tpDirectories.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDirectories.Size = New System.Drawing.Size(459, 301)
        Me.tpDirectories.TabIndex = 1
        Me.tpDirectories.Text = "Files/Directories"
        Me.tpDirectories.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.btnBrowse)
        Me.Panel1.Controls.Add(Me.txtAutoBackDir)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Location = New System.Drawing.Point(7, 203)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(446, 78)
        Me.Panel1.TabIndex = 2
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(363, 28)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(73, 23)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "&Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtAutoBackDir
        '
        Me.txtAutoBackDir.Location = New System.Drawing.Point(121, 30)
        Me.txtAutoBackDir.Name = "txtAutoBackDir"
        Me.txtAutoBackDir.ReadOnly = True
        Me.txtAutoBackDir.Size = New System.Drawing.Size(236, 20)
        Me.txtAutoBackDir.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 33)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(117, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Auto-Backup Directory:"
        '
        'pnlDefaultDirectory
        '
        Me.pnlDefaultDirectory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDefaultDirectory.Controls.Add(Me.btnImExBrowse)
        Me.pnlDefaultDirectory.Controls.Add(Me.txtCensusDir)
        Me.pnlDefaultDirectory.Controls.Add(Me.txtSubDir)
        Me.pnlDefaultDirectory.Controls.Add(Me.txtDataDir)
        Me.pnlDefaultDirectory.Controls.Add(Me.Label4)
        Me.pnlDefaultDirectory.Controls.Add(Me.txtImExDir)
        Me.pnlDefaultDirectory.Controls.Add(Me.Label8)
        Me.pnlDefaultDirectory.Controls.Add(Me.Label6)
        Me.pnlDefaultDirectory.Controls.Add(Me.Label5)
        Me.pnlDefaultDirectory.Location = New System.Drawing.Point(7, 22)
        Me.pnlDefaultDirectory.Name = "pnlDefaultDirectory"
        Me.pnlDefaultDirectory.Size = New System.Drawing.Size(446, 151)
        Me.pnlDefaultDirectory.TabIndex = 1
        '
        'btnImExBrowse
        '
        Me.btnImExBrowse.Location = New System.Drawing.Point(379, 108)
        Me.btnImExBrowse.Name = "btnImExBrowse"
        Me.btnImExBrowse.Size = New System.Drawing.Size(56, 23)
        Me.btnImExBrowse.TabIndex = 13
        Me.btnImExBrowse.Text = "Brows&e"
        Me.btnImExBrowse.UseVisualStyleBackColor = True
        '
        'txtCensusDir
        '
        Me.txtCensusDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtCensusDir.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCensusDir.ForeColor = System.Drawing.Color.DimGray
        Me.txtCensusDir.Location = New System.Drawing.Point(163, 80)
        Me.txtCensusDir.Name = "txtCensusDir"
        Me.txtCensusDir.ReadOnly = True
        Me.txtCensusDir.Size = New System.Drawing.Size(273, 13)
        Me.txtCensusDir.TabIndex = 12
        '
        'txtSubDir
        '
        Me.txtSubDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtSubDir.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSubDir.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubDir.ForeColor = System.Drawing.Color.DimGray
        Me.txtSubDir.Location = New System.Drawing.Point(163, 47)
        Me.txtSubDir.Name = "txtSubDir"
        Me.txtSubDir.ReadOnly = True
        Me.txtSubDir.Size = New System.Drawing.Size(273, 13)
        Me.txtSubDir.TabIndex = 11
        '
        'txtDataDir
        '
        Me.txtDataDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtDataDir.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDataDir.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDataDir.ForeColor = System.Drawing.Color.DimGray
        Me.txtDataDir.Location = New System.Drawing.Point(163, 15)
        Me.txtDataDir.Name = "txtDataDir"
        Me.txtDataDir.ReadOnly = True
        Me.txtDataDir.Size = New System.Drawing.Size(273, 13)
        Me.txtDataDir.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(28, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(134, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Submission Data Directory:"
        '
        'txtImExDir
        '
        Me.txtImExDir.Location = New System.Drawing.Point(163, 110)
        Me.txtImExDir.Name = "txtImExDir"
        Me.txtImExDir.Size = New System.Drawing.Size(210, 20)
        Me.txtImExDir.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 113)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(156, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Default Import/Export Directory:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(46, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(116, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Census Data Directory:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(159, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Encrypted Submission Directory:"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(474, 13)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(85, 36)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(474, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 36)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(474, 97)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(85, 36)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmConfigOptions
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(571, 327)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.TabPage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration Options"
        Me.TabPage.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.grpAutoBack.ResumeLayout(False)
        Me.grpBackupRet.ResumeLayout(False)
        Me.grpBackupRet.PerformLayout()
        Me.grpBackFreq.ResumeLayout(False)
        Me.grpBackFreq.PerformLayout()
        Me.grpBackupOptions.ResumeLayout(False)
        Me.grpBackupOptions.PerformLayout()
        Me.grpBranch.ResumeLayout(False)
        Me.grpBranch.PerformLayout()
        Me.grpEntryOptions.ResumeLayout(False)
        Me.grpEntryOptions.PerformLayout()
        Me.tpDirectories.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlDefaultDirectory.ResumeLayout(False)
        Me.pnlDefaultDirectory.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tpDirectories As System.Windows.Forms.TabPage
    Friend WithEvents grpEntryOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutotab As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispLocNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkWarnBeforeSave As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveIncomplete As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkBranch As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents pnlDefaultDirectory As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtImExDir As System.Windows.Forms.TextBox
    Friend WithEvents chkEditBeforeSave As System.Windows.Forms.CheckBox
    Friend WithEvents lblPrefix As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents grpAutoBack As System.Windows.Forms.GroupBox
    Friend WithEvents grpBackupRet As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBackupCopies As System.Windows.Forms.TextBox
    Friend WithEvents grpBackFreq As System.Windows.Forms.GroupBox
    Friend WithEvents optOnceADay As System.Windows.Forms.RadioButton
    Friend WithEvents optAlways As System.Windows.Forms.RadioButton
    Friend WithEvents grpBackupOptions As System.Windows.Forms.GroupBox
    Friend WithEvents optPrompt As System.Windows.Forms.RadioButton
    Friend WithEvents optNoPrompt As System.Windows.Forms.RadioButton
    Friend WithEvents optNoBackup As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtAutoBackDir As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDataDir As System.Windows.Forms.TextBox
    Friend WithEvents txtSubDir As System.Windows.Forms.TextBox
    Friend WithEvents txtCensusDir As System.Windows.Forms.TextBox
    Friend WithEvents btnImExBrowse As System.Windows.Forms.Button
    Protected Friend WithEvents grpBranch As System.Windows.Forms.GroupBox
    Protected Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabPage As System.Windows.Forms.TabControl
End Class
