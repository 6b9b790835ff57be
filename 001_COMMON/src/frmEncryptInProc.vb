' Encrypts a file on a background worker while a progress bar advances, then reports the outcome.
' Callers set the path, DES text and type through write-only properties before the form loads.
' Load names the output file, sizes the bar from file length over chunk size and starts the
' worker. DoWork passes the worker to classEncryptor.Encrypt so progress can be reported back, and
' each report advances the bar one step. On completion the form shows an error, or passes the new
' file name and DES text to the completion dialog, and then closes.
Imports System.IO
Imports System.ComponentModel

Public Class frmEncryptInProc
    Inherits System.Windows.Forms.Form

    Private frmComp As New frmEncryptionComplete
    ''' <summary>
    ''' A value of 1 skips the completion dialog after a successful encryption.
    ''' </summary>
    Private iExType As Integer = 0
    Private sFilePath As String = ""
    Private sMarker As String = "x"
    Friend sNewFileName As String = ""
    Private _DES As String

    Public WriteOnly Property SetsFilePath() As String
        Set(ByVal value As String)
            sFilePath = value
        End Set
    End Property

    Public WriteOnly Property DES() As String
        Set(ByVal value As String)
            _DES = value
        End Set
    End Property

    Public WriteOnly Property SetiExType() As Integer
        Set(ByVal value As Integer)
            iExType = value
        End Set
    End Property

    Private Sub frmEncryptInProc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no path set, nothing runs and the form stays open.
        If sFilePath.Length <> 0 Then
            pbStatus.Value = 0

            ' Replaces the last extension, so C:\data\file.txt becomes C:\data\file.enc.
            sNewFileName = sFilePath.Substring(0, sFilePath.LastIndexOf(".")) & ".enc"

            Try
                Dim fstr As New FileStream(sFilePath, FileMode.Open, FileAccess.Read)
                Dim fstrr As New StreamReader(fstr)
                Dim flength As Integer = CInt(fstr.Length)
                fstr.Close()

                ' The / operator gives a Double and CInt rounds it to the nearest integer, with
                ' halves going to the even number. A length of 2.5 chunks therefore gives a
                ' maximum of 2.
                pbStatus.Maximum = CInt(flength / classEncryptor.ChunkSize)
                pbStatus.Enabled = True
            Catch ex As Exception

            End Try

            bw1.RunWorkerAsync()
        End If
    End Sub

    Private Sub bw1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw1.RunWorkerCompleted
        ' When iExType is 1 or the encryption fails the completion dialog is skipped. This form closes either way.
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf Not CBool(e.Result) Then
            MessageBox.Show("There was an error encrypting the file.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf iExType <> 1 Then
            frmComp.setsNewFileName = sNewFileName
            frmComp.DES = _DES
            frmComp.ShowDialog()
        End If

        Me.Close()
    End Sub

    Private Sub bw1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw1.DoWork
        Dim worker As BackgroundWorker

        worker = CType(sender, BackgroundWorker)

        ' Stores the Boolean that RunWorkerCompleted reads back with CBool.
        e.Result = classEncryptor.Encrypt(sFilePath, sNewFileName, worker)
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bw1.ProgressChanged
        ' The reported percentage is ignored. Each report moves the bar by its Step, which matches
        ' a Maximum counted in chunks.
        pbStatus.PerformStep()
    End Sub
End Class
