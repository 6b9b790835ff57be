''' <summary>
''' Base batch-edit dialog whose handlers are all overridable. Only Cancel does anything here, while
''' Load, Print, Help and Begin stay empty unless overridden.
''' </summary>
Public Class frmBatchEdit
    Protected Overridable Sub frmBatchEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Protected Overridable Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting DialogResult closes a modally shown form and returns Cancel to its caller.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Protected Overridable Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

    End Sub

    Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

    End Sub

    Protected Overridable Sub btnBegin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBegin.Click

    End Sub


End Class
