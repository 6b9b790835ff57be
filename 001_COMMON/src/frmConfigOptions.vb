''' <summary>
''' Edits application options on a settings form: Load copies My.Settings into the check boxes,
''' option buttons and text boxes, user edits set change flags, and Save validates the input before
''' saveConfig writes the controls back to My.Settings and persists them. After a successful save,
''' UpdateVariables copies the stored values into shared fields of classDESApp so the running
''' application picks them up. Changed import/export or auto-backup directories go through
''' confirmation prompts first, and btnSave_Click calls itself to resume once those prompts are
''' answered. Cancel checks the same flags and offers to save through btnSave_Click instead of
''' closing.
''' </summary>
Public Class frmConfigOptions
    ''' <summary>
    ''' Set by edits to the prefix, the backup copy count and the option check boxes and buttons;
    ''' only btnCancel_Click reads it, to decide whether to warn before closing.
    ''' </summary>
    Protected frmChanged As Boolean
    ''' <summary>
    ''' True only while chkBranch differs from the stored isBranch value, so checking and then
    ''' unchecking the box leaves it False and no conversion message is shown on save.
    ''' </summary>
    Dim branchChange As Boolean

    ''' <summary>
    ''' Set when a folder is accepted in the browse dialog or any key is typed in the directory box;
    ''' btnSave_Click clears it once the change is confirmed or rolled back.
    ''' </summary>
    Dim ImExDirChanged As Boolean
    Dim ABDirChanged As Boolean
    ''' <summary>
    ''' Product label used in messages: "CRA" when the form title starts with it, otherwise an empty
    ''' string.
    ''' </summary>
    Dim sv As String

    ''' <summary>
    ''' Copies every control value into My.Settings and persists it, returning True on success and
    ''' False if any step throws. Settings assigned before a failing line keep their new values in
    ''' memory even though Save is not reached. Overridable, so a derived form can replace what is
    ''' written.
    ''' </summary>
    Protected Overridable Function saveConfig() As Boolean
        ' Attempt to update local configuration values
        Try
            ' Check box states are copied as they stand; chkEditBeforeSave may be hidden, but its
            ' Checked value is still written.
            My.Settings.editBeforeSave = chkEditBeforeSave.Checked
            My.Settings.saveIncomplete = chkSaveIncomplete.Checked
            My.Settings.warnBeforeSave = chkWarnBeforeSave.Checked
            My.Settings.dispLocNames = chkDispLocNames.Checked
            My.Settings.autoTab = chkAutotab.Checked
            '****************************************************************************
            '* General configurations added 12/28/2004
            '****************************************************************************
            My.Settings.isBranch = chkBranch.Checked
            My.Settings.branchPrefix = txtPrefix.Text
            ' The count is converted with CInt even when optNoBackup is selected and the range
            ' check in btnSave_Click was skipped; text that CInt cannot convert throws and makes
            ' this function return False.
            My.Settings.backRet = CInt(txtBackupCopies.Text)
            ' Any option other than optAlways is stored as "ONCE"; Load maps every stored value
            ' other than "ALWAYS" back to optOnceADay.
            If optAlways.Checked Then
                My.Settings.backFreq = "ALWAYS"
            Else
                My.Settings.backFreq = "ONCE"
            End If
            ' Codes stored: "NB" for optNoBackup, "WP" for optPrompt and "NP" for any other
            ' selection, matching the reverse mapping in the Load handler.
            If optNoBackup.Checked Then
                My.Settings.autoBack = "NB"
            Else
                If optPrompt.Checked Then
                    My.Settings.autoBack = "WP"
                Else
                    My.Settings.autoBack = "NP"
                End If
            End If
            '****************************************************************************
            ' Directory Configurations added 3/13/2006
            '****************************************************************************
            My.Settings.DataDir = txtDataDir.Text
            ' The data, submission and census paths are written exactly as typed; only the
            ' import/export and auto-backup boxes get a trailing separator from the browse and
            ' save handlers.
            My.Settings.SubmissionDir = txtSubDir.Text
            My.Settings.CensusDir = txtCensusDir.Text
            My.Settings.AutoBackDir = txtAutoBackDir.Text
            My.Settings.ImExDir = txtImExDir.Text

            'Commit the changes to configuration file
            My.Settings.Save()
            saveConfig = True
        Catch ex As Exception
            ' The message is captured but neither shown nor logged; callers learn only that the
            ' save failed.
            Dim strError As String = ex.Message
            saveConfig = False
        End Try
    End Function

    ''' <summary>
    ''' Reads from My.Settings rather than from the controls, so it must run after saveConfig has
    ''' stored the new values. Returns True, or False if any assignment throws; btnSave_Click
    ''' ignores the result.
    ''' </summary>
    Private Function UpdateVariables()
        ' Attempt to update PUBLIC variables
        Try
            classDESApp.blnEditBeforeSave = My.Settings.editBeforeSave
            classDESApp.blnSaveIncomplete = My.Settings.saveIncomplete
            classDESApp.blnWarnBeforeSave = My.Settings.warnBeforeSave
            classDESApp.blnDispLocNames = My.Settings.dispLocNames
            classDESApp.blnAutoTab = My.Settings.autoTab
            classDESApp.blnBranch = My.Settings.isBranch
            classDESApp.strBranchPrefix = My.Settings.branchPrefix
            classDESApp.strAutoBack = My.Settings.autoBack
            classDESApp.strBackFreq = My.Settings.backFreq
            classDESApp.intBackRet = My.Settings.backRet
            classDESApp.strImExDir = My.Settings.ImExDir
            classDESApp.strAutobackDir = My.Settings.AutoBackDir

            UpdateVariables = True
        Catch ex As Exception
            UpdateVariables = False
        End Try
    End Function

    Private Sub btnImExBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImExBrowse.Click
        Dim fbd As New FolderBrowserDialog
        Dim pth As String

        fbd.Description = "Select Default Import/Export Folder"
        fbd.ShowNewFolderButton = True
        ' Starts the folder tree at the desktop and preselects the current box text, so reopening
        ' the dialog lands on the folder already chosen.
        fbd.RootFolder = Environment.SpecialFolder.Desktop
        fbd.SelectedPath = txtImExDir.Text

        ' Any result other than Cancel counts as acceptance, and the directory is marked changed
        ' even if the same folder was picked again.
        If fbd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            pth = fbd.SelectedPath
            ' This appends the system's folder separator when missing. For example, "C:\Data" has its
            ' last "\" at 2, which is less than 6, so it becomes "C:\Data\". "C:\" has 2 = 2 and is
            ' kept.
            If (pth.LastIndexOf(IO.Path.DirectorySeparatorChar) < (pth.Length - 1)) Then
                txtImExDir.Text = pth & IO.Path.DirectorySeparatorChar
            Else
                txtImExDir.Text = pth
            End If
            ImExDirChanged = True
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fbd As New FolderBrowserDialog
        Dim pth As String

        fbd.Description = "Select Auto-backup Folder"
        fbd.ShowNewFolderButton = True
        fbd.RootFolder = Environment.SpecialFolder.MyComputer

        ' An empty box starts the dialog at the Autoback folder under the current working
        ' directory, the same default Load shows when no path is stored.
        If txtAutoBackDir.Text = "" Then
            fbd.SelectedPath = IO.Path.Combine(System.Environment.CurrentDirectory, "Autoback") & IO.Path.DirectorySeparatorChar
        Else
            fbd.SelectedPath = txtAutoBackDir.Text
        End If

        If fbd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            pth = fbd.SelectedPath
            ' Same separator rule as the import/export browse: a path such as "D:\Backups" becomes
            ' "D:\Backups\", while one that already ends in the separator is kept.
            If (pth.LastIndexOf(IO.Path.DirectorySeparatorChar) < (pth.Length - 1)) Then
                txtAutoBackDir.Text = pth & IO.Path.DirectorySeparatorChar
            Else
                txtAutoBackDir.Text = pth
            End If
            ABDirChanged = True
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '****************************************************************************
        ' If any changes have been made, warn the user before exiting and allow the
        ' option to save the modifications.
        '****************************************************************************
        If frmChanged Or ImExDirChanged Or ABDirChanged = True Then
            ' OK hands control to btnSave_Click, which runs the full validation and closes the
            ' form only if saving succeeds; a failed check leaves the form open with its edits.
            If MessageBox.Show("The " & sv & " configuration has been modified, but has not been saved.  Click" & Environment.NewLine & _
                                "OK to save or Cancel to exit without saving.", "W A R N I N G",
                                Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                btnSave_Click(sender, e)
            Else
                ' Closing here writes nothing to the configuration.
                DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Validation runs in a fixed order and each failure exits early: directory confirmations, then
    ''' the branch prefix, then the backup retention count, and only then saveConfig. The directory
    ''' stage may call this handler again after clearing its flags, so the second pass goes straight
    ''' to the later checks; the Exit Sub after each such call keeps the first pass from saving a
    ''' second time.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        '****************************************************************************
        ' If ImEx directory has been modified, display warning message and allow for
        ' reversal if necessary.
        '****************************************************************************
        If ImExDirChanged Or ABDirChanged Then
            ' Yes leads to a confirmation for each changed directory; No restores the changed
            ' directories from My.Settings and leaves without saving anything.
            If MessageBox.Show("You have changed the " & sv & " system directories.  This may cause the" & Environment.NewLine & _
                                "system to operate incorrectly or you may not be able to access your" & Environment.NewLine & _
                                "existing " & sv & " data.  Are you sure you want to make these changes?", _
                                "W A R N I N G", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                '****************************************************************************
                ' If import/export directory has been modified, display the new default directory
                '****************************************************************************
                If ImExDirChanged Then
                    ' Must add a trailing folder separator if a directory is changed
                    If txtImExDir.Text.LastIndexOf(IO.Path.DirectorySeparatorChar) < (txtImExDir.TextLength - 1) Then txtImExDir.Text = txtImExDir.Text & IO.Path.DirectorySeparatorChar
                    ' OK accepts the new import/export path. With no auto-backup change pending,
                    ' both flags are now False, so the recursive call below skips this whole block
                    ' and continues with the branch and retention checks.
                    If MessageBox.Show("Default Import/Export Directory of '" & txtImExDir.Text & "'", "W A R N I N G", _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                        ImExDirChanged = False
                        '****************************************************************************
                        ' If Image Directory also changed, process it next.
                        '****************************************************************************
                        If ABDirChanged = False Then
                            btnSave_Click(sender, e)
                            Exit Sub
                        End If
                    Else
                        ' Declining reverts only the import/export box to its stored value and
                        ' shows it at tab index 1; a pending auto-backup change is still offered
                        ' next instead of ending here.
                        TabPage.SelectedIndex = 1
                        txtImExDir.Text = My.Settings.ImExDir
                        txtImExDir.Focus()
                        ImExDirChanged = False
                        If ABDirChanged = False Then
                            Exit Sub
                        End If
                    End If
                End If
                '****************************************************************************
                ' If Image directory has been modified, display the new default directory
                '****************************************************************************
                If ABDirChanged = True Then
                    ' Must add a trailing folder separator if a directory is changed
                    If txtAutoBackDir.Text.LastIndexOf(IO.Path.DirectorySeparatorChar) < (txtAutoBackDir.TextLength - 1) Then txtAutoBackDir.Text = txtAutoBackDir.Text & IO.Path.DirectorySeparatorChar
                    ' Reached with ImExDirChanged already False, either because it was never set
                    ' or because the import/export prompt was just answered.
                    If MessageBox.Show("Default Auto-backup Directory of '" & txtAutoBackDir.Text & "'", "W A R N I N G", _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                        ' Clearing the flag before the recursive call is what stops the second
                        ' pass from prompting again.
                        ABDirChanged = False
                        btnSave_Click(sender, e)
                        Exit Sub
                    Else
                        ' Declining ends the save with the auto-backup box restored. If the
                        ' import/export path was accepted just before, its flag is already
                        ' cleared, so that path stays in its box and the next Save stores it
                        ' without asking again.
                        TabPage.SelectedIndex = 1
                        txtAutoBackDir.Text = My.Settings.AutoBackDir
                        txtAutoBackDir.Focus()
                        ABDirChanged = False
                        Exit Sub
                    End If
                End If
            Else
                '****************************************************************************
                ' If directories were changed, but User chose not to continue, put back
                ' original data and don't save.
                '****************************************************************************
                If ImExDirChanged = True Then
                    ' Rolls back both boxes when both changed; when only the import/export path
                    ' changed, the Exit Sub below ends here.
                    TabPage.SelectedIndex = 1
                    txtImExDir.Text = My.Settings.ImExDir
                    txtImExDir.Focus()
                    ImExDirChanged = False
                    If ABDirChanged = False Then
                        Exit Sub
                    Else
                        TabPage.SelectedIndex = 1
                        txtAutoBackDir.Text = My.Settings.AutoBackDir
                        txtAutoBackDir.Focus()
                        ABDirChanged = False
                    End If
                Else
                    ' Only the auto-backup path can have changed in this branch, because at least
                    ' one flag had to be set to reach the prompt.
                    TabPage.SelectedIndex = 1
                    txtAutoBackDir.Text = My.Settings.AutoBackDir
                    txtAutoBackDir.Focus()
                    ABDirChanged = False
                End If
                ' Nothing is saved after a refused directory change, even when other options were
                ' also edited; Save must be clicked again.
                Exit Sub
            End If
        End If
        '****************************************************************************
        ' If the Branch Site status has been modified, we must check for input of prefix
        '   and notify user of action to be taken and possible outcome
        '****************************************************************************
        If branchChange = True Or chkBranch.Checked = True Then
            ' Entered whenever branch mode is on, even if unchanged, so the prefix is checked on
            ' every save; with branch mode off, only a change from the stored value reaches the
            ' removal message below.
            If chkBranch.Checked = True Then
                ' The conversion notice appears only when switching to branch mode, not on each
                ' save of an existing branch setup.
                If branchChange = True Then
                    MessageBox.Show("You are modifying ALL submissions from a home office to a branch site." & Environment.NewLine & _
                                    "A four character branch site prefix will be assigned to each loan record" & Environment.NewLine & _
                                    "for ALL submissions in the " & sv & " software." & Environment.NewLine & Environment.NewLine & _
                                    "Assigning the branch prefix will reduce the length of the loan number to" & Environment.NewLine & _
                                    "21 characters.  Loan numbers with greater than 21 characters will be" & Environment.NewLine & _
                                    "truncated during export to accomodate the branch site prefix.", _
                                    "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' The prefix is validated whenever the branch box is checked. MaxLength 4
                ' and upper-case casing cap it at four upper-case characters, and this check rules
                ' out fewer.
                If txtPrefix.TextLength = 0 Then
                    ' The field turns maroon while the modal message is open, then goes back to
                    ' white and takes focus, and the save stops.
                    TabPage.SelectedIndex = 0
                    txtPrefix.BackColor = System.Drawing.Color.Maroon
                    MessageBox.Show("Branch Prefix is required when Branch Site option is selected.", _
                                    "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtPrefix.BackColor = System.Drawing.Color.White
                    txtPrefix.Focus()
                    Exit Sub
                Else
                    ' Reached with one to three characters; for example "AB" has TextLength 2 and
                    ' is refused, while a four-character prefix passes.
                    If txtPrefix.TextLength < 4 Then
                        TabPage.SelectedIndex = 0
                        txtPrefix.BackColor = System.Drawing.Color.Maroon
                        MessageBox.Show("Branch Prefix must be four characters long and cannot contain blanks.", _
                                        "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtPrefix.BackColor = System.Drawing.Color.White
                        txtPrefix.Focus()
                        Exit Sub
                    End If
                End If
            Else
                ' Information only: the user cannot call off the switch here, and the save
                ' continues to the retention check.
                MessageBox.Show("You are modifying ALL submissions from a branch site to a home office." & Environment.NewLine & _
                                "The branch site prefix will be removed from each loan record for ALL" & Environment.NewLine & _
                                "submissions in the " & sv & " software.", _
                                "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        ' Retention is validated only when a backup mode other than optNoBackup is selected, which
        ' is also when Load and the CheckedChanged handler keep its group visible.
        If optPrompt.Checked Or optNoPrompt.Checked Then
            ' Val reads the leading number, so "" and "." give 0 and are refused, while "5" gives
            ' 5 and passes.
            If (Val(txtBackupCopies.Text) < 1) Or (Val(txtBackupCopies.Text) > 9) Then
                TabPage.SelectedIndex = 0
                txtBackupCopies.BackColor = System.Drawing.Color.Maroon
                MessageBox.Show("Backup retention must be 1-9", "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtBackupCopies.BackColor = System.Drawing.Color.White
                txtBackupCopies.SelectAll()
                txtBackupCopies.Focus()
                Exit Sub
            End If
        End If
        ' DialogResult is set to OK before the message so the caller sees a confirmed save;
        ' UpdateVariables then pushes the freshly stored values into classDESApp before the form
        ' closes.
        If saveConfig() = True Then
            DialogResult = Windows.Forms.DialogResult.OK
            UpdateVariables()
            MessageBox.Show("Configuration successfully saved.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Else
            ' The form stays open with its edits so the user can correct the input or cancel.
            MessageBox.Show("Configuration could not be saved.", "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Any key typed in the prefix box, including one that changes nothing, marks the form as
    ''' modified.
    ''' </summary>
    Private Sub txtkeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrefix.KeyPress
        frmChanged = True
    End Sub

    ''' <summary>
    ''' Delete raises no KeyPress, so it is caught here to mark the count as edited; Backspace is
    ''' flagged both here and in KeyPress.
    ''' </summary>
    Private Sub txtBackupCopies_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBackupCopies.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Back
                frmChanged = True
            Case Windows.Forms.Keys.Delete
                frmChanged = True
        End Select
    End Sub

    Private Sub txtBackupCopies_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBackupCopies.KeyPress
        Select Case e.KeyChar.ToString
            ' The key character is compared as text, so only the digits 1-9 pass. "0" falls
            ' through to Case Else and is refused. With MaxLength 1 the box holds one character.
            Case "1" To "9"
                frmChanged = True
            ' A period is let through and flags a change; Val reads "." as 0, so on its own it
            ' cannot pass the retention check.
            Case Is = "."
                frmChanged = True
            Case Chr(8)
                frmChanged = True
            ' Setting Handled drops the character from the box, and Beep signals the refusal.
            Case Else
                e.Handled = True
                Beep()
        End Select
    End Sub

    ''' <summary>
    ''' Typing in the box marks the import/export path as changed, so btnSave_Click asks for
    ''' confirmation even if the text ends up as before.
    ''' </summary>
    Private Sub txtImExDir_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtImExDir.KeyPress
        ImExDirChanged = True
    End Sub

    ''' <summary>
    ''' Edit-before-save is offered only while saving incomplete entries is allowed; otherwise it is
    ''' forced on and hidden, so saveConfig then writes editBeforeSave as True.
    ''' </summary>
    Private Sub chkSaveIncomplete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveIncomplete.Click
        If chkSaveIncomplete.Checked = True Then
            chkEditBeforeSave.Visible = True
        Else
            chkEditBeforeSave.Checked = True
            chkEditBeforeSave.Visible = False
        End If
        frmChanged = True
    End Sub

    ''' <summary>
    ''' Unchecking clears the prefix, so the next save stores an empty branchPrefix; checking shows
    ''' the prefix box and focuses it for input.
    ''' </summary>
    Private Sub chkBranch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBranch.Click
        If chkBranch.Checked = True Then
            lblPrefix.Visible = True
            txtPrefix.Visible = True
            txtPrefix.Focus()
        Else
            txtPrefix.Text = ""
            lblPrefix.Visible = False
            txtPrefix.Visible = False
        End If
        ' Compares with the stored value, not with the previous click, so branchChange says
        ' whether a save would switch the site type.
        If chkBranch.Checked = My.Settings.isBranch Then
            branchChange = False
        Else
            branchChange = True
        End If
        frmChanged = True
    End Sub

    ''' <summary>
    ''' Hides the frequency and retention groups when no backups are made; btnSave_Click skips the
    ''' retention check in that same case.
    ''' </summary>
    Private Sub optNoBackup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNoBackup.CheckedChanged
        If optNoBackup.Checked = True Then
            grpBackFreq.Visible = False
            grpBackupRet.Visible = False
        Else
            grpBackFreq.Visible = True
            grpBackupRet.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shared handler: any click on these check boxes and option buttons marks the form modified,
    ''' whether or not the value actually changed.
    ''' </summary>
    Private Sub checkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEditBeforeSave.Click, optNoBackup.Click, optOnceADay.Click, optAlways.Click, optNoPrompt.Click, optPrompt.Click, chkAutotab.Click, chkWarnBeforeSave.Click, chkDispLocNames.Click
        frmChanged = True
    End Sub

    ''' <summary>
    ''' Typing here marks the auto-backup path as changed, which triggers the directory confirmation
    ''' on save.
    ''' </summary>
    Private Sub txtAutoBackDir_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAutoBackDir.KeyPress
        ABDirChanged = True
    End Sub

    ''' <summary>
    ''' Loads every control from My.Settings, then sets the dependent controls' visibility to match,
    ''' because assigning Checked here does not run the Click handlers that keep them in step during
    ''' editing.
    ''' </summary>
    Private Sub frmConfigOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form title must be at least four characters long or Substring throws. A title
        ' starting "CRA " trims to "CRA"; one starting "CRAD" keeps all four letters, fails the
        ' test, and sv becomes "".
        sv = Me.Text.Substring(0, 4).Trim
        If sv <> "CRA" Then
            sv = ""
        End If
        '****************************************************************************
        ' General configurations added 4/17/2006
        '****************************************************************************
        ' General Tab - Entry options
        chkSaveIncomplete.Checked = My.Settings.saveIncomplete
        chkEditBeforeSave.Checked = My.Settings.editBeforeSave
        chkWarnBeforeSave.Checked = My.Settings.warnBeforeSave
        chkDispLocNames.Checked = My.Settings.dispLocNames
        chkAutotab.Checked = My.Settings.autoTab

        ' General Tab - Branch site selection
        chkBranch.Checked = My.Settings.isBranch
        txtPrefix.Text = My.Settings.branchPrefix

        ' General Tab - Backup retention
        txtBackupCopies.Text = My.Settings.backRet
        If My.Settings.backFreq = "ALWAYS" Then
            optAlways.Checked = True
        Else
            optOnceADay.Checked = True
        End If
        ' Any stored code other than "NB" or "WP", including an empty one, selects optNoPrompt.
        If My.Settings.autoBack = "NB" Then
            optNoBackup.Checked = True
        Else
            If My.Settings.autoBack = "WP" Then
                optPrompt.Checked = True
            Else
                optNoPrompt.Checked = True
            End If
        End If

        ' Files/Directories Tab - System Directories
        txtSubDir.Text = My.Settings.SubmissionDir
        txtCensusDir.Text = My.Settings.CensusDir
        ' An empty stored path is shown as the working directory's Autoback folder. saveConfig
        ' writes the text box, so that default is stored on the next save even though ABDirChanged
        ' is not set.
        If My.Settings.AutoBackDir = "" Then
            Me.txtAutoBackDir.Text = IO.Path.Combine(System.Environment.CurrentDirectory, "Autoback") & IO.Path.DirectorySeparatorChar
        Else
            txtAutoBackDir.Text = My.Settings.AutoBackDir
        End If

        ' Files/Directories Tab - Default Directories
        txtDataDir.Text = My.Settings.DataDir
        txtImExDir.Text = My.Settings.ImExDir
        '****************************************************************************
        ' Set VISIBLE=FALSE for all controls that are enabled by clicking the
        ' appropriate checkbox on the form.  Treat as DISABLED rather than INVISIBLE.
        '****************************************************************************
        If chkSaveIncomplete.Checked = True Then
            chkEditBeforeSave.Visible = True
        Else
            chkEditBeforeSave.Checked = True
            chkEditBeforeSave.Visible = False
        End If
        If optNoBackup.Checked = True Then
            grpBackFreq.Visible = False
            grpBackupRet.Visible = False
        Else
            grpBackFreq.Visible = True
            grpBackupRet.Visible = True
        End If
        ' Unlike chkBranch_Click, this leaves the loaded prefix in place when branch mode is off;
        ' it is only hidden.
        If chkBranch.Checked = True Then
            lblPrefix.Visible = True
            txtPrefix.Visible = True
        Else
            lblPrefix.Visible = False
            txtPrefix.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Derives sv from the title the same way Load does, then opens the help file from the startup
    ''' folder only for the "CRA" product; for any other title the button does nothing.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        sv = Me.Text.Substring(0, 4).Trim
        If sv <> "CRA" Then
            sv = ""
        End If
        If sv = "CRA" Then
            Help.ShowHelp(Me, Application.StartupPath & "\CRADES.chm", Windows.Forms.HelpNavigator.Topic, "crades\CRA_Configuration_Options_General.htm")
        End If
    End Sub
End Class
