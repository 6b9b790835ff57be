''' <summary>
''' Lets the user pick a database or backup file and passes its path to classAdvancedOptions.LoadDB,
''' closing with OK only when that call returns True. Browse stores the picked path in sFilename and
''' enables Begin. Until Browse succeeds, sFilename holds its empty starting value.
''' </summary>
Public Class frmLoadDB

    Private sFilename As String = ""

    Private Sub frmLoadDB_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnBegin_Click(sender As System.Object, e As System.EventArgs) Handles btnBegin.Click
        ' On a False result no DialogResult is set, so the form stays open and the user can browse
        ' again or cancel.
        If classAdvancedOptions.LoadDB(sFilename) = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim FileDialog As New OpenFileDialog
        With FileDialog
            .Title = "Select DES Database or Backup File"
            .AddExtension = False
            .Filter = "DES Database (*.SDF;*.ABK;*.MBK)|*.SDF;*.ABK;*.MBK|All files (*.*)|*.*"
            .ValidateNames = True
            .CheckFileExists = True
            .RestoreDirectory = True
            .InitialDirectory = classDESApp.strImExDir
        End With
        ' Any result other than Cancel counts as a pick; cancelling keeps the earlier path and
        ' label.
        If FileDialog.ShowDialog() <> DialogResult.Cancel Then
            lblSelectedLocation.Text = FileDialog.FileName
            sFilename = FileDialog.FileName
            btnBegin.Enabled = True
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
