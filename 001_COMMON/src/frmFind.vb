''' <summary>
''' A loan-finder dialog whose navigation and help buttons route to overridable handlers that do
''' nothing here, so a derived form supplies their behaviour. On load it adjusts captions and layout
''' from shared application settings, and closing through OK or otherwise disposes the form.
''' </summary>
Public Class frmFind
    ''' <summary>
    ''' Being Overridable, a derived form can replace this while the Handles wiring stays here.
    ''' </summary>
    Protected Overridable Sub FrontPage_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnFrontPage.Click
    End Sub

    Protected Overridable Sub Find_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnFind.Click
    End Sub

    Protected Overridable Sub FirstLoan_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnFirstLoan.Click
    End Sub

    Protected Overridable Sub LastLoan_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnLastLoan.Click
    End Sub

    Protected Overridable Sub NextIncompleteLoan_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnNextLoan.Click
    End Sub

    Protected Overridable Sub PrevIncompleteLoan_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnPrevLoan.Click
    End Sub

    Protected Overridable Sub Help_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnHelp.Click
    End Sub

    Private Sub frmFind_FormClosed( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed

        ' Runs on every close path, so the form is disposed once it has closed.
        Me.Dispose()
    End Sub

    Private Sub frmFind_Load( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Me.Load

        ' Only the captions change in Delete mode; the same handlers still run.
        If classDESApp.mode = classDESApp.UserMode.Delete Then
            Me.btnNextLoan.Text = "&Next Loan Record"
            Me.btnPrevLoan.Text = "&Previous Loan Record"
        End If

        If classDESApp.blnBranch Then
            Me.txtBranchPrefix.Visible = True
            ' Matching the form colour makes the prefix box read like a label.
            Me.txtBranchPrefix.BackColor = Me.BackColor
            Me.txtBranchPrefix.Text = classDESApp.strBranchPrefix
            Me.txtLoanNumber.MaxLength = 21
            ' Places the loan number box 2 pixels right of the prefix, so both appear as one
            ' value.
            Me.txtLoanNumber.Left = Me.txtBranchPrefix.Right + 2
        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' Closing raises FormClosed, which then disposes the form.
        Me.Close()

    End Sub
End Class
