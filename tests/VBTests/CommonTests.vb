Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports DataEntryExample

''' <summary>
''' 001: each test runs in a fresh folder holding the shipped data/template.sdf and census/census22.sdf, as the
''' program runs in its own folder.
''' </summary>
<TestFixture, NonParallelizable>
Public Class CommonTests
    Private folder As String

    <SetUp>
    Public Sub NewFolder()
        Dim bin As String = TestContext.CurrentContext.TestDirectory
        folder = Path.Combine(Path.GetTempPath(), "vbtests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "data"))
        Directory.CreateDirectory(Path.Combine(folder, "census"))
        File.Copy(Path.Combine(bin, "data", "template.sdf"), Path.Combine(folder, "data", "template.sdf"))
        File.Copy(Path.Combine(bin, "census", "census22.sdf"), Path.Combine(folder, "census", "census22.sdf"))
        Environment.CurrentDirectory = folder
    End Sub

    ''' <summary>Adds a submission as frmTransmittal's save does: the file from the template, then the transmittal.</summary>
    Private Shared Function NewSubmission(ByVal name As String) As ExampleSubmission
        Dim ts As New classTransmittal With {.RID = "0123456789", .agencyCode = "9", .year = "2022", .institutionName = name}
        Assert.IsTrue(classSubmission.CreateSubmissionFile(ts))
        classDESApp.submission = New ExampleSubmission()
        Assert.IsTrue(classDESApp.submission.AddTransmittal(ts))
        Return classDESApp.submission
    End Function

    Private Shared Sub Execute(ByVal file As String, ByVal sql As String, ParamArray values As Object())
        Dim cn As New SqlCeConnection("Data Source=" & file & ";Max Database Size = 4000;")
        cn.Open()
        Dim cmd As SqlCeCommand = cn.CreateCommand()
        cmd.CommandText = sql
        For Each v As Object In values
            cmd.Parameters.AddWithValue("", v)
        Next
        cmd.ExecuteNonQuery()
        cn.Close()
    End Sub

    <Test>
    Public Sub CensusData_ReadsRowsOfTheSubmissionsCensusYear()
        NewSubmission("First Bank")
        Execute("census/census22.sdf", "INSERT INTO State VALUES (?, ?)", "06", "California")
        Execute("census/census22.sdf", "INSERT INTO StateCountyMSANames VALUES (?, ?, ?, ?, ?)", "06", "001", "Alameda County", "36084", "Oakland, CA")

        Assert.AreEqual({"06 - California"}, New classCensusData().GetAllStates())
        Assert.AreEqual("Alameda County;36084;Oakland, CA", classCensusData.GetCountyandMSA("06", "001"))
    End Sub

    <Test>
    Public Sub GenerateDB_CopiesTheSubmissionDatabase()
        Dim target As String = Path.Combine(folder, "copy.sdf")
        NewSubmission("First Bank")

        Assert.IsTrue(classAdvancedOptions.GenerateDB("data/0123456789-9-2022.sdf", target))
        Assert.AreEqual("First Bank", classSubmission.GetInstitutionFromFile(target))
    End Sub

    <Test>
    Public Sub Encrypt_RefusesAProgramOfAnotherCompany()
        File.WriteAllText("input.dat", "1")

        Assert.IsFalse(classEncryptor.Encrypt("input.dat", "input.enc", New BackgroundWorker With {.WorkerReportsProgress = True}))
        Assert.IsFalse(File.Exists("input.enc"))
        StringAssert.Contains("Unauthorized use of Encryption Utility.", File.ReadAllText("encrerror.log"))
    End Sub
End Class
