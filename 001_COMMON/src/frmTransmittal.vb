''' <summary>
''' Provides the entry and editing screen for a submission's transmittal sheet, the record whose
''' respondent ID, agency code and activity year name the submission. Key and text handlers mark
''' FormChanged, filter keystrokes and, when auto-tab is on, move focus once a field is full.
''' Edit_Click copies the controls into tempTS through GatherTSFormFields and has the submission run
''' its edit checks on it. Save_Click runs the same edit and then creates or updates the stored
''' transmittal, and Close_Click and Undo_Click fall back to TS, the last loaded or saved copy. The
''' loadingForm and validRID flags keep the focus and beep handlers quiet while code fills the
''' fields or CheckRID moves focus.
''' </summary>
Public Class frmTransmittal
    Inherits frmLTBase
    ''' <summary>
    ''' Holds the answer to the Add-mode exit confirmation in Close_Click.
    ''' </summary>
    Protected dlResult As DialogResult
    ''' <summary>
    ''' Last loaded or accepted transmittal: a new blank one in Add mode, the submission's own in
    ''' Update mode, replaced by tempTS on a clean save. Undo_Click restores the fields from it and
    ''' Close_Click builds the data file name from it.
    ''' </summary>
    Protected TS As classTransmittal
    ''' <summary>
    ''' Built by Edit_Click from the current field values and then read by Save_Click, so Save_Click
    ''' must call Edit_Click before it uses this.
    ''' </summary>
    Protected tempTS As classTransmittal
    ''' <summary>
    ''' Dialog that lists a transmittal's edit results; Edit_Click hands it tempTS before it is
    ''' shown.
    ''' </summary>
    Protected edits As frmEditError
    Protected saveAborted As Boolean = False    '=====> HAS VALUE: True = save was aborted; False = save was completed

    ''' <summary>
    ''' Set False only by CheckRID when it rejects the ID and puts the caret at the end of txtRID;
    ''' txt_Enter then skips its caret reset once and sets this back to True.
    ''' </summary>
    Private validRID As Boolean = True  '=====> HAS VALUE: True = the submission form has been opened in Update mode; False = GotFocus event has no need to change the TextBox.SelectionStart and TextBox.SelectionLength property values
    Private loadingForm As Boolean = False  '======> HAS VALUE: True = when the form is being loaded, we do not want to display Beep() when MaskInputRejected event occurs; False = otherwise
    ''' <summary>
    ''' Set by Edit_Click: False only when the submission's edit check itself fails, which makes
    ''' Save_Click stop without saving.
    ''' </summary>
    Private editComplete As Boolean = True

    ''' <summary>
    ''' Returns False only when the ID is non-empty, is not 10 characters long, contains a hyphen,
    ''' and focus is in a combo box, text box or masked box. In that case the user is told, the
    ''' caret goes to the end of txtRID, and validRID is cleared so txt_Enter leaves the caret
    ''' there. An ID without a hyphen is padded instead, so "12345" becomes "0000012345" and passes.
    ''' Empty and 10-character IDs pass unchanged, and a wrongly sized hyphenated ID also passes
    ''' when focus is elsewhere.
    ''' </summary>
    Private Function CheckRID() As Boolean
        If txtRID.Text <> "" And txtRID.Text.Length <> 10 Then  '=====> changed for Ver 7
            If Not txtRID.Text.Contains("-") Then   '======> the Respondent ID does not have any (-)
                txtRID.Text = txtRID.Text.PadLeft(10, "0"c)
            ElseIf TypeName(Me.ActiveControl) = "ComboBox" Or TypeName(Me.ActiveControl) = "TextBox" Or TypeName(Me.ActiveControl) = "MaskedTextBox" Then
                MessageBox.Show("Respondent ID must be in the form of 0000000000 or 00-0000000", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
                validRID = False
                txtRID.Select()
                txtRID.SelectionStart = txtRID.TextLength
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Empty hook wired to txtRID's KeyPress; a derived form can override it to filter respondent
    ''' ID keystrokes.
    ''' </summary>
    Protected Overridable Sub RIDKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtRID.KeyPress
    End Sub

    ''' <summary>
    ''' Filters keystrokes for the zip code and activity year boxes: digits, backspace and the
    ''' case-46 key mark the form changed, and backspace on an empty box beeps. A hyphen is refused
    ''' in the year box but accepted elsewhere. Any other key beeps and is discarded through
    ''' e.Handled.
    ''' </summary>
    Private Sub textNumberKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtInstZipCode.KeyPress, txtYear.KeyPress
        Dim x As String = sender.Text
        Select Case e.KeyChar.ToString
            Case 46
                If x.Length = 0 Then
                    Beep()
                Else
                    FormChanged = True
                End If
            Case ControlChars.Back
                If x.Length = 0 Then
                    Beep()
                Else
                    FormChanged = True
                End If
            Case "-"
                If sender.Name = "txtYear" Then
                    Beep()
                    e.Handled = True
                ElseIf sender.name = "txtRID" Then
                    If sender.SelectionStart <> 2 Then
                        Beep()
                        e.Handled = True
                    End If
                Else
                    ' Over-length input only beeps here; the keystroke itself is not suppressed.
                    If x.Length > sender.MaxLength Then Beep()
                    FormChanged = True
                End If
            Case "0" To "9"     ' You can use "0" - "9" For Cultural Sensativity.
                If x.Length > sender.MaxLength Then Beep()
                FormChanged = True
            Case Else
                Beep()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' KeyDown is used because the Delete key raises no KeyPress event. Deleting from an empty box
    ''' beeps and is swallowed; otherwise the form is marked changed.
    ''' </summary>
    Private Sub txtContactName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtContactName.KeyDown, txtInstName.KeyDown, txtInstAddress.KeyDown, txtInstCity.KeyDown, txtInstState.KeyDown, txtEmail.KeyDown
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            If sender.Text.Length = 0 Then
                Beep()
                e.Handled = True
                Exit Sub
            End If
            FormChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Any key typed into these free-text boxes marks the form changed; no characters are filtered.
    ''' </summary>
    Private Sub txtAlphaNumeric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtContactName.KeyPress, txtEmail.KeyPress, txtInstAddress.KeyPress, txtInstCity.KeyPress, txtInstName.KeyPress
        FormChanged = True
    End Sub
    ''' <summary>
    ''' Each test compares against True, so this accepts letters, backspace and character 127 and
    ''' marks the form changed. Every other key beeps and is discarded.
    ''' </summary>
    Private Sub txtInstState_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInstState.KeyPress
        Dim bGood As Boolean = True
        If bGood = Char.IsLetter(e.KeyChar) Then
            ' Is Alpha.
            FormChanged = True
        ElseIf bGood = (e.KeyChar = ChrW(Keys.Back)) Then
            ' Is BackSpace.
            FormChanged = True
        ElseIf bGood = (e.KeyChar = ChrW(127)) Then
            FormChanged = True
        Else
            Beep()
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The result is ignored here; leaving the box only pads or reports the ID. Save_Click calls
    ''' CheckRID again and stops on False.
    ''' </summary>
    Private Sub txtRID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRID.Leave
        CheckRID()
    End Sub
    ''' <summary>
    ''' Any change in the agency box marks the form changed and, with auto-tab on, moves focus on at
    ''' once, because an agency code is a single choice.
    ''' </summary>
    Private Sub ddlAgencyCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlAgencyCode.TextChanged
        FormChanged = True
        If classDESApp.blnAutoTab Then Me.GetNextControl(sender, True).Focus()
    End Sub
    ''' <summary>
    ''' Auto-tab moves to the next control once the text reaches the box's MaxLength, for example
    ''' after the tenth character of a respondent ID if that box allows ten.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInstName.TextChanged, txtInstAddress.TextChanged,  _
                     txtInstCity.TextChanged, txtInstState.TextChanged, _
                     txtContactName.TextChanged, txtEmail.TextChanged, txtRID.TextChanged, txtYear.TextChanged
        FormChanged = True
        If classDESApp.blnAutoTab Then
            If sender.Text.Length = sender.MaxLength Then Me.GetNextControl(sender, True).Focus()
        End If
    End Sub
    ''' <summary>
    ''' Masked boxes always hold their literal characters, so completion is judged by MaskCompleted
    ''' rather than by text length.
    ''' </summary>
    Private Sub txtContactPhoneFax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtContactPhone.TextChanged, txtContactFax.TextChanged
        FormChanged = True
        If classDESApp.blnAutoTab Then
            If DirectCast(sender, MaskedTextBox).MaskCompleted Then
                Me.GetNextControl(sender, True).Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Puts the caret at the start of a masked box when it gains focus, so typing fills the mask
    ''' from its first position.
    ''' </summary>
    Private Sub txtContactPhone_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTaxID.GotFocus, txtContactPhone.GotFocus, txtContactFax.GotFocus
        sender.SelectionStart = 0
        sender.SelectionLength = 0
    End Sub
    Private Sub txtTaxID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTaxID.TextChanged
        FormChanged = True
        ' Skips straight to the institution name once the tax ID mask is complete.
        If classDESApp.blnAutoTab Then If txtTaxID.MaskCompleted Then txtInstName.Focus()
    End Sub
    Private Sub txtInstZipCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInstZipCode.TextChanged
        FormChanged = True
        ' Skips to the contact name once the zip code reaches its maximum length.
        If classDESApp.blnAutoTab Then If txtInstZipCode.TextLength = txtInstZipCode.MaxLength Then txtContactName.Focus()
    End Sub
    Private Sub txt_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRID.Enter, txtInstName.Enter, txtInstAddress.Enter, _
                                                                         txtInstZipCode.Enter, txtInstCity.Enter, txtInstState.Enter, _
                                                                         txtContactName.Enter, txtEmail.Enter, txtYear.Enter

        ' Normally clears any selection and puts the caret at the start. After CheckRID has
        ' rejected the ID, this one entry is let through untouched so the caret stays at the end
        ' of the ID, and the flag is re-armed.
        If validRID Then
            sender.SelectionStart = 0
            sender.SelectionLength = 0
        Else
            validRID = True
        End If
    End Sub
    Private Sub txtYear_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYear.LostFocus
        ' Only a two-character year is widened by prefixing "20", giving the four characters
        ' Save_Click requires; other lengths stay as typed and Save_Click turns away any shorter
        ' than four.
        If txtYear.Text.Length = 2 Then
            txtYear.Text = txtYear.Text.Insert(0, "20")
        End If
    End Sub
    Private Sub txt_MaskInputRejected(ByVal sender As Object, ByVal e As System.Windows.Forms.MaskInputRejectedEventArgs) Handles txtContactFax.MaskInputRejected, txtContactPhone.MaskInputRejected, txtTaxID.MaskInputRejected
        ' Filling masked boxes from code during load or undo can be rejected by the mask; the beep
        ' is kept only for user typing.
        If Not loadingForm Then Beep()
    End Sub
    Private Sub ddlAgencyCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ddlAgencyCode.KeyDown
        ' Backspace or Delete clears both the text and the selection. The text change raises
        ' TextChanged, which marks the form changed.
        Select Case e.KeyValue
            Case Keys.Back, Keys.Delete
                ddlAgencyCode.Text = ""
                ddlAgencyCode.SelectedIndex = -1
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' A digit key selects the item whose Id column, the second field of its row, equals that
    ''' digit, so "2" picks the Federal Reserve entry. Every key is marked handled, so nothing typed
    ''' ever reaches the box's text.
    ''' </summary>
    Private Sub ddlAgencyCode_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ddlAgencyCode.KeyPress
        Select Case e.KeyChar
            Case "0" To "9"
                For Each r In sender.Items
                    If r.row.ItemArray(1) = e.KeyChar Then
                        CType(sender, ComboBox).SelectedItem = r
                    End If
                Next
        End Select
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Copies the controls into a new transmittal with trimmed text; TS is not touched. Overridable
    ''' so a derived form can gather extra fields.
    ''' </summary>
    Protected Overridable Function GatherTSFormFields() As classTransmittal
        Dim tempTS As classTransmittal = New classTransmittal

        ' Takes only the first character of the agency text, so "2 - Federal Reserve System"
        ' yields "2". PadRight(1) keeps Substring from failing on an empty box, and that case
        ' yields " ", which is then stored as "-1".
        tempTS.agencyCode = ddlAgencyCode.Text.PadRight(1).Substring(0, 1)
        If tempTS.agencyCode = " " Then tempTS.agencyCode = "-1"
        tempTS.city = txtInstCity.Text.Trim
        tempTS.contactEmail = txtEmail.Text.Trim
        tempTS.contactFax = txtContactFax.Text.Trim
        tempTS.contactName = txtContactName.Text.Trim
        tempTS.contactPhone = txtContactPhone.Text.Trim
        tempTS.institutionName = txtInstName.Text.Trim
        tempTS.RID = txtRID.Text.Trim
        tempTS.state = txtInstState.Text.Trim
        tempTS.streetAddress = txtInstAddress.Text.Trim
        tempTS.taxID = txtTaxID.Text.Trim
        tempTS.year = txtYear.Text.Trim
        tempTS.zipCode = txtInstZipCode.Text.Trim

        Return tempTS
    End Function

    ''' <summary>
    ''' A modified form needs one confirmation before anything else happens. In Add mode a second
    ''' prompt follows; if the user agrees and TS is not Incomplete, the submission's data file,
    ''' named from RID, agency code and year, is deleted before the form closes. Delete and Update
    ''' modes just close.
    ''' </summary>
    Protected Overrides Sub Close_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.Close_Click(sender, e)

        If FormChanged Then
            If MessageBox.Show("The current record has been modified, but not saved. Closing" & _
                       " the Transmittal screen will cause any unsaved changes to be" & _
                       " lost. " & Environment.NewLine & "Are you sure you want to close the Transmittal" & _
                       " screen?", "W A R N I N G", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
        End If
        Select Case classDESApp.mode
            Case classDESApp.UserMode.Add
                dlResult = MessageBox.Show("Exiting now will cancel the submission add.  Are you sure that is what" & Environment.NewLine & _
                                           "you want to do?", "W A R N I N G", _
                                           MessageBoxButtons.YesNo)
                If dlResult = Windows.Forms.DialogResult.Yes Then
                    If TS.status <> classTransmittal.TSStatus.Incomplete Then
                        IO.File.Delete("data/" & TS.RID & "-" & TS.agencyCode & "-" & TS.year & ".sdf")
                    End If
                    Me.Close()
                End If
            Case classDESApp.UserMode.Delete
                Me.Close()
            Case classDESApp.UserMode.Update
                Me.Close()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Save order: CheckRID, a four-character year, then Edit_Click to build tempTS. The save goes
    ''' ahead only if there are no validity, syntax or local edits; quality edits alone do not block
    ''' it. Update mode asks before key fields change. A final confirmation then creates or updates
    ''' the record and closes the form. Each abort path that reaches a user decision sets
    ''' saveAborted.
    ''' </summary>
    Protected Overrides Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.Save_Click(sender, e)
        saveAborted = False     '=====> HAS VALUE: True = save was aborted; False = save was completed

        If FormChanged Then
            If Not CheckRID() Then   '=====> added to also check for the PadLeft condition
                saveAborted = True
                Exit Sub
            End If

            If txtYear.Text.Length < 4 Then
                MessageBox.Show("Please enter a valid activity year.", "W A R N I N G", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                saveAborted = True
                Exit Sub
            End If

            ' Edit_Click fills tempTS and editComplete. When its sender is not the edit toolbar
            ' button or menu item, it shows no closing message box of its own.
            Edit_Click(sender, e)
            If editComplete Then
                If (tempTS.validityEdits.Length = 0 And tempTS.syntaxEdits.Length = 0 And tempTS.localEdits.Length = 0) Then
                    ' TS takes the edited copy here, before any prompt, so a No answer below has
                    ' to put the old transmittal back.
                    TS = tempTS

                    If classDESApp.mode = classDESApp.UserMode.Update Then
                        Dim oldTS As classTransmittal = classDESApp.submission.Transmittal
                        ' A change to respondent ID, agency code or year renames the whole
                        ' submission, so the user must confirm. A year change also sets every loan
                        ' to incomplete so they are edited again for the new year.
                        If oldTS.year <> TS.year Or oldTS.RID <> TS.RID Or oldTS.agencyCode <> TS.agencyCode Then
                            If MessageBox.Show("You have changed a key field (Respondent ID, Agency Code, or Activity" & Environment.NewLine & _
                                                "Year). This will change the Transmittal Sheet AND all loans associated" & Environment.NewLine & _
                                                "with " & oldTS.RID & "-" & oldTS.agencyCode & "-" & oldTS.year & ".  Those records will now be associated with submission " & Environment.NewLine & _
                                                tempTS.RID & "-" & tempTS.agencyCode & "-" & tempTS.year & "." & Environment.NewLine & Environment.NewLine & _
                                                "If you have changed the Activity Year, it will be necessary to perform a" & Environment.NewLine & _
                                                "batch edit prior to exporting to the Federal Reserve Board." & Environment.NewLine & _
                                                "Are you sure you want to save this Transmittal Sheet?", "W A R N I N G", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                TS = oldTS
                                saveAborted = True
                                Exit Sub
                            End If

                            If oldTS.year <> TS.year Then
                                classDESApp.submission.SetAllLoansToIncomplete()
                            End If
                        End If
                    End If

                    If MessageBox.Show("PLEASE VERIFY YOUR RESPONDENT MAILING ADDRESS AND CONTACT INFORMATION..." & Environment.NewLine & Environment.NewLine & _
                                       "...the Respondent name, city and state provided is the information that will display on the institution's public disclosure statement." & Environment.NewLine & Environment.NewLine & _
                                       "...your Edit Report, IRS Report and all correspondence will be e-mailed using the contact information supplied." & Environment.NewLine & Environment.NewLine & _
                                       "...the contact person may receive a phone call or e-mail to answer reporting questions." & Environment.NewLine & Environment.NewLine & _
                                       "...all contact information must be correct to ensure proper notification of reporting deadlines." & Environment.NewLine & Environment.NewLine & _
                                       "Would you like to save this record?", "W A R N I N G", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                        Dim msg As String
                        If classDESApp.mode = classDESApp.UserMode.Add Then
                            msg = "been created"
                        Else
                            msg = "successfully saved"
                        End If

                        ' Add mode creates the submission file first and then adds the transmittal
                        ' row. A failed file create with status not Incomplete exits with no
                        ' message; otherwise the user is told a submission with the same key may
                        ' already exist.
                        If classDESApp.mode = classDESApp.UserMode.Add Then       'add new record
                            If classDESApp.mode = classDESApp.UserMode.Add Then
                                If Not classSubmission.CreateSubmissionFile(TS) Then
                                    If TS.status <> classTransmittal.TSStatus.Incomplete Then
                                        Exit Sub    'ERROR saving submission to the MDF --> return
                                    Else
                                        MessageBox.Show("This Transmittal Sheet cannot be saved. The submission file could not be created. A submission for " & TS.RID & "-" & TS.agencyCode & "-" & TS.year & " may already exist.", "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                End If
                            End If
                            If classDESApp.submission.AddTransmittal(TS) Then
                                FormSaved = True
                                classDESApp.subChanged = True
                            Else
                                MessageBox.Show("This Transmittal Sheet cannot be saved due to a database error.", "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        ElseIf classDESApp.mode = classDESApp.UserMode.Update Then       'update record
                            ' A failed update is reported as either a duplicate key or a database
                            ' error, and FormSaved is cleared.
                            If classDESApp.submission.UpdateTransmittal(TS) Then
                                FormSaved = True
                                classDESApp.subChanged = True
                            Else
                                FormSaved = False
                                MessageBox.Show("This Transmittal Sheet cannot be saved, either a duplicate submission already exists or a database error has occurred.", "W A R N I N G", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If
                        ' The submission name has the form RID-agency-year, for example
                        ' 0000012345-2-<year>.
                        Dim subName As String = TS.RID & "-" & TS.agencyCode & "-" & TS.year
                        MessageBox.Show("The " & subName & " submission has " & msg & ".  You" & Environment.NewLine & "will be taken to the Front Page where you may work with this" & Environment.NewLine & "submission.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        lblStatus.Text = "Complete"
                        'added Close() for visual cues
                        Me.Close()
                    Else
                        saveAborted = True
                    End If
                Else
                    ' Reached when validity, syntax or local edits remain on tempTS.
                    lblStatus.Text = "Errors"
                    saveAborted = True
                    MessageBox.Show("This Transmittal Sheet is incomplete or contains errors.  The Transmittal" & Environment.NewLine & "Sheet must be complete and error-free before it can be stored.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Else
            saveAborted = True
            MessageBox.Show("There has been no change to the current Transmittal.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Always rebuilds tempTS from the controls and re-runs the submission's edit check on it. A
    ''' complete sheet opens the edit dialog only when it has quality edits; an incomplete or
    ''' failing sheet always opens it. The summary message appears only when the call comes from the
    ''' edit toolbar button or menu item, so Save_Click's call stays quiet apart from the dialog.
    ''' </summary>
    Protected Overrides Sub Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.Edit_Click(sender, e)

        tempTS = GatherTSFormFields()

        editComplete = True

        ' EditTS returning False means the check itself failed, not that the sheet has errors;
        ' editComplete is cleared so Save_Click stops.
        If Not classDESApp.submission.EditTS(tempTS) Then
            MessageBox.Show("Edit check encountered a problem.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            editComplete = False
            Exit Sub       'problem with the edit check
        End If

        If tempTS.status = classTransmittal.TSStatus.Complete Then
            If tempTS.qualityEdits <> "" Then
                edits.TS = tempTS
                edits.ShowDialog()
            End If

            If sender.Name = "tbsiEdit" Or sender.Name = "miEditCmd" Then
                MessageBox.Show("This Transmittal Sheet is complete and error-free.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            edits.TS = tempTS
            edits.ShowDialog()
            If sender.Name = "tbsiEdit" Or sender.Name = "miEditCmd" Then
                MessageBox.Show("This Transmittal Sheet is incomplete or contains errors.  The Transmittal" & _
                                Environment.NewLine & "Sheet must be complete and error-free before you can export the" & _
                                Environment.NewLine & "submission to the Federal Reserve Board.", "M E S S A G E", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears every field in Add mode, or reloads them from TS in other modes. loadingForm silences
    ''' mask-rejection beeps while the values go in, and FormChanged is cleared last because each
    ''' assignment raises TextChanged, which sets it again.
    ''' </summary>
    Protected Overrides Sub Undo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.Undo_Click(sender, e)
        If Not FormChanged Then
            MessageBox.Show("There has been no change to the current Transmittal Sheet.", "M E S S A G E", _
                   MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        loadingForm = True
        If classDESApp.mode = classDESApp.UserMode.Add Then
            txtRID.ResetText()
            ddlAgencyCode.ResetText()
            txtTaxID.ResetText()
            txtYear.ResetText()
            txtInstName.ResetText()
            txtInstAddress.ResetText()
            txtInstCity.ResetText()
            txtInstState.ResetText()
            txtInstZipCode.ResetText()
            txtContactName.ResetText()
            txtContactPhone.ResetText()
            txtContactFax.ResetText()
            txtEmail.ResetText()
        Else
            ' Setting -1 first forces a real change even when the stored code is already selected.
            ' If the code matches no Id, the raw code is shown as text instead.
            ddlAgencyCode.SelectedValue = -1
            ddlAgencyCode.SelectedValue = TS.agencyCode
            If ddlAgencyCode.SelectedIndex = -1 Then
                ddlAgencyCode.Text = TS.agencyCode
            End If

            txtInstCity.Text = TS.city
            txtEmail.Text = TS.contactEmail
            txtContactFax.Text = TS.contactFax
            txtContactName.Text = TS.contactName
            txtContactPhone.Text = TS.contactPhone
            txtInstName.Text = TS.institutionName
            txtRID.Text = TS.RID
            txtInstState.Text = TS.state
            txtInstAddress.Text = TS.streetAddress
            txtTaxID.Text = TS.taxID
            txtYear.Text = TS.year
            txtInstZipCode.Text = TS.zipCode
        End If

        txtRID.Focus()
        FormChanged = False
        loadingForm = False
    End Sub
    ''' <summary>
    ''' Hides record navigation, delete, find and sort commands, since the screen edits a single
    ''' transmittal. It fills the agency list and, in Update mode, loads the submission's
    ''' transmittal into TS and the fields. loadingForm is set for the whole load, and FormChanged
    ''' is cleared at the end so filling the fields does not count as a user change.
    ''' </summary>
    Protected Overridable Sub frmTransmittal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loadingForm = True
        miDelete.Visible = False
        miPrevious.Visible = False
        miNext.Visible = False
        miFind.Visible = False
        miSort.Visible = False
        ToolStripSeparator2.Visible = False
        ToolStripSeparator3.Visible = False

        tbsiDelete.Visible = False
        tbsiFind.Visible = False
        tbsiNext.Visible = False
        tbsiPrev.Visible = False
        tbsiSort.Visible = False
        del_prev_separator.Visible = False      '=====> added here for VER 7 Mod: new toolbar on the common form (frmLTBase.Designer.vb)
        miScreenHelp.Text = "Transmittal Screen Help"

        TS = New classTransmittal

        'ADD CONTENTS OF AGENCY CODE TO BE DISPLAYED
        ' Fill a datatable with datacolumn and datarow objects
        Dim dt As New DataTable
        ' Display is the text shown in the list and Id is the one-character agency code that
        ' SelectedValue and ddlAgencyCode_KeyPress match against.
        dt.Columns.Add(New DataColumn("Display", GetType(String)))
        dt.Columns.Add(New DataColumn("Id", GetType(String)))

        ' Add rows to the datatable
        dt.Rows.Add(dt.NewRow)  '=====> added line
        dt.Rows.Add(dt.NewRow)
        dt.Rows.Add(dt.NewRow)
        dt.Rows.Add(dt.NewRow)

        dt.Rows(0)(0) = ""         '=====> added line
        dt.Rows(0)(1) = "0"
        dt.Rows(1)(0) = "1 - The Office of the Comptroller of the Currency"
        dt.Rows(1)(1) = "1"
        dt.Rows(2)(0) = "2 - Federal Reserve System"
        dt.Rows(2)(1) = "2"
        dt.Rows(3)(0) = "3 - Federal Deposit Insurance Corporation"
        dt.Rows(3)(1) = "3"
        ' Removing the blank first row leaves exactly three agency entries, with Ids "1", "2" and
        ' "3".
        dt.Rows.RemoveAt(0)
        Me.ddlAgencyCode.DataSource = dt
        Me.ddlAgencyCode.DisplayMember = "Display"
        Me.ddlAgencyCode.ValueMember = "Id"

        If classDESApp.mode = classDESApp.UserMode.Update Then
            TS = classDESApp.submission.Transmittal
            ddlAgencyCode.SelectedValue = -1
            ' Same selection pattern as Undo_Click: reset, select by code, and fall back to
            ' showing the raw code when no Id matches.
            ddlAgencyCode.SelectedValue = TS.agencyCode
            If ddlAgencyCode.SelectedIndex = -1 Then
                ddlAgencyCode.Text = TS.agencyCode
            End If

            txtInstCity.Text = TS.city
            txtEmail.Text = TS.contactEmail
            txtContactFax.Text = TS.contactFax
            txtContactName.Text = TS.contactName
            txtContactPhone.Text = TS.contactPhone
            txtInstName.Text = TS.institutionName
            txtRID.Text = TS.RID
            txtInstState.Text = TS.state
            txtInstAddress.Text = TS.streetAddress
            txtTaxID.Text = TS.taxID
            txtYear.Text = TS.year
            txtInstZipCode.Text = TS.zipCode

        End If

        If classDESApp.mode = classDESApp.UserMode.Add Then
            lblStatus.Text = "New"
        Else
            ' Outside Add mode the label shows the stored transmittal's status name, such as
            ' Complete, Incomplete or Exported.
            lblStatus.Text = classDESApp.submission.Transmittal.status.ToString()
        End If

        ' If already exported, set Activity year as not changeable and notify user:
        If classDESApp.mode <> classDESApp.UserMode.Add Then
            ' Once a submission has been exported, its activity year is locked and a warning label
            ' is shown; key changes in Save_Click can then touch only the respondent ID and agency
            ' code.
            If classDESApp.submission.Transmittal.status = classTransmittal.TSStatus.Exported Then
                MessageBox.Show("This submission has been previously exported.  Therefore the Activity" & Environment.NewLine & _
                                "Year cannot be changed." & Environment.NewLine & Environment.NewLine & _
                                "If you are attempting to create a submission for a new activity year, you" & Environment.NewLine & _
                                "must create a new submisison.  See the help text on New" & Environment.NewLine & _
                                "Submission/Adding a Transmittal Sheet for more information.", "M E S S A G E", _
                       MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtYear.Enabled = False
                lblActYearWarn.Visible = True
            End If
        End If

        FormChanged = False

        txtRID.Focus()
        loadingForm = False
    End Sub
    ''' <summary>
    ''' Focus calls made during Load can have no effect before the form is visible, so the
    ''' respondent ID box is selected again once the form is shown.
    ''' </summary>
    Private Sub frmTransmittal_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        txtRID.Select()
    End Sub

End Class
