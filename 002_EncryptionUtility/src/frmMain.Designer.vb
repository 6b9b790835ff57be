<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.msMainMenu = New System.Windows.Forms.MenuStrip
        Me.tsmiFile = New System.Windows.Forms.ToolStripMenuItem
        Me.BrowseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BeginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SearchForHelpOnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.WhereToSendEmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsToolbar = New System.Windows.Forms.ToolStrip
        Me.tsbBrowse = New System.Windows.Forms.ToolStripButton
        Me.tsbBegin = New System.Windows.Forms.ToolStripButton
        Me.tsbHelpContents = New System.Windows.Forms.ToolStripButton
        Me.tsbExit = New System.Windows.Forms.ToolStripButton
        Me.gbInput = New System.Windows.Forms.GroupBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.tbInputFile = New System.Windows.Forms.TextBox
        Me.btnBegin = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.ssStatusBar = New System.Windows.Forms.StatusStrip
        Me.tsStatusLbl = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.msMainMenu.SuspendLayout()
        Me.tsToolbar.SuspendLayout()
        Me.gbInput.SuspendLayout()
        Me.ssStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'msMainMenu
        '
        Me.msMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiFile, Me.tsmiHelp})
        Me.msMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMainMenu.Name = "msMainMenu"
        Me.msMainMenu.Size = New System.Drawing.Size(333, 24)
        Me.msMainMenu.TabIndex = 0
        Me.msMainMenu.Text = "MenuStrip1"
        '
        'tsmiFile
        '
        Me.tsmiFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BrowseToolStripMenuItem, Me.BeginToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.tsmiFile.Name = "tsmiFile"
        Me.tsmiFile.Size = New System.Drawing.Size(37, 20)
        Me.tsmiFile.Text = "&File"
        '
        'BrowseToolStripMenuItem
        '
        Me.BrowseToolStripMenuItem.Name = "BrowseToolStripMenuItem"
        Me.BrowseToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BrowseToolStripMenuItem.Text = "B&rowse"
        '
        'BeginToolStripMenuItem
        '
        Me.BeginToolStripMenuItem.Name = "BeginToolStripMenuItem"
        Me.BeginToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BeginToolStripMenuItem.Text = "&Begin"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'tsmiHelp
        '
        Me.tsmiHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.SearchForHelpOnToolStripMenuItem, Me.ToolStripSeparator2, Me.WhereToSendEmailToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.tsmiHelp.Name = "tsmiHelp"
        Me.tsmiHelp.Size = New System.Drawing.Size(44, 20)
        Me.tsmiHelp.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'SearchForHelpOnToolStripMenuItem
        '
        Me.SearchForHelpOnToolStripMenuItem.Name = "SearchForHelpOnToolStripMenuItem"
        Me.SearchForHelpOnToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.SearchForHelpOnToolStripMenuItem.Text = "&Search for Help on"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(184, 6)
        '
        'WhereToSendEmailToolStripMenuItem
        '
        Me.WhereToSendEmailToolStripMenuItem.Name = "WhereToSendEmailToolStripMenuItem"
        Me.WhereToSendEmailToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.WhereToSendEmailToolStripMenuItem.Text = "Where to send &e-mail"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'tsToolbar
        '
        Me.tsToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbBrowse, Me.tsbBegin, Me.tsbHelpContents, Me.tsbExit})
        Me.tsToolbar.Location = New System.Drawing.Point(0, 24)
        Me.tsToolbar.Name = "tsToolbar"
        Me.tsToolbar.Size = New System.Drawing.Size(333, 38)
        Me.tsToolbar.TabIndex = 1
        Me.tsToolbar.Text = "Toolbar"
        '
        'tsbBrowse
        '
        Me.tsbBrowse.Image = CType(resources.GetObject("tsbBrowse.Image"), System.Drawing.Image)
        Me.tsbBrowse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBrowse.Name = "tsbBrowse"
        Me.tsbBrowse.Size = New System.Drawing.Size(49, 35)
        Me.tsbBrowse.Text = "Browse"
        Me.tsbBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbBegin
        '
        Me.tsbBegin.Image = CType(resources.GetObject("tsbBegin.Image"), System.Drawing.Image)
        Me.tsbBegin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBegin.Name = "tsbBegin"
        Me.tsbBegin.Size = New System.Drawing.Size(41, 35)
        Me.tsbBegin.Text = "Begin"
        Me.tsbBegin.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbHelpContents
        '
        Me.tsbHelpContents.Image = CType(resources.GetObject("tsbHelpContents.Image"), System.Drawing.Image)
        Me.tsbHelpContents.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHelpContents.Name = "tsbHelpContents"
        Me.tsbHelpContents.Size = New System.Drawing.Size(36, 35)
        Me.tsbHelpContents.Text = "Help"
        Me.tsbHelpContents.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbExit
        '
        Me.tsbExit.Image = CType(resources.GetObject("tsbExit.Image"), System.Drawing.Image)
        Me.tsbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Size = New System.Drawing.Size(29, 35)
        Me.tsbExit.Text = "Exit"
        Me.tsbExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'gbInput
        '
        Me.gbInput.Controls.Add(Me.btnBrowse)
        Me.gbInput.Controls.Add(Me.tbInputFile)
        Me.gbInput.Location = New System.Drawing.Point(13, 83)
        Me.gbInput.Name = "gbInput"
        Me.gbInput.Size = New System.Drawing.Size(311, 60)
        Me.gbInput.TabIndex = 2
        Me.gbInput.TabStop = False
        Me.gbInput.Text = "Data File Path (Input)"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(210, 19)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(95, 27)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'tbInputFile
        '
        Me.tbInputFile.Location = New System.Drawing.Point(7, 23)
        Me.tbInputFile.Name = "tbInputFile"
        Me.tbInputFile.Size = New System.Drawing.Size(197, 20)
        Me.tbInputFile.TabIndex = 0
        '
        'btnBegin
        '
        Me.btnBegin.Location = New System.Drawing.Point(223, 149)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(95, 48)
        Me.btnBegin.TabIndex = 3
        Me.btnBegin.Text = "Begin Process"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(122, 149)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(95, 48)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'ssStatusBar
        '
        Me.ssStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsStatusLbl, Me.ToolStripProgressBar1})
        Me.ssStatusBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ssStatusBar.Location = New System.Drawing.Point(0, 213)
        Me.ssStatusBar.Name = "ssStatusBar"
        Me.ssStatusBar.Size = New System.Drawing.Size(333, 22)
        Me.ssStatusBar.SizingGrip = False
        Me.ssStatusBar.TabIndex = 5
        '
        'tsStatusLbl
        '
        Me.tsStatusLbl.Name = "tsStatusLbl"
        Me.tsStatusLbl.Size = New System.Drawing.Size(39, 17)
        Me.tsStatusLbl.Text = "Ready"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ToolStripProgressBar1.Step = 1
        Me.ToolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "Encryp.chm"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(333, 235)
        Me.Controls.Add(Me.ssStatusBar)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnBegin)
        Me.Controls.Add(Me.gbInput)
        Me.Controls.Add(Me.tsToolbar)
        Me.Controls.Add(Me.msMainMenu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.msMainMenu
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FFIEC Encryption Utility"
        Me.msMainMenu.ResumeLayout(False)
        Me.msMainMenu.PerformLayout()
        Me.tsToolbar.ResumeLayout(False)
        Me.tsToolbar.PerformLayout()
        Me.gbInput.ResumeLayout(False)
        Me.gbInput.PerformLayout()
        Me.ssStatusBar.ResumeLayout(False)
        Me.ssStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents msMainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmiFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbBrowse As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBegin As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbHelpContents As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents gbInput As System.Windows.Forms.GroupBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents tbInputFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBegin As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents ssStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents tsStatusLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BrowseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchForHelpOnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WhereToSendEmailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
