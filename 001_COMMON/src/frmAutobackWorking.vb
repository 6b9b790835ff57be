''' <summary>
''' Runs classSubmission.CreateBackupFile for selectFile on a background thread and reports the
''' outcome. When the auto-backup setting is "WP", Load first asks for confirmation. Shown starts
''' the worker, and DoWork stores the BackupReturn in a field. RunWorkerCompleted then reads that
''' field on the UI thread, shows any error and closes the form.
''' </summary>
Public Class frmAutobackWorking
    Public selectFile As String
    Private result As BackupReturn

    Private Sub frmAutobackWorking_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frmAutobackWorking_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If classDESApp.strAutoBack = "WP" Then
            ' This local shadows the form's result field and holds only the dialog answer.
            Dim result As MsgBoxResult = MsgBox("Auto backup is ready to backup the current submission." & _
                            Environment.NewLine & _
                            "Click OK to perform the backup.  Click Cancel to end the backup.", MsgBoxStyle.OkCancel, "W A R N I N G")
            If result <> vbOK Then
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmAutobackWorking_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The outcome is kept in the form field rather than in e.Result, so RunWorkerCompleted
        ' reads it from there.
        result = classSubmission.CreateBackupFile(selectFile, False)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Select Case result
            Case BackupReturn.BadPath
                MessageBox.Show("The backup location " & classDESApp.strAutobackDir & Environment.NewLine & _
                                " does not exist.  Unable to backup submission.", _
                                "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case BackupReturn.SomeError
                MessageBox.Show("Error during backup. Unable to backup submission.", _
                                "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case BackupReturn.Success
                '' do nothing

        End Select

        ' Closes on every outcome, including success, which shows no message.
        Me.Close()
    End Sub
End Class
