''' <summary>
''' Lists saved submission data files and lets the user open, import, create or delete one. Each
''' time the form is shown, the list is rebuilt from classDESApp.GetSubmissionList with reserved
''' entries removed, and any loaded submission is unloaded. Selecting an item enables Open and
''' Delete and shows the institution read from data/&lt;name&gt;.sdf. Delete asks for two
''' confirmations before erasing that file. Open, Import and New only close the form here, and
''' derived forms can override them.
''' </summary>
Public Class frmSubmissionManager

    Protected Overridable Sub btnOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnOpen.Click
        Me.Close()
    End Sub

    Protected Overridable Sub btnImport_Click(sender As System.Object, e As System.EventArgs) Handles btnImport.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Close does not end this handler, so classDESApp.mode is still set to Add after the form
    ''' closes.
    ''' </summary>
    Protected Overridable Sub btnNew_Click(sender As System.Object, e As System.EventArgs) Handles btnNew.Click
        Me.Close()
        classDESApp.mode = classDESApp.UserMode.Add
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' The path is built from the selected name relative to the working directory, so "Bank1"
        ' maps to data/Bank1.sdf.
        If MessageBox.Show("Deleting this submission will permanently erase all loan data for " + lbSubmissions.SelectedItem + ". " + Environment.NewLine + "Click OK to delete this submission or Cancel to go back to the submission manager window.", "W A R N I N G", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
            If MessageBox.Show("Are you sure that you want to DELETE submission " + lbSubmissions.SelectedItem + "?", "W A R N I N G", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Try
                    System.IO.File.Delete("data/" + lbSubmissions.SelectedItem + ".sdf")
                    ' The item stays in the list if File.Delete throws, because that skips this
                    ' line.
                    lbSubmissions.Items.Remove(lbSubmissions.SelectedItem)
                Catch ex As Exception
                    MessageBox.Show("Submission " + lbSubmissions.SelectedItem + " could not be deleted because it is being used by another process" & Environment.NewLine & "or is open by another user.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    classSubmission.LogError("Error in delete submission from Submission Manager - " & ex.Message)
                End Try
                ' Both buttons are disabled whether or not the delete worked, until the next
                ' selection enables them again.
                btnDelete.Enabled = False
                btnOpen.Enabled = False
            End If
        End If
    End Sub

    Protected Overridable Sub frmSubmissionManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' The list is built on Shown rather than Load, so it is refreshed each time the form is
    ''' displayed.
    ''' </summary>
    Protected Overridable Sub frmSubmissionManager_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'Load SDF file list
        Dim submissionList As List(Of String) = classDESApp.GetSubmissionList()
        lbSubmissions.Items.Clear()
        For Each item In submissionList
            lbSubmissions.Items.Add(item)
        Next
        ' These names are not submissions and are dropped from the list. Remove does nothing if a
        ' name is absent.
        lbSubmissions.Items.Remove("template")
        lbSubmissions.Items.Remove("CENSUS")
        lbSubmissions.Items.Remove("SecuritiesTable")

        btnOpen.Enabled = False
        btnDelete.Enabled = False
        lblSelectedInstName.Text = ""


        ' The current submission is unloaded so that none stays open while the manager is on
        ' screen.
        If Not classDESApp.submission Is Nothing Then
            classDESApp.submission.UnloadSubmission()
        End If
    End Sub

    Private Sub lbSubmissions_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lbSubmissions.DoubleClick
        If lbSubmissions.SelectedItem IsNot Nothing Then
            ' A double-click goes through the Open handler, so any override of it also applies
            ' here.
            btnOpen_Click(sender, e)
        End If
    End Sub

    Private Sub lbSubmissions_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lbSubmissions.SelectedIndexChanged
        If lbSubmissions.SelectedItem IsNot Nothing Then
            btnOpen.Enabled = True
            btnDelete.Enabled = True
            Dim source As String = "data/" + lbSubmissions.SelectedItem + ".sdf"
            lblSelectedInstName.Text = classSubmission.GetInstitutionFromFile(source)
        Else
            lblSelectedInstName.Text = ""
        End If
    End Sub

    Protected Overridable Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
        ' Exit also closes the owning form, so this needs the manager to have been shown with an
        ' owner.
        Me.Owner.Close()
    End Sub

    Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

    End Sub
    Protected Overridable Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click

    End Sub
End Class
