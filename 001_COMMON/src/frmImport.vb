''' <summary>
''' Moves keyboard focus to the begin button once the form is displayed; derived forms can override
''' the empty help-click handler.
''' </summary>
Public Class frmImport
	Private Sub frmImport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		btnBegin.Focus()

	End Sub

	Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

	End Sub
End Class
