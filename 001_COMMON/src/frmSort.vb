' Event Routines
''' <summary>
''' Base sort dialog. Its button handlers are empty overridables, and derived forms supply the
''' behavior.
''' </summary>
Public Class frmSort

    Protected Overridable Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Stub routine, needs to be overridden.
    End Sub

    Protected Overridable Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnCancel.Click
        ' Stub routine, needs to be overridden.
    End Sub

    Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Stub routine, needs to be overridden.
    End Sub
End Class
