''' <summary>
''' Closes with OK only after a child dialog succeeds, so the caller can tell a change from a
''' cancel.
''' </summary>
Public Class frmAdvancedOptions

    Private Sub btnGenDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenDB.Click
        With New frmGenDB
            .StartPosition = FormStartPosition.CenterParent

            'Prevent the form from exiting if the user clicks cancel from the GenDB form.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            .Dispose()

        End With
    End Sub

    Private Sub btnLoadDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadDB.Click
        With New frmLoadDB
            .StartPosition = FormStartPosition.CenterParent

            'Prevent the form from exiting if the user clicks cancel from the LoadDB form.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            .Dispose()

        End With
    End Sub

    ''' <summary>
    ''' Leaves DialogResult unset, so a modal caller sees Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
