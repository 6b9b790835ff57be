''' <summary>
''' Handles the export dialog's buttons and startup. Once the form is shown, focus moves to btnBegin
''' so the keyboard acts on it first. Cancel returns DialogResult.Cancel to any ShowDialog caller
''' before closing. Help is Overridable so subclasses can supply behaviour.
''' </summary>
Public Class frmExport

    Private Sub frmExport_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.btnBegin.Focus()
    End Sub

    Private Sub frmExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

    End Sub
End Class
