''' <summary>
''' The caller's opening screen: Open loads the chosen submission, New starts an empty one, Advanced opens the
''' advanced options and lists the submissions again afterwards.
''' </summary>
Public Class ExampleSubmissionManager
    Inherits frmSubmissionManager

    Public Property OpenTransmittal As Boolean
    Public Property ExitProgram As Boolean

    Protected Overrides Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs)
        classDESApp.submission = New ExampleSubmission()
        classDESApp.submission.Load(CStr(lbSubmissions.SelectedItem))
        classDESApp.mode = classDESApp.UserMode.Update
        OpenTransmittal = True
        MyBase.btnOpen_Click(sender, e)
    End Sub

    Protected Overrides Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        classDESApp.submission = New ExampleSubmission()
        OpenTransmittal = True
        MyBase.btnNew_Click(sender, e)
    End Sub

    ''' <summary>The base also closes the owner from inside this modal dialog, which under Mono leaves the program's
    ''' message loop running with no window; the owner closes itself once the dialog has returned instead.</summary>
    Protected Overrides Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs)
        ExitProgram = True
        Me.Close()
    End Sub

    Protected Overrides Sub btnAdvanced_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using f As New frmAdvancedOptions
            f.ShowDialog(Me)
        End Using
        frmSubmissionManager_Shown(Me, e)
    End Sub
End Class

''' <summary>The caller's cover sheet: its edit messages open in ExampleEditError.</summary>
Public Class ExampleTransmittal
    Inherits frmTransmittal

    Public Sub New()
        edits = New ExampleEditError()
    End Sub
End Class

''' <summary>Lists the edit messages of the transmittal, one "code message" a line, in the grid.</summary>
Public Class ExampleEditError
    Inherits frmEditError

    Protected Overrides Sub frmEditError_Load(ByVal sender As Object, ByVal e As EventArgs)
        dgvErrorMessage.Rows.Clear()
        For Each edit As String In (TS.syntaxEdits & TS.validityEdits & TS.qualityEdits & TS.localEdits).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            dgvErrorMessage.Rows.Add(edit.Substring(0, edit.IndexOf(" ")), edit.Substring(edit.IndexOf(" ") + 1))
        Next
    End Sub
End Class

''' <summary>
''' The caller's side of the web-service upload: it writes the blocks that Export hands it to outbox/ under the
''' export file's name. Export refuses any program but its maker's before it calls these.
''' </summary>
Public Class ExampleWebServiceExport
    Inherits classWebServiceExport

    Private Function Result(ByVal message As String) As ExportResult
        Return New ExportResult With {.success = True, .message = message, .code = "0"}
    End Function

    Protected Overrides Function GetInstData() As ExportResult
        filename = "outbox/" & classDESApp.submission.ExportFilename
        Return Result("Institution " & classDESApp.submission.Transmittal.RID)
    End Function

    Protected Overrides Function Open() As ExportResult
        IO.Directory.CreateDirectory("outbox")
        IO.File.WriteAllBytes(filename, New Byte() {})
        Return Result("Opened " & filename)
    End Function

    Protected Overrides Function SendBlock() As ExportResult
        Using f As New IO.FileStream(filename, IO.FileMode.Append)
            f.Write(buffer, 0, buffer.Length)
        End Using
        Return Result("Block sent")
    End Function

    Protected Overrides Function Close() As ExportResult
        SendBlock()
        Return Result("Uploaded " & filename)
    End Function

    Protected Overrides Function Cancel() As ExportResult
        IO.File.Delete(filename)
        Return New ExportResult With {.success = False, .message = "Cancelled", .code = "1"}
    End Function
End Class
