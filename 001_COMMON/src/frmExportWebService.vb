''' <summary>
''' Form whose Begin and Help handlers do nothing unless a derived form overrides them; Cancel
''' closes the form.
''' </summary>
Public Class frmExportWebService

#Region "Main Form Buttons"

    ''' <summary>
    ''' The base Handles clause already dispatches to an override, so adding Handles btnBegin.Click
    ''' again in a derived form runs it twice.
    ''' </summary>
    Protected Overridable Sub btnBegin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBegin.Click

    End Sub

    Protected Overridable Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

    End Sub
#End Region


End Class
