<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLTBase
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLTBase))
        Me.msMenu = New System.Windows.Forms.MenuStrip()
        Me.miFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.miUndoChanges = New System.Windows.Forms.ToolStripMenuItem()
        Me.miDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.miPrinterSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.miPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.miClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.miEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miPrevious = New System.Windows.Forms.ToolStripMenuItem()
        Me.miNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.miEditCmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.miFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSort = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.miContents = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHowToUse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.miScreenHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.miAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbsToolbar = New System.Windows.Forms.ToolStrip()
        Me.tbsiSave = New System.Windows.Forms.ToolStripButton()
        Me.save_undo_separator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbsiUndo = New System.Windows.Forms.ToolStripButton()
        Me.tbsiDelete = New System.Windows.Forms.ToolStripButton()
        Me.del_prev_separator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbsiPrev = New System.Windows.Forms.ToolStripButton()
        Me.tbsiNext = New System.Windows.Forms.ToolStripButton()
        Me.tbsiFind = New System.Windows.Forms.ToolStripButton()
        Me.tbsiSort = New System.Windows.Forms.ToolStripButton()
        Me.sort_print_separator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbsiPrint = New System.Windows.Forms.ToolStripButton()
        Me.tbsiEdit = New System.Windows.Forms.ToolStripButton()
        Me.edit_close_separator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbsiClose = New System.Windows.Forms.ToolStripButton()
        Me.tbsiHelp = New System.Windows.Forms.ToolStripButton()
        Me.grpMode = New System.Windows.Forms.GroupBox()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.grpStatus = New System.Windows.Forms.GroupBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.printSetup = New System.Windows.Forms.PrintDialog()
        Me.msMenu.SuspendLayout()
        Me.tbsToolbar.SuspendLayout()
        Me.grpMode.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'msMenu
        '
        Me.msMenu.AllowMerge = False
        Me.msMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFile, Me.miEdit, Me.miHelp})
        Me.msMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMenu.Name = "msMenu"
        Me.msMenu.Size = New System.Drawing.Size(630, 24)
        Me.msMenu.TabIndex = 0
        Me.msMenu.Text = "MenuStrip1"
        '
        'miFile
        '
        Me.miFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSave, Me.miUndoChanges, Me.miDelete, Me.ToolStripSeparator4, Me.miPrinterSetup, Me.miPrint, Me.ToolStripSeparator5, Me.miClose})
        Me.miFile.Name = "miFile"
        Me.miFile.Size = New System.Drawing.Size(35, 20)
        Me.miFile.Text = "&File"
        '
        'miSave
        '
        Me.miSave.Name = "miSave"
        Me.miSave.Size = New System.Drawing.Size(155, 22)
        Me.miSave.Text = "&Save"
        Me.miSave.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'miUndoChanges
        '
        Me.miUndoChanges.Name = "miUndoChanges"
        Me.miUndoChanges.Size = New System.Drawing.Size(155, 22)
        Me.miUndoChanges.Text = "&Undo Changes"
        '
        'miDelete
        '
        Me.miDelete.Name = "miDelete"
        Me.miDelete.Size = New System.Drawing.Size(155, 22)
        Me.miDelete.Text = "&Delete"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(152, 6)
        '
        'miPrinterSetup
        '
        Me.miPrinterSetup.Name = "miPrinterSetup"
        Me.miPrinterSetup.Size = New System.Drawing.Size(155, 22)
        Me.miPrinterSetup.Text = "Print S&etup"
        '
        'miPrint
        '
        Me.miPrint.Name = "miPrint"
        Me.miPrint.Size = New System.Drawing.Size(155, 22)
        Me.miPrint.Text = "&Print"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(152, 6)
        '
        'miClose
        '
        Me.miClose.Name = "miClose"
        Me.miClose.Size = New System.Drawing.Size(155, 22)
        Me.miClose.Text = "&Close"
        '
        'miEdit
        '
        Me.miEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miPrevious, Me.miNext, Me.ToolStripSeparator2, Me.miEditCmd, Me.ToolStripSeparator3, Me.miFind, Me.miSort})
        Me.miEdit.Name = "miEdit"
        Me.miEdit.Size = New System.Drawing.Size(37, 20)
        Me.miEdit.Text = "&Edit"
        '
        'miPrevious
        '
        Me.miPrevious.Name = "miPrevious"
        Me.miPrevious.Size = New System.Drawing.Size(126, 22)
        Me.miPrevious.Text = "&Previous"
        '
        'miNext
        '
        Me.miNext.Name = "miNext"
        Me.miNext.Size = New System.Drawing.Size(126, 22)
        Me.miNext.Text = "&Next"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(123, 6)
        '
        'miEditCmd
        '
        Me.miEditCmd.Name = "miEditCmd"
        Me.miEditCmd.Size = New System.Drawing.Size(126, 22)
        Me.miEditCmd.Text = "&Edit"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(123, 6)
        '
        'miFind
        '
        Me.miFind.Name = "miFind"
        Me.miFind.Size = New System.Drawing.Size(126, 22)
        Me.miFind.Text = "&Find..."
        '
        'miSort
        '
        Me.miSort.Name = "miSort"
        Me.miSort.Size = New System.Drawing.Size(126, 22)
        Me.miSort.Text = "&Sort..."
        '
        'miHelp
        '
        Me.miHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miContents, Me.miHowToUse, Me.ToolStripSeparator6, Me.miScreenHelp, Me.ToolStripSeparator7, Me.miAbout})
        Me.miHelp.Name = "miHelp"
        Me.miHelp.Size = New System.Drawing.Size(40, 20)
        Me.miHelp.Text = "&Help"
        '
        'miContents
        '
        Me.miContents.Name = "miContents"
        Me.miContents.Size = New System.Drawing.Size(162, 22)
        Me.miContents.Text = "&Contents"
        '
        'miHowToUse
        '
        Me.miHowToUse.Name = "miHowToUse"
        Me.miHowToUse.Size = New System.Drawing.Size(162, 22)
        Me.miHowToUse.Text = "How to &use help"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(159, 6)
        '
        'miScreenHelp
        '
        Me.miScreenHelp.Name = "miScreenHelp"
        Me.miScreenHelp.Size = New System.Drawing.Size(162, 22)
        Me.miScreenHelp.Text = "screen &help"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(159, 6)
        '
        'miAbout
        '
        Me.miAbout.Name = "miAbout"
        Me.miAbout.Size = New System.Drawing.Size(162, 22)
        Me.miAbout.Text = "&About"
        '
        'tbsToolbar
        '
        Me.tbsToolbar.AutoSize = False
        Me.tbsToolbar.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.tbsToolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbsToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbsiSave, Me.save_undo_separator, Me.tbsiUndo, Me.tbsiDelete, Me.del_prev_separator, Me.tbsiPrev, Me.tbsiNext, Me.tbsiFind, Me.tbsiSort, Me.sort_print_separator, Me.tbsiPrint, Me.tbsiEdit, Me.edit_close_separator, Me.tbsiClose, Me.tbsiHelp})
        Me.tbsToolbar.Location = New System.Drawing.Point(0, 24)
        Me.tbsToolbar.MinimumSize = New System.Drawing.Size(0, 36)
        Me.tbsToolbar.Name = "tbsToolbar"
        Me.tbsToolbar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbsToolbar.Size = New System.Drawing.Size(630, 36)
        Me.tbsToolbar.TabIndex = 124
        Me.tbsToolbar.TabStop = True
        Me.tbsToolbar.Text = "ToolStrip1"
        '
        'tbsiSave
        '
        Me.tbsiSave.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.tbsiSave.Image = CType(resources.GetObject("tbsiSave.Image"), System.Drawing.Image)
        Me.tbsiSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiSave.Name = "tbsiSave"
        Me.tbsiSave.Size = New System.Drawing.Size(35, 33)
        Me.tbsiSave.Text = "Save"
        Me.tbsiSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'save_undo_separator
        '
        Me.save_undo_separator.Name = "save_undo_separator"
        Me.save_undo_separator.Size = New System.Drawing.Size(6, 36)
        '
        'tbsiUndo
        '
        Me.tbsiUndo.Image = CType(resources.GetObject("tbsiUndo.Image"), System.Drawing.Image)
        Me.tbsiUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiUndo.Name = "tbsiUndo"
        Me.tbsiUndo.Size = New System.Drawing.Size(36, 33)
        Me.tbsiUndo.Text = "Undo"
        Me.tbsiUndo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbsiDelete
        '
        Me.tbsiDelete.Image = CType(resources.GetObject("tbsiDelete.Image"), System.Drawing.Image)
        Me.tbsiDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiDelete.Name = "tbsiDelete"
        Me.tbsiDelete.Size = New System.Drawing.Size(42, 33)
        Me.tbsiDelete.Text = "Delete"
        Me.tbsiDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'del_prev_separator
        '
        Me.del_prev_separator.Name = "del_prev_separator"
        Me.del_prev_separator.Size = New System.Drawing.Size(6, 36)
        '
        'tbsiPrev
        '
        Me.tbsiPrev.Image = CType(resources.GetObject("tbsiPrev.Image"), System.Drawing.Image)
        Me.tbsiPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiPrev.Name = "tbsiPrev"
        Me.tbsiPrev.Size = New System.Drawing.Size(33, 33)
        Me.tbsiPrev.Text = "Prev"
        Me.tbsiPrev.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbsiNext
        '
        Me.tbsiNext.Image = CType(resources.GetObject("tbsiNext.Image"), System.Drawing.Image)
        Me.tbsiNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiNext.Name = "tbsiNext"
        Me.tbsiNext.Size = New System.Drawing.Size(34, 33)
        Me.tbsiNext.Text = "Next"
        Me.tbsiNext.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbsiFind
        '
        Me.tbsiFind.Image = CType(resources.GetObject("tbsiFind.Image"), System.Drawing.Image)
        Me.tbsiFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiFind.Name = "tbsiFind"
        Me.tbsiFind.Size = New System.Drawing.Size(31, 33)
        Me.tbsiFind.Text = "Find"
        Me.tbsiFind.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbsiSort
        '
        Me.tbsiSort.Image = CType(resources.GetObject("tbsiSort.Image"), System.Drawing.Image)
        Me.tbsiSort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiSort.Name = "tbsiSort"
        Me.tbsiSort.Size = New System.Drawing.Size(31, 33)
        Me.tbsiSort.Text = "Sort"
        Me.tbsiSort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'sort_print_separator
        '
        Me.sort_print_separator.Name = "sort_print_separator"
        Me.sort_print_separator.Size = New System.Drawing.Size(6, 36)
        '
        'tbsiPrint
        '
        Me.tbsiPrint.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.tbsiPrint.Image = CType(resources.GetObject("tbsiPrint.Image"), System.Drawing.Image)
        Me.tbsiPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiPrint.Name = "tbsiPrint"
        Me.tbsiPrint.Size = New System.Drawing.Size(33, 33)
        Me.tbsiPrint.Text = "Print"
        Me.tbsiPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbsiEdit
        '
        Me.tbsiEdit.Image = CType(resources.GetObject("tbsiEdit.Image"), System.Drawing.Image)
        Me.tbsiEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiEdit.Name = "tbsiEdit"
        Me.tbsiEdit.Size = New System.Drawing.Size(29, 33)
        Me.tbsiEdit.Text = "Edit"
        Me.tbsiEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'edit_close_separator
        '
        Me.edit_close_separator.Name = "edit_close_separator"
        Me.edit_close_separator.Size = New System.Drawing.Size(6, 36)
        '
        'tbsiClose
        '
        Me.tbsiClose.Image = CType(resources.GetObject("tbsiClose.Image"), System.Drawing.Image)
        Me.tbsiClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiClose.Name = "tbsiClose"
        Me.tbsiClose.Size = New System.Drawing.Size(37, 33)
        Me.tbsiClose.Text = "Close"
        Me.tbsiClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbsiHelp
        '
        Me.tbsiHelp.Image = CType(resources.GetObject("tbsiHelp.Image"), System.Drawing.Image)
        Me.tbsiHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbsiHelp.Name = "tbsiHelp"
        Me.tbsiHelp.Size = New System.Drawing.Size(32, 33)
        Me.tbsiHelp.Text = "Help"
        Me.tbsiHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'grpMode
        '
        Me.grpMode.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpMode.Controls.Add(Me.lblMode)
        Me.grpMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMode.Location = New System.Drawing.Point(473, 27)
        Me.grpMode.Name = "grpMode"
        Me.grpMode.Size = New System.Drawing.Size(71, 30)
        Me.grpMode.TabIndex = 2
        Me.grpMode.TabStop = False
        Me.grpMode.Text = "Mode"
        '
        'lblMode
        '
        Me.lblMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.Location = New System.Drawing.Point(6, 12)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(59, 15)
        Me.lblMode.TabIndex = 0
        Me.lblMode.Text = "lblMode"
        '
        'grpStatus
        '
        Me.grpStatus.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpStatus.Controls.Add(Me.lblStatus)
        Me.grpStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpStatus.Location = New System.Drawing.Point(550, 27)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(71, 30)
        Me.grpStatus.TabIndex = 3
        Me.grpStatus.TabStop = False
        Me.grpStatus.Text = "Status"
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(6, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(59, 15)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "lblStatus"
        '
        'printSetup
        '
        Me.printSetup.AllowPrintToFile = False
        Me.printSetup.AllowSelection = True
        Me.printSetup.UseEXDialog = True
        '
        'frmLTBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 445)
        Me.Controls.Add(Me.grpStatus)
        Me.Controls.Add(Me.grpMode)
        Me.Controls.Add(Me.tbsToolbar)
        Me.Controls.Add(Me.msMenu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmLTBase"
        Me.Text = "frmLTBase"
        Me.msMenu.ResumeLayout(False)
        Me.msMenu.PerformLayout()
        Me.tbsToolbar.ResumeLayout(False)
        Me.tbsToolbar.PerformLayout()
        Me.grpMode.ResumeLayout(False)
        Me.grpStatus.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents msMenu As System.Windows.Forms.MenuStrip
    Protected Friend WithEvents tbsToolbar As System.Windows.Forms.ToolStrip
    Protected Friend WithEvents miFile As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miSave As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miUndoChanges As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miDelete As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miPrinterSetup As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miPrint As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents miEdit As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miPrevious As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miNext As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miEditCmd As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miFind As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miSort As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miHelp As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miContents As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miHowToUse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents miScreenHelp As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents miAbout As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sort_print_separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grpMode As System.Windows.Forms.GroupBox
    Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
    Protected Friend WithEvents tbsiDelete As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiUndo As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiPrev As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiNext As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiFind As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiSort As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiPrint As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiEdit As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiClose As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents tbsiHelp As System.Windows.Forms.ToolStripButton
    Protected Friend WithEvents edit_close_separator As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents save_undo_separator As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents del_prev_separator As System.Windows.Forms.ToolStripSeparator
    Protected Friend WithEvents tbsiSave As System.Windows.Forms.ToolStripButton
    Protected WithEvents printSetup As System.Windows.Forms.PrintDialog
    Protected WithEvents lblMode As System.Windows.Forms.Label
    Protected WithEvents lblStatus As System.Windows.Forms.Label
    Protected Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
End Class
