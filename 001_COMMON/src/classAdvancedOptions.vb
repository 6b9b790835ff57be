Imports System.IO

''' <summary>
''' The work behind frmGenDB and frmLoadDB: copying a submission database out to a folder of the user's choosing, and
''' loading a database or a backup of one into the data folder.
''' </summary>
Public Class classAdvancedOptions

    ''' <summary>
    ''' Copies the submission database sourceFile to targetFile, replacing a file of that name.
    ''' </summary>
    Public Shared Function GenerateDB(ByVal sourceFile As String, ByVal targetFile As String) As Boolean
        Try
            File.Copy(sourceFile, targetFile, True)
        Catch ex As Exception
            classSubmission.LogError("GenerateDB failed. - " & ex.Message)
            MessageBox.Show("The submission database could not be copied to " & targetFile & ".", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Loads a submission database (.sdf) into the data folder under its own name, or restores a backup (.abk, .mbk)
    ''' to the submission named by its first 17 characters. A submission of the same name is replaced.
    ''' </summary>
    Public Shared Function LoadDB(ByVal selectFile As String) As Boolean
        Dim result As Boolean = True

        If Path.GetExtension(selectFile).ToUpper = ".SDF" Then
            Try
                File.Copy(selectFile, "data/" & Path.GetFileName(selectFile), True)
            Catch ex As Exception
                classSubmission.LogError("LoadDB failed. - " & ex.Message)
                result = False
            End Try
        Else
            result = classSubmission.RestoreBackupFile(selectFile)
        End If

        If Not result Then
            MessageBox.Show("The file " & selectFile & " could not be loaded.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return result
    End Function

End Class
