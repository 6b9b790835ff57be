' Lets the user pick a submission and a destination folder, then passes the submission's database
' path under data and a same-named target path in that folder to classAdvancedOptions.GenerateDB,
' closing with OK only when it returns True.
Imports System.Data.SqlServerCe

Public Class frmGenDB

    Dim sLocation As String = ""
    Dim sSourceSubmission As String = ""
    Dim sTargetSubmission As String = ""

    Private Sub frmGenDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '   Load all submission names into combo box...
        Dim aList As List(Of String) = classDESApp.GetSubmissionList()

        For Each s As String In aList
            cboSubmissions.Items.Add(s)
        Next s

        'Remove 'Template'...
        cboSubmissions.Items.Remove("template")

        If cboSubmissions.Items.Count > 0 Then
            cboSubmissions.SelectedIndex = 0
        End If
    End Sub

    Private Sub btnSelectSaveLoc_Click(sender As Object, e As EventArgs) Handles btnSelectSaveLoc.Click
        If folderBrowser.ShowDialog() = DialogResult.OK Then
            sLocation = folderBrowser.SelectedPath
            lblSelectedLocation.Text = sLocation
            ' Begin stays disabled until a folder is chosen and a submission exists, so
            ' btnBegin_Click can rely on sLocation and SelectedItem both being set.
            If cboSubmissions.Items.Count >= 1 Then btnBegin.Enabled = True
        End If
    End Sub

    Private Sub btnBegin_Click(sender As Object, e As EventArgs) Handles btnBegin.Click
        ' For example, submission "alpha" with folder C:\Out gives source data/alpha.sdf, relative
        ' to the working directory, and target C:\Out\alpha.sdf.
        sSourceSubmission = "data/" & cboSubmissions.SelectedItem.ToString & ".sdf"
        sTargetSubmission = sLocation & "\" & cboSubmissions.SelectedItem.ToString & ".sdf"

        ' Setting DialogResult closes a modal form; on False the form stays open for another
        ' attempt.
        If classAdvancedOptions.GenerateDB(sSourceSubmission, sTargetSubmission) Then Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
