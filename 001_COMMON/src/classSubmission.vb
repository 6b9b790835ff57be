Imports System.Data.SqlServerCe
Imports System.IO

''' <summary>
''' Base for a loaded submission. The transmittal in _Transmittal determines the database file name,
''' so it must be set before any file operation.
''' </summary>
Public MustInherit Class classSubmission

    Public Enum enumLoanSortOrder
        EntryOrder
        ActionTakenOrder
        LoanNumberOrder
    End Enum

    Protected _Transmittal As classTransmittal

    ' Configurable loan sort order.
    Public sortOrder As enumLoanSortOrder

    ''' <summary>
    ''' Loads the submission identified by filename into memory and begins
    ''' a connectiong between the database file contents and memory
    ''' </summary>
    ''' <param name="rid_agency_year"></param>
    ''' <remarks></remarks>
    Public MustOverride Sub Load(ByVal rid_agency_year As String)

    ''' <summary>
    ''' Create a new SDF submission file from the template.
    ''' </summary>
    ''' <param name="TS">Transmittal record used to determine name of SDF file</param>
    ''' <returns>Success or Failure</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSubmissionFile(ByRef TS As classTransmittal) As Boolean
        ' For RID 0123456789, agency 9 and year 2022 this gives data/0123456789-9-2022.sdf.
        Dim filename As String = "data/" & TS.RID & "-" & TS.agencyCode & "-" & TS.year & ".sdf"
        Dim statussave As classTransmittal.TSStatus = TS.status
        ' Add is set only around the copy and restored on success; if the copy fails, the caller's
        ' TS is left at Add.
        TS.status = classTransmittal.TSStatus.Add
        Try
            ' File.Copy does not overwrite, so an existing submission with the same key makes this
            ' fail.
            File.Copy("data/template.sdf", filename)
        Catch ex As Exception
            LogError("CreateSubmissionFile failed. - " & ex.Message)
            Return False
        End Try
        TS.status = statussave
        Return True
    End Function

    ''' <summary>
    ''' Clean up any memory being used by the selected submission file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnloadSubmission()
        ' After this, Filename and the other name properties throw until a transmittal is loaded
        ' again.
        _Transmittal = Nothing
    End Sub

    ''' <summary>
    ''' Rename the submission file based on the information contained in the transmittal variable. Once the file has been renamed
    ''' update the database with the transmittal record information passed in.
    ''' </summary>
    ''' <param name="TS"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RenameSubmission(ByVal TS As classTransmittal) As Boolean
        Dim filename As String = "data/" + TS.RID + "-" & TS.agencyCode & "-" & TS.year & ".sdf"
        ' Captured before _Transmittal changes, because Filename is derived from the current
        ' transmittal.
        Dim oldFilename As String = CStr(Me.Filename)
        ' Transmittal returns a copy, so this snapshot is not affected by later changes.
        Dim ts_save As Object = Me.Transmittal

        ' Cannot use an existing filename when renaming an SDF file
        If File.Exists(filename) Then
            Return False
        Else
            Try
                ' Copy first and delete last, so the old file stays until the new one exists and
                ' holds the updated transmittal.
                File.Copy(oldFilename, filename)

                ' Save the new transmittal data to the database
                _Transmittal = TS
                ' Filename now follows the new transmittal, so this save writes into the copy and
                ' leaves the original untouched.
                If Not SaveTransmittalToDB() Then
                    Throw New Exception("SaveTransmittalToDB failed.")
                End If

                If File.Exists(filename) Then
                    File.Delete(oldFilename)
                End If
            Catch ex As Exception
                ' Upon failure delete any partially created file with the new filename. Undo the changes to the transmittal variable so we
                ' end up where we started.
                File.Delete(filename)
                _Transmittal = ts_save
                Return False
            End Try
        End If

        Return True
    End Function

    Protected MustOverride Function SaveTransmittalToDB() As Boolean
    ''' <summary>
    ''' The base version returns False without doing anything; GetStatuses does the same.
    ''' </summary>
    Public Overridable Function BatchEdit(Optional ByRef bw As System.ComponentModel.BackgroundWorker = Nothing) As Boolean
    End Function
    ''' <summary>
    ''' Return status information about the submission
    ''' </summary>
    ''' <param name="numTSQedits"></param>
    ''' <param name="numTSSEdits"></param>
    ''' <param name="numTSVEdits"></param>
    ''' <param name="numLars"></param>
    ''' <param name="numLarsWithVEdits"></param>
    ''' <param name="numLarSEdits"></param>
    ''' <param name="numLarQEdits"></param>
    ''' <param name="numLarVEdits"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStatuses(ByRef numTSQedits As Integer, ByRef numTSSEdits As Integer, ByRef numTSVEdits As Integer, _
                                            ByRef numLars As Integer, ByRef numLarsWithVEdits As Integer, ByRef numLarSEdits As Integer, _
                                            ByRef numLarQEdits As Integer, ByRef numLarVEdits As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Edit the submission's transmittal information with the updated data
    ''' </summary>
    ''' <param name="TS">The updated transmittal information</param>
    ''' <returns>True or False indicating whether the Transmittal information was okay.</returns>
    ''' <remarks></remarks>
    Public Overridable Function EditTS(ByVal TS As classTransmittal) As Boolean
        ' Sets the status on the caller's object, since TS is a reference.
        TS.status = classTransmittal.TSStatus.Incomplete
        Return True
    End Function

    Public Shared Sub LogError(ByVal msg As String)
        Dim errorFilename = "error.log"
        Try
            ' The log path is relative to the working directory. If writing fails, the message is
            ' shown in a dialog instead.
            File.AppendAllText(errorFilename, Date.Now.ToString("MM/dd/yyyy HH:mm:ss") & " " & msg & Environment.NewLine)
        Catch ex As Exception
            MessageBox.Show("There was an error writing to the error log:     " & msg & Environment.NewLine & ex.ToString(), "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    '''Return the name of the submission file being actively used
    ''' </summary>
    ''' <returns>Active submission filename</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Filename()
        Get
            ' For RID 0123456789, agency 9 and year 2022 this is data/0123456789-9-2022.sdf. The
            ' backup code takes the first 17 characters of such a name as the submission key.
            Return "data/" & Transmittal.RID + "-" & Transmittal.agencyCode & "-" & Transmittal.year & ".sdf"
        End Get
    End Property
    Public ReadOnly Property CensusFilename()
        Get
            ' Uses the last two digits of a four-digit year: 2022 gives census/census22.sdf. A
            ' year shorter than four characters throws.
            Return "census/census" & Transmittal.year.Substring(2, 2) & ".sdf"
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the file to be output. 
    ''' </summary>
    ''' <returns> the Active Submission datafilename in the proper format.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ExportFilename()
        Get
            ' Uses underscores, unlike the hyphens in Filename: 0123456789_9_2022.DAT.
            Return Transmittal.RID & "_" & Transmittal.agencyCode & "_" & Transmittal.year & ".DAT"
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the file to be output. 
    ''' </summary>
    ''' <returns> the Active Submission datafilename in the proper format.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ExportEncFilename()
        Get
            Return Transmittal.RID & "_" & Transmittal.agencyCode & "_" & Transmittal.year & ".ENC"
        End Get
    End Property

    ''' <summary>
    ''' Returns the institution name of the submission database
    ''' </summary>
    ''' <param name="filename">A currently opened submission filename</param>
    ''' <returns>Returns the institution name from the currently opened submission database</returns>
    ''' <remarks></remarks>
    Public Shared Function GetInstitutionFromFile(ByVal filename As String) As String
        Dim cn As SqlCeConnection = Nothing
        Dim result As String = ""

        Try
            ' Any failure is swallowed and the empty string is returned.
            cn = New SqlCeConnection("Data Source=" & filename & ";Max Database Size = 4000;")
            cn.Open()

            Dim cmd = cn.CreateCommand
            cmd.CommandText = "select respname from transmittal"

            result = cmd.ExecuteScalar
        Catch ex As Exception

        Finally
            cn.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Copy the current submission database file to the autoback directory and rename
    ''' with an incremented version number
    ''' </summary>
    ''' <param name="selectFile">The filename of the current open submission file</param>
    ''' <param name="manualBackup">Whether this is a manually created file (.mbk) or an automatically created one (.abk)</param>
    ''' <returns>Returns back the success or failure of the backup process</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateBackupFile(ByVal selectFile As String, ByVal manualBackup As Boolean) As BackupReturn

        ' Paths are built by appending to strAutobackDir, so it must end with a directory
        ' separator.
        If Not Directory.Exists(classDESApp.strAutobackDir) Then
            Return BackupReturn.BadPath
        End If

        Dim mySourceFile = "data/" & selectFile & ".sdf"
        Dim iCount As Integer = 0
        Dim myDestFile As String

        Try
            ' The pattern matches both .abk and .mbk files, so manual and automatic backups share
            ' one number sequence.
            Dim files As String() = Directory.GetFiles(classDESApp.strAutobackDir, selectFile & "*")

            For Each f As String In files
                Dim myFileInfo As FileInfo = New FileInfo(f)

                ' Position 18 skips the 17-character key and its hyphen; 22 also drops the
                ' 4-character extension. For 0123456789-9-2022-12.abk (24 characters) this reads
                ' "12".
                If CInt(myFileInfo.Name.Substring(18, myFileInfo.Name.Length - 22)) > iCount Then
                    iCount = myFileInfo.Name.Substring(18, myFileInfo.Name.Length - 22)
                End If
            Next
        Catch ex As Exception

        End Try

        ' A name that does not parse stops the scan; numbering continues from the highest number
        ' seen before it.
        iCount += 1
        If manualBackup Then
            myDestFile = classDESApp.strAutobackDir & selectFile & "-" & iCount.ToString & ".mbk"
        Else
            myDestFile = classDESApp.strAutobackDir & selectFile & "-" & iCount.ToString & ".abk"
        End If

        Try
            ' File.Copy does not overwrite; if the computed name already exists, this returns
            ' SomeError.
            File.Copy(mySourceFile, myDestFile)

            'if convenience backups are disabled delete previous backup if exists
            If classDESApp.strBackFreq = "ONCE" Then
                LeaveOneBackupFilePerDay(selectFile)
            End If

            ' Only .abk files are counted, so manual backups never count toward the retention
            ' limit or get removed by it.
            If GetNumAutoBacks(selectFile) > classDESApp.intBackRet Then
                AdjustForRetentionSettings(selectFile)
            End If

        Catch ex As Exception
            LogError("Create Backup File Failed. " & ex.Message)
            Return BackupReturn.SomeError
        End Try

        Return BackupReturn.Success

    End Function

    Public Shared Function RestoreBackupFile(ByVal selectFile As String) As Boolean
        Dim ff As New FileInfo(selectFile)
        ' The first 17 characters of the backup name give the submission key.
        Dim sFile As String = "data/" & ff.Name.Substring(0, 17) & ".sdf"

        Try
            ' The backup is copied beside the live file first, so the live file is removed only
            ' once the copy exists; File.Move does not overwrite an existing target.
            File.Copy(selectFile, sFile & ".tmp", True)
            File.Delete(sFile)
            File.Move(sFile & ".tmp", sFile)
        Catch ex As Exception
            LogError("Restore of backup file failed. " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Among today's .abk backups of this submission, keeps the newest and deletes the rest.
    ''' Earlier days and .mbk files are left alone.
    ''' </summary>
    Private Shared Sub LeaveOneBackupFilePerDay(ByVal selectFile As String)
        Dim dtmFile As DateTime
        Dim dtmComp As DateTime
        Dim strDelFile As String
        Dim strFileName As String
        Dim dtmToday As String

        strDelFile = ""
        ' Dates are compared as short-date strings in the current culture.
        dtmToday = DateTime.Today.ToShortDateString
        dtmComp = DateTime.Now.AddDays(-1)

        Dim files As String() = Directory.GetFiles(classDESApp.strAutobackDir)

        strFileName = ""

        For Each backupFile As String In files
            Dim myFileInfo As FileInfo = New FileInfo(backupFile)

            ' The name must be a 10-digit or 2-7 digit key, a one-digit code, a four-digit year
            ' and a backup number, ending in .abk.
            If System.Text.RegularExpressions.Regex.IsMatch(myFileInfo.Name, "^(\d{10}|(\d{2}\-\d{7}))\-\d{1}\-\d{4}\-(\d)+\.abk$") Then
                'validate file is a backup of db selected
                strFileName = myFileInfo.Name.Substring(0, 17)

                'Get file's creation date
                dtmFile = CDate(myFileInfo.CreationTime)

                'Determine if file matches this submission
                If selectFile = strFileName Then
                    'determine if candidate for deletion
                    ' The file is from today
                    ' The file is more recent
                    If dtmToday = dtmFile.Date.ToShortDateString Then
                        If dtmFile > dtmComp Then
                            dtmComp = dtmFile
                            strDelFile = backupFile
                        End If
                    End If
                End If
            End If
        Next

        For Each backupFile As String In files
            Dim myFileInfo As FileInfo = New FileInfo(backupFile)

            If System.Text.RegularExpressions.Regex.IsMatch(myFileInfo.Name, "^(\d{10}|(\d{2}\-\d{7}))\-\d{1}\-\d{4}\-(\d)+\.abk$") Then
                'validate file is a backup of db selected
                strFileName = myFileInfo.Name.Substring(0, 17)

                'Get file's creation date
                dtmFile = CDate(myFileInfo.CreationTime)

                'Determine if file matches this db
                If selectFile = strFileName Then
                    'determine if candidate for deletion
                    If dtmToday = dtmFile.Date.ToShortDateString Then
                        If backupFile <> strDelFile Then
                            'Delete old bak file
                            Try
                                File.Delete(backupFile)
                            Catch ex As Exception
                                LogError("LeaveOneBackupFilePerDay failed. - " & ex.Message)
                                ' Rethrown, so CreateBackupFile reports SomeError even though the
                                ' new backup was already copied.
                                Throw
                            End Try

                        End If
                    End If
                End If
            End If
        Next backupFile

    End Sub

    Private Shared Sub AdjustForRetentionSettings(ByVal selectFile As String)
        Dim oldestFiledate As DateTime = DateTime.Now
        Dim oldestFilename As String = ""
        Dim today As String = DateTime.Today
        Dim comparedateFile As DateTime
        Dim dbName As String = ""

        ' The end value is computed once. With 7 backups and backRet 5 this runs twice, each pass
        ' rescanning and deleting the oldest remaining file by creation time.
        For j = 1 To (GetNumAutoBacks(selectFile) - classDESApp.intBackRet)
            Dim files As String() = Directory.GetFiles(classDESApp.strAutobackDir)
            ' Reset each pass so the next-oldest file is found after the previous one was deleted.
            oldestFiledate = DateTime.Now

            For Each backupFile As String In files
                Dim myFileInfo As FileInfo = New FileInfo(backupFile)

                If System.Text.RegularExpressions.Regex.IsMatch(myFileInfo.Name, "^(\d{10}|(\d{2}\-\d{7}))\-\d{1}\-\d{4}\-(\d)+\.abk$") Then
                    'validate file is a backup of db selected
                    dbName = myFileInfo.Name.Substring(0, 17)

                    If selectFile = dbName Then
                        'Get file's creation date
                        comparedateFile = CDate(myFileInfo.CreationTime)

                        If comparedateFile < oldestFiledate Then
                            oldestFilename = backupFile
                            oldestFiledate = comparedateFile
                        End If
                    End If
                End If
            Next

            'Delete OLDEST Backup File
            Try
                File.Delete(oldestFilename)
            Catch ex As Exception
                LogError("RemoveOldestBackup failed. - " & ex.Message)
                Throw
            End Try
        Next
    End Sub

    Private Shared Function GetNumAutoBacks(ByVal selectFile As String) As Integer
        Dim files As String() = Directory.GetFiles(classDESApp.strAutobackDir)
        Dim NumBak As Integer = 0
        For Each backupFile As String In files
            Dim myFileInfo As FileInfo = New FileInfo(backupFile)

            If System.Text.RegularExpressions.Regex.IsMatch(myFileInfo.Name, "^(\d{10}|(\d{2}\-\d{7}))\-\d{1}\-\d{4}\-(\d)+\.abk$") Then   'validate file is a backup of db selected

                ' Only the first 17 characters are compared, matching the name layout of Filename.
                If myFileInfo.Name.Substring(0, 17) = selectFile Then
                    NumBak += 1
                End If
            End If
        Next
        Return NumBak
    End Function

    ''' <summary>
    ''' Add a new transmittal to the database
    ''' </summary>
    ''' <returns>True upon success or false otherwise</returns>
    ''' <remarks></remarks>
    Public Function AddTransmittal(ByVal TS As classTransmittal) As Boolean
        ' SaveTransmittalToDB takes no argument, so the transmittal must be in place before the
        ' call.
        _Transmittal = TS
        If Not SaveTransmittalToDB() Then
            ' On failure the previous transmittal is not restored; _Transmittal is left empty.
            _Transmittal = Nothing
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Update the TransmittalSheet table into the database.
    ''' </summary>
    ''' <param name="TS">The transmittal data to be saved</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateTransmittal(ByVal TS As classTransmittal) As Boolean
        ' With no transmittal loaded, nothing is saved and True is returned.
        If _Transmittal IsNot Nothing Then

            'If RIDYear or AgencyCode changed we have to rename the file or the user can never re-open it.
            If _Transmittal.agencyCode <> TS.agencyCode Or _Transmittal.RID <> TS.RID Or _Transmittal.year <> TS.year Then
                ' The rename path saves TS itself, so the save below is skipped.
                Return RenameSubmission(TS)
            End If

            Dim TS_Save As Object = Me._Transmittal

            Try
                _Transmittal = TS
                If Not SaveTransmittalToDB() Then
                    _Transmittal = TS_Save
                    Return False
                End If
            Catch ex As Exception
                _Transmittal = TS_Save
                Return False
            End Try
        End If

        Return True
    End Function


    ''' <summary>
    ''' This returns the selected submission's Transmittal data. 
    ''' </summary>
    ''' <returns>classTransmittal variable with selected data</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Transmittal As classTransmittal
        Get
            ' Callers get a copy, so editing it changes nothing until it is passed to
            ' UpdateTransmittal.
            Return If(_Transmittal Is Nothing, Nothing, _Transmittal.Clone())
        End Get
    End Property

#Region "Loan Record Maintenance"
    ''' <summary>
    ''' Add a new LAR record to the database
    ''' </summary>
    ''' <param name="loan">Information entered by the user</param>
    ''' <returns>True or False indicating whether Add was successful</returns>
    ''' <remarks></remarks>
    Public MustOverride Function AddLoan(ByRef loan As classLoan) As Boolean

    ''' <summary>
    ''' Update an existing LAR record
    ''' </summary>
    ''' <param name="loanNumber">The Loan number being modified</param>
    ''' <param name="loan">The edited information</param>
    ''' <returns>True or False indicating whether the updated record contains errors</returns>
    ''' <remarks></remarks>
    Public MustOverride Function UpdateLoan(ByVal loanNumber As String, ByRef loan As classLoan) As Boolean

    ''' <summary>
    ''' Delete an existing loan record
    ''' </summary>
    ''' <param name="loanNumber">The loan number of the record to delete</param>
    '''<param name="loanType">The type of the record to delete</param>
    ''' <returns>True or False determining whether the delete was successful</returns>
    ''' <remarks></remarks>
    Public MustOverride Function DeleteLoan(ByVal loanNumber As String, Optional ByVal loanType As String = "") As Boolean

    ''' <summary>
    ''' Return a list of all loan numbers in the current submission
    ''' </summary>
    ''' <returns>List of strings containing each loan number</returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetLoanNumberList(Optional ByVal loanType As String = "") As List(Of String)

    ''' <summary>
    ''' Return the information associated with the loan number passed in
    ''' </summary>
    ''' <param name="loanNumber">The loan number being looked up</param>
    ''' <param name="loanType">The loan type being looked up</param>
    ''' <returns>Object containing the Loan information</returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetLoan(ByVal loanNumber As String, Optional ByVal loanType As String = "") As classLoan

    ''' <summary>
    ''' Returns a list of all loans tagged as incomplete
    ''' </summary>
    ''' <returns>String list of loan numbers</returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetIncompleteLoanList(Optional ByVal loanType As String = "") As List(Of String)
    Public MustOverride Function LoanEdit(ByRef loan As classLoan) As Boolean
    Public MustOverride Function GetEdits() As classLoan
    Public MustOverride Function CheckLoanNumber(ByVal loanNumber As String, Optional ByVal loanType As String = "", Optional ByVal loanRecNum As String = "") As Boolean
    Public MustOverride Function GetLastLoanEntered(Optional ByVal loanType As String = "") As classLoan
    Public MustOverride Function SetAllLoansToIncomplete() As Boolean
#End Region

#Region "Commercial/Multifamily Dwelling Loans"
    ''' <summary>
    ''' Takes a filled in name value pair object and puts it into the database and also 
    ''' performs the edits.
    ''' </summary>
    ''' <param name="loan">Loan as name value pairs object</param>
    ''' <returns>True if success else false</returns>
    ''' <remarks></remarks>
    Public Overridable Function NewCommDevLoan(ByRef loan As classLoan) As Boolean
    End Function

    ''' <summary>
    ''' When called returns a name value pair object with information matching the type
    ''' input parameter
    ''' </summary>
    ''' <param name="type">Type of loan record to return</param>
    ''' <returns>NameValuePairs in a classLoan object</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCommDevLoan(ByRef type As String) As classLoan
        Return New Object
    End Function

    ''' <summary>
    ''' When called will update the appropriate Commercial/Multifamily loan record in the DB 
    ''' with information from the name value pair object input parameter.
    ''' </summary>
    ''' <param name="loan">NameValuePair object to write to DB</param>
    ''' <returns>True on success false on error</returns>
    ''' <remarks></remarks>
    Public Overridable Function UpdateCommDevLoan(ByRef loan As classLoan) As Boolean
    End Function

    ''' <summary>
    ''' When called stores name value pairs into the database and also produces quality edits on
    ''' the data.
    ''' </summary>
    ''' <param name="loanType">Type of Loan to retreive info on</param>
    ''' <returns>True</returns>
    ''' <remarks></remarks>
    Public Overridable Function DeleteCommDevLoan(ByVal loanType As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' When called returns the edits associated with a Commercial/Multifamily dwelling loan
    ''' </summary>
    ''' <returns>string containing edits</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCommDevLoanEdits() As classLoan
        Return New Object
    End Function
#End Region

End Class
