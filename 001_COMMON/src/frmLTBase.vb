''' <summary>
''' Base form for child screens shown inside an MDI parent. On load it fills the parent, disables
''' the parent's main menu strip and shows the current mode from classDESApp.mode in lblMode. It
''' then hides that menu when shown, re-enables it while closing and shows it again once closed.
''' Each menu and toolbar click handler is an empty overridable hook for derived forms to fill in.
''' </summary>
Public Class frmLTBase

#Region "Private Variables"

#Region "Field Attributes"

    ''' <summary>
    ''' Of these flags, only FormChanged is read in this class, by FormClosing, to decide whether to
    ''' warn before the MDI parent closes.
    ''' </summary>
    Protected Friend FormChanged As Boolean = False
    Protected Friend FormSaved As Boolean = False
    Protected Friend FormComplete As Boolean = False

#End Region

#End Region ' Private Variables

#Region "Form Properties"

    Protected Overridable Sub frmLTBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped in the designer so the design surface is not docked and no parent menu is
        ' touched.
        If Not Me.DesignMode Then
            Me.Dock = DockStyle.Fill

            'Disable MDI Parent Menu Strip.
            If Me.MdiParent IsNot Nothing Then
                ' The parent menu is disabled here, hidden in Shown, re-enabled in FormClosing and
                ' shown again in FormClosed, so these four steps must stay paired for the menu to
                ' come back after the child closes.
                Me.MdiParent.MainMenuStrip.Enabled = False
            End If

            ' Set the Mode.
            Select Case classDESApp.mode
                Case classDESApp.UserMode.Add
                    Me.lblMode.Text = "Add"

                Case classDESApp.UserMode.Update
                    Me.lblMode.Text = "Update"

                Case classDESApp.UserMode.Delete
                    Me.lblMode.Text = "Delete"

                ' Any mode other than the three listed shows "Error" rather than raising an
                ' exception.
                Case Else
                    Me.lblMode.Text = "Error"
            End Select
        End If

    End Sub


    Private Sub frmLTBase_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Me.MdiParent IsNot Nothing Then
            Me.MdiParent.MainMenuStrip.Hide()
        End If
    End Sub

    Protected Overridable Sub frmLTBase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.MdiParent IsNot Nothing Then
            Me.MdiParent.MainMenuStrip.Enabled = True
        End If

        ' The prompt appears only when the MDI parent itself is closing. For example, if
        ' FormChanged is True, CloseReason is MdiFormClosing and the user picks No, e.Cancel is
        ' set. A user closing just this form gets no prompt here.
        If Me.FormChanged = True And e.CloseReason = CloseReason.MdiFormClosing Then
            If System.Windows.Forms.MessageBox.Show("Exiting the program will lose any unsaved changes. Are you sure you want to exit the program?", "W A R N I N G", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                ' In Windows Forms, cancelling a child during MdiFormClosing also stops the parent
                ' from closing.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub frmLTBase_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.MdiParent IsNot Nothing Then
            Me.MdiParent.MainMenuStrip.Show()
        End If
    End Sub

#End Region

#Region "Menu Strip"

#Region "File"


    ''' <summary>
    ''' The base body is empty, and Handles wires both the menu item and the toolbar button to it.
    ''' An override inherits this wiring, so an override that adds its own Handles for the same
    ''' controls would run twice.
    ''' </summary>
    Protected Overridable Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClose.Click, tbsiClose.Click

    End Sub

    Protected Overridable Sub miPrinterSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrinterSetup.Click

    End Sub

    Protected Overridable Sub Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSave.Click, tbsiSave.Click

    End Sub
#End Region

#Region "Edit"

    Protected Overridable Sub Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEditCmd.Click, tbsiEdit.Click

    End Sub

    Protected Overridable Sub Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFind.Click, tbsiFind.Click

    End Sub

    Protected Overridable Sub Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUndoChanges.Click, tbsiUndo.Click

    End Sub

    Protected Overridable Sub Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miNext.Click, tbsiNext.Click

    End Sub

    Protected Overridable Sub Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrevious.Click, tbsiPrev.Click

    End Sub

    Protected Overridable Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDelete.Click, tbsiDelete.Click

    End Sub

    Protected Overridable Sub Sort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSort.Click, tbsiSort.Click

    End Sub

#End Region

#Region "Print"

    Protected Overridable Sub Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrint.Click, tbsiPrint.Click

    End Sub

#End Region

#Region " Help "

    ''' <summary>
    ''' Only the toolbar help button is wired here; the help menu items each have their own hook
    ''' below.
    ''' </summary>
    Protected Overridable Sub tbsiHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbsiHelp.Click

    End Sub

    Protected Overridable Sub miContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miContents.Click

    End Sub

    Protected Overridable Sub miHowToUse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHowToUse.Click

    End Sub

    Protected Overridable Sub miScreenHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miScreenHelp.Click

    End Sub

    Protected Overridable Sub miAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAbout.Click

    End Sub

#End Region

#End Region

End Class
