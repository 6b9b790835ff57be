Imports System.Data.SqlServerCe
Public Class classExport

    ''' <summary>
    ''' Return whether the database contains records that are neither complete nor exported
    ''' </summary>
    ''' <param name="sFileName">The name of the database file</param>
    ''' <param name="sTableName">The name of the database table to check</param>
    ''' <returns>-1 indicates an error occurred, 0 = no such records, 1 = such records exist</returns>
    ''' <remarks></remarks>
    Public Shared Function errorsExist(ByVal sFileName As String, ByVal sTableName As String) As Integer
        Dim Errors = 0
        Dim result As Integer = 0
        ' Max Database Size is in megabytes; 4000 lifts the SQL Server Compact default limit so
        ' large files open.
        Dim cn As New SqlCeConnection("Data Source=" & sFileName & ";Max Database Size = 4000;")
        Dim cmd As SqlCeCommand

        Try
            cn.Open()
            cmd = cn.CreateCommand
            ' Statuses are stored as integer text. Complete is 2 and TSStatus.Exported is 4, so
            ' this becomes STATUS <> '2' AND STATUS <> '4'.
            cmd.CommandText = "SELECT COUNT (*) FROM " & sTableName & "  WHERE STATUS <> '" & CInt(classLoan.LoanStatus.Complete).ToString.Trim & "' AND STATUS <> '" & CInt(classTransmittal.TSStatus.Exported).ToString.Trim & "'"
            Errors = cmd.ExecuteScalar
        Catch ex As Exception
            classSubmission.LogError("ErrorsExist - " + ex.Message)
            MessageBox.Show("A database error has occurred." & System.Environment.NewLine & "Please contact Technical Support for assistance." & System.Environment.NewLine + System.Environment.NewLine + "Export will now Terminate.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The Finally block still closes the connection after this return.
            Return -1
        Finally
            cn.Close()
        End Try

        If Errors > 0 Then
            result = 1
        End If

        Return result
    End Function

    Public Shared Function dirExists(ByVal sFilePath As String) As Boolean
        ' Only a path containing a backslash is checked; a bare file name or a path with only
        ' forward slashes returns False.
        If Not sFilePath.Contains("\") Then
            Return False
        End If

        Dim fi As New System.IO.FileInfo(sFilePath)
        Dim di As New System.IO.DirectoryInfo(fi.Directory.ToString)

        Return di.Exists
    End Function

    Public Shared Function setRecsAsEx(ByVal sFileName As String, ByVal sTableName As String)
        Dim cn As New SqlCeConnection("Data Source=" & sFileName & ";Max Database Size = 4000;")
        Dim cmd As SqlCeCommand

        Try
            cn.Open()
            cmd = cn.CreateCommand
            ' No WHERE clause: every row in the table is set to '4' (Exported), whatever its
            ' previous status.
            cmd.CommandText = "UPDATE " & sTableName & "  SET STATUS = '" & CInt(classLoan.LoanStatus.Exported).ToString.Trim & "'"
            cmd.ExecuteNonQuery()

            'change status of submission to reflect that it has been exported
            Dim ts As classTransmittal = classDESApp.submission.Transmittal
            ts.status = classTransmittal.TSStatus.Exported
            classDESApp.submission.UpdateTransmittal(ts)

        Catch ex As Exception
            classSubmission.LogError("ErrorsExist - " + ex.Message)
            MessageBox.Show("A database error has occurred." & System.Environment.NewLine & "Please contact Technical Support for assistance." & System.Environment.NewLine + System.Environment.NewLine + "Export will now Terminate.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        Finally
            cn.Close()
        End Try

        ' Returns Nothing on success and -1 on failure; error details surface in the log and the
        ' message box.
        Return Nothing
    End Function
End Class
