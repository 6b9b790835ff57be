Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports DataEntryExample

''' <summary>
''' 001: each test runs in a fresh folder holding the shipped data/template.sdf and census/census22.sdf, as the
''' program runs in its own folder.
''' </summary>
<TestFixture, NonParallelizable>
Public Class CommonTests
    ''' <summary>
    ''' Each test gets its own temporary folder, which NewFolder also makes the process's current
    ''' directory, so the relative "data/..." and "census/..." paths used below resolve inside it.
    ''' </summary>
    Private folder As String

    <SetUp>
    Public Sub NewFolder()
        Dim bin As String = TestContext.CurrentContext.TestDirectory
        ' The "N" format gives the Guid's 32 hex digits without dashes, so no two tests share a
        ' folder. Because Environment.CurrentDirectory is process-wide, the fixture is
        ' NonParallelizable.
        folder = Path.Combine(Path.GetTempPath(), "vbtests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "data"))
        Directory.CreateDirectory(Path.Combine(folder, "census"))
        ' The databases are copied fresh from the test binaries folder each time, so rows inserted
        ' by one test never reach another.
        File.Copy(Path.Combine(bin, "data", "template.sdf"), Path.Combine(folder, "data", "template.sdf"))
        File.Copy(Path.Combine(bin, "census", "census22.sdf"), Path.Combine(folder, "census", "census22.sdf"))
        Environment.CurrentDirectory = folder
    End Sub

    ''' <summary>Adds a submission as frmTransmittal's save does: the file from the template, then the transmittal.</summary>
    Private Shared Function NewSubmission(ByVal name As String) As ExampleSubmission
        ' These key fields name the submission file: RID, agency code and year joined by dashes
        ' give data/0123456789-9-2022.sdf, as the rename test confirms.
        Dim ts As New classTransmittal With {.RID = "0123456789", .agencyCode = "9", .year = "2022", .institutionName = name}
        Assert.IsTrue(classSubmission.CreateSubmissionFile(ts))
        ' classDESApp.submission is shared static state that later calls read, for example the
        ' transmittal status that setRecsAsEx changes. It is replaced here so no earlier test's
        ' submission remains.
        classDESApp.submission = New ExampleSubmission()
        Assert.IsTrue(classDESApp.submission.AddTransmittal(ts))
        Return classDESApp.submission
    End Function

    ''' <summary>
    ''' Opens a new connection on each call. The values are bound in order to the ? markers, and the
    ''' empty name plays no part in binding. The function returns the first column of the first row,
    ''' and the connection is closed before it returns.
    ''' </summary>
    Private Shared Function Execute(ByVal file As String, ByVal sql As String, ParamArray values As Object()) As Object
        Dim cn As New SqlCeConnection("Data Source=" & file & ";Max Database Size = 4000;")
        cn.Open()
        Dim cmd As SqlCeCommand = cn.CreateCommand()
        cmd.CommandText = sql
        For Each v As Object In values
            cmd.Parameters.AddWithValue("", v)
        Next
        Execute = cmd.ExecuteScalar()
        cn.Close()
    End Function

    <Test, Apartment(Threading.ApartmentState.STA)>
    Public Sub CensusData_ReadsRowsOfTheSubmissionsCensusYear()
        NewSubmission("First Bank")
        ' The rows go into the copied census22 file, the census file for the submission's year
        ' 2022. State "06" with name "California" is later read back as "06 - California".
        Execute("census/census22.sdf", "INSERT INTO State VALUES (?, ?)", "06", "California")
        Execute("census/census22.sdf", "INSERT INTO StateCountyMSANames VALUES (?, ?, ?, ?, ?)", "06", "001", "Alameda County", "36084", "Oakland, CA")

        Assert.AreEqual({"06 - California"}, New classCensusData().GetAllStates())
        ' GetCountyandMSA joins the county name, MSA code and MSA name with semicolons.
        Assert.AreEqual("Alameda County;36084;Oakland, CA", classCensusData.GetCountyandMSA("06", "001"))

        ' A state of NA filters nothing, so the county list holds the MSA's counties.
        classCensusData.locType = classCensusData.locationType.County
        ' The expected entry is the county code and state code, each followed by two spaces, then
        ' the county name, a comma, two spaces and the state name.
        Using f As New frmProbLocation With {.State = "NA", .MSA = "36084"}
            ' The list is checked only after Show, once the form has filled it. WinForms needs the
            ' STA apartment that this test declares.
            f.Show()
            Assert.AreEqual({"001  06  Alameda County,  California"}, f.lstLocation.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    <Test>
    Public Sub AdvancedOptions_GenerateDBCopiesASubmissionOutAndLoadDBLoadsItBack()
        Dim target As String = Path.Combine(folder, "0123456789-9-2022.sdf")
        NewSubmission("First Bank")

        ' The submission is copied to a path outside the data folder. The original is then
        ' deleted, so the later read can only succeed if LoadDB brings the copy back.
        Assert.IsTrue(classAdvancedOptions.GenerateDB("data/0123456789-9-2022.sdf", target))
        File.Delete("data/0123456789-9-2022.sdf")
        Assert.IsTrue(classAdvancedOptions.LoadDB(target))
        Assert.AreEqual("First Bank", classSubmission.GetInstitutionFromFile("data/0123456789-9-2022.sdf"))
    End Sub

    <Test>
    Public Sub Submission_IsNamedAfterItsTransmittalAndRenamedWhenAKeyFieldChanges()
        Dim submission As ExampleSubmission = NewSubmission("First Bank")
        Assert.AreEqual("data/0123456789-9-2022.sdf", submission.Filename)

        Dim ts As classTransmittal = submission.Transmittal
        ts.agencyCode = "3"
        ' Changing the agency code from 9 to 3 renames the file to 0123456789-3-2022.sdf.
        ' GetSubmissionList gives names without the extension, and that includes the template
        ' file.
        Assert.IsTrue(submission.UpdateTransmittal(ts))
        Assert.AreEqual({"0123456789-3-2022", "template"}, classDESApp.GetSubmissionList().OrderBy(Function(n) n))
        Assert.AreEqual("First Bank", classSubmission.GetInstitutionFromFile("data/0123456789-3-2022.sdf"))
    End Sub

    <Test>
    Public Sub Backups_NeedTheFolderAreNumberedKeptToTheRetentionCountAndRestore()
        NewSubmission("First Bank")
        classDESApp.strAutobackDir = "Autoback/"
        classDESApp.intBackRet = 2
        classDESApp.strBackFreq = "ALWAYS"
        ' When the Autoback folder is missing, CreateBackupFile returns BadPath and does not
        ' create the folder.
        Assert.AreEqual(BackupReturn.BadPath, classSubmission.CreateBackupFile("0123456789-9-2022", False))

        Directory.CreateDirectory("Autoback")
        For i As Integer = 1 To 4
            ' Each backup is of a later edit: a copy keeps the time its source was last written.
            File.SetLastWriteTime("data/0123456789-9-2022.sdf", Date.Now.AddMinutes(i - 10))
            Assert.AreEqual(BackupReturn.Success, classSubmission.CreateBackupFile("0123456789-9-2022", False))
        Next
        ' Four backups were numbered 1 to 4, and with a retention of 2 only the two newest, 3 and
        ' 4, remain.
        Assert.AreEqual({"0123456789-9-2022-3.abk", "0123456789-9-2022-4.abk"}, Directory.GetFiles("Autoback").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))

        ' Restoring a backup number that does not exist returns False and leaves the current data
        ' file in place.
        Assert.IsFalse(classSubmission.RestoreBackupFile("Autoback/0123456789-9-2022-9.abk"))
        Assert.IsTrue(File.Exists("data/0123456789-9-2022.sdf"))
        File.Delete("data/0123456789-9-2022.sdf")
        Assert.IsTrue(classSubmission.RestoreBackupFile("Autoback/0123456789-9-2022-4.abk"))
        Assert.AreEqual("First Bank", classSubmission.GetInstitutionFromFile("data/0123456789-9-2022.sdf"))
    End Sub

    <Test>
    Public Sub Export_CountsTheRecordsNotCompleteAndMarksTheExportedOnes()
        Dim file As String = CStr(NewSubmission("First Bank").Filename)
        ' Two LAR rows are given STATUS "2" and "3". errorsExist returns 1, so only the "3" row
        ' counts as not complete.
        Execute(file, "INSERT INTO LAR (loanNumber, STATUS) VALUES (?, ?), (?, ?)", "L1", "2", "L2", "3")
        Assert.AreEqual(1, classExport.errorsExist(file, "LAR"))

        Execute(file, "UPDATE LAR SET STATUS = ?", "2")
        Assert.AreEqual(0, classExport.errorsExist(file, "LAR"))
        ' setRecsAsEx sets STATUS "4" on both rows and marks the shared submission's transmittal
        ' as Exported.
        classExport.setRecsAsEx(file, "LAR")
        Assert.AreEqual(2, Execute(file, "SELECT COUNT(*) FROM LAR WHERE STATUS = ?", "4"))
        Assert.AreEqual(classTransmittal.TSStatus.Exported, classDESApp.submission.Transmittal.status)
    End Sub

    <Test, Apartment(Threading.ApartmentState.STA)>
    Public Sub Transmittal_SaveRefusesAMissingRequiredField()
        ' The sheet is shown as an MDI child, so it needs a parent form that is an MDI container
        ' and owns a menu strip.
        Using main As New Form With {.IsMdiContainer = True, .MainMenuStrip = New MenuStrip()}
            main.Controls.Add(main.MainMenuStrip)
            main.Show()
            classDESApp.mode = classDESApp.UserMode.Add
            classDESApp.submission = New ExampleSubmission()
            Dim sheet As New ExampleTransmittal With {.MdiParent = main}
            sheet.Show()
            ' The institution name and agency code are left empty, so the save finds a required
            ' field missing.
            sheet.txtRID.Text = "0123456789"
            sheet.txtYear.Text = "2022"
            sheet.txtInstCity.Text = "Springfield"
            sheet.txtInstState.Text = "IL"
            sheet.txtInstZipCode.Text = "62701"
            sheet.txtContactName.Text = "Pat"

            ' The answerer clicks OK on the message box that the save opens. The check on the last
            ' message, and the missing file afterwards, show that the save was refused before any
            ' file was written.
            Using dialogs As New DialogAnswerer(DialogResult.OK)
                sheet.tbsiSave.PerformClick()
                StringAssert.StartsWith("This Transmittal Sheet is incomplete or contains errors.", dialogs.Messages.Last())
            End Using
            Assert.IsFalse(File.Exists("data/0123456789-1-2022.sdf"))
        End Using
    End Sub

    <Test>
    Public Sub Encrypt_RefusesAProgramOfAnotherCompany()
        ' Encrypt refuses this input: it returns False, writes no output file and logs
        ' "Unauthorized use of Encryption Utility." to encrerror.log in the current folder.
        File.WriteAllText("input.dat", "1")

        Assert.IsFalse(classEncryptor.Encrypt("input.dat", "input.enc", New BackgroundWorker With {.WorkerReportsProgress = True}))
        Assert.IsFalse(File.Exists("input.enc"))
        StringAssert.Contains("Unauthorized use of Encryption Utility.", File.ReadAllText("encrerror.log"))
    End Sub
End Class
