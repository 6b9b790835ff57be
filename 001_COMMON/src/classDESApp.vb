Imports System.IO

''' <summary>
''' Shared application state used across forms; the single submission field means only one
''' submission is active at a time.
''' </summary>
Public Class classDESApp
    ' Whether the app is in Add, Update or Delete Mode
    Public Enum UserMode
        Add
        Update
        Delete
    End Enum

    Public Shared mode As UserMode
    ''' <summary>
    ''' Return a list of current submissions found in the data directory
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSubmissionList() As List(Of String)
        Dim result As List(Of String) = New List(Of String)
        Try
            ' Relative path, resolved against the current working directory: the "data" folder where
            ' classSubmission keeps the files. The template.sdf kept there also matches, so "template"
            ' is returned too.
            Dim files As String() = Directory.GetFiles("data", "*.sdf")

            For Each f As String In files
                Dim s As String = Path.GetFileNameWithoutExtension(f)
                result.Add(Path.GetFileNameWithoutExtension(f))
            Next
        Catch ex As Exception
            ' On failure the error is logged and whatever names were gathered so far are returned.
            classSubmission.LogError("GetSubmissionList failed. - " & ex.Message)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Returns a list of all manually or automatically backed up files in the in the backup directory.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBackupFileList() As List(Of String)
        Dim result As List(Of String) = New List(Of String)
        Try
            ' Lists the relative "Autoback" folder, not strAutobackDir. Any error is logged and
            ' an empty or partial list is returned.
            Dim files As String() = Directory.GetFiles("Autoback")

            For Each f As String In files
                result.Add(Path.GetFileName(f))
            Next
        Catch ex As Exception
            classSubmission.LogError("GetBackupFileList failed. - " & ex.Message)
        End Try

        Return result

    End Function
    Public Shared submission As classSubmission
    Public Shared subChanged As Boolean = False
    ''' <summary>
    ''' These fields are read from My.Settings once, when the class is first used. Later settings
    ''' changes are not seen unless the fields are assigned again.
    ''' </summary>
    Public Shared blnEditBeforeSave As Boolean = My.Settings.editBeforeSave
    Public Shared blnSaveIncomplete As Boolean = My.Settings.saveIncomplete
    Public Shared blnWarnBeforeSave As Boolean = My.Settings.warnBeforeSave
    Public Shared blnDispLocNames As Boolean = My.Settings.dispLocNames
    Public Shared blnAutoTab As Boolean = My.Settings.autoTab
    Public Shared blnBranch As Boolean = My.Settings.isBranch
    Public Shared strBranchPrefix As String = My.Settings.branchPrefix
    Public Shared strAutoBack As String = My.Settings.autoBack
    Public Shared strBackFreq As String = My.Settings.backFreq
    Public Shared intBackRet As Integer = My.Settings.backRet
    Public Shared ReadOnly validYears As String = "2022"

    ' Application Directories
    Public Shared strImExDir As String = My.Settings.ImExDir
    Public Shared strEncSubDir As String = My.Settings.SubmissionDir
    Public Shared strAutobackDir As String = My.Settings.AutoBackDir
End Class
