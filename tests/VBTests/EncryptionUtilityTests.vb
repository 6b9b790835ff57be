Imports System.Threading
Imports System.Windows.Forms
Imports Encryption_Utility

''' <summary>
''' 002: frmMain's Begin and frmComplete, through the program's default form instances, as the program runs them.
''' </summary>
<TestFixture, NonParallelizable, Apartment(ApartmentState.STA)>
Public Class EncryptionUtilityTests
    ''' <summary>
    ''' Unlike the other fixture, these tests leave the current directory alone and pass full paths
    ''' inside this folder.
    ''' </summary>
    Private folder As String

    <SetUp>
    Public Sub NewFolder()
        folder = Path.Combine(Path.GetTempPath(), "vbtests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>Writes a .dat file whose first line holds the given fields at their columns.</summary>
    Private Function DatFile(ByVal name As String, ByVal ParamArray fields As Object()) As String
        ' The first line is 380 spaces. Each (column, text) pair overwrites the line from that
        ' zero-based column. For example, (0, "1") sets the record type and (25, "2023") fills
        ' columns 25 to 28.
        Dim line As Char() = Space(380).ToCharArray()
        For i As Integer = 0 To fields.Length - 1 Step 2
            ' The fields must alternate column and text. An odd count fails on fields(i + 1), and
            ' text that runs past column 380 throws.
            CStr(fields(i + 1)).CopyTo(0, line, CInt(fields(i)), CStr(fields(i + 1)).Length)
        Next
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllText(file, New String(line) & vbCrLf & "2 loan record" & vbCrLf)
        Return file
    End Function

    ''' <summary>Clicks Begin on the input file, answering any question with answer; returns the messages shown.</summary>
    Private Shared Function Begin(ByVal input As String, ByVal answer As DialogResult) As List(Of String)
        ' This is the default form instance, so the same frmMain is used on every call until it is
        ' closed. Values set on it, such as newFileName, can be read afterwards.
        Dim main As frmMain = Encryption_Utility.My.MyProject.Forms.frmMain
        main.Show()
        main.tbInputFile.Text = input
        Using dialogs As New DialogAnswerer(answer)
            main.btnBegin.PerformClick()
            ' Returning inside the Using still disposes the answerer and stops its timer. The list
            ' of messages stays valid for the caller.
            Return dialogs.Messages
        End Using
    End Function

    <Test>
    Public Sub Begin_RefusesAnEmptyFieldAYearOutsideTheRangeAndAnUnknownRecordType()
        Assert.AreEqual({"You must specify a file to encrypt."}, Begin("", DialogResult.OK))
        StringAssert.StartsWith("This utility can only be used for 2008,", Begin(DatFile("a.dat", 0, "1", 25, "2023"), DialogResult.OK).Single())
        ' The year 2015 passes here, but record type "7" is not recognised. An empty file gets the
        ' year message instead, because it has no year to read.
        Assert.AreEqual({"The file selected does not seem to be a valid submission file."}, Begin(DatFile("b.dat", 0, "7", 25, "2015"), DialogResult.OK))
        IO.File.WriteAllText(Path.Combine(folder, "empty.dat"), "")
        StringAssert.StartsWith("This utility can only be used for 2008,", Begin(Path.Combine(folder, "empty.dat"), DialogResult.OK).Single())
    End Sub

    <Test>
    Public Sub Begin_ReadsTheHeaderAndNamesTheOutputBesideTheInputAskingBeforeOverwriting()
        ' The output name is built from the header: record type 1 gives "H", then the RID from
        ' column 1, the agency code from column 11 and the year from column 25, plus "x.enc", in
        ' the input's folder. Creating the file beforehand forces the overwrite question.
        Dim output As String = Path.Combine(folder, "H0000012345_1_2015x.enc")
        IO.File.WriteAllText(output, "")
        Dim hmda As String = DatFile("hmda.dat", 0, "1", 1, "0000012345", 11, "1", 25, "2015", 29, "12-3456789", 39, "0000002", 46, "First Bank", 260, "Pat Contact", 290, "555-555-0100")
        ' The CRA header has a different layout: record type 3 gives "C", the name is at column
        ' 29, the contact at 136, the phone at 166 and the tax ID at 256.
        Dim cra As String = DatFile("cra.dat", 0, "3", 1, "0000067890", 11, "3", 25, "2012", 29, "Second Bank", 136, "Casey", 166, "555-555-0111", 256, "98-7654321")

        ' After the overwrite question is answered No, newFileName is still set and frmComplete
        ' already holds every header field.
        Assert.AreEqual({output & " already exists. Do you wish to overwrite?"}, Begin(hmda, DialogResult.No))
        Assert.AreEqual(output, Encryption_Utility.My.MyProject.Forms.frmMain.newFileName)
        With Encryption_Utility.My.MyProject.Forms.frmComplete
            Assert.AreEqual({"HMDA", "0000012345", "1", "2015", "First Bank", "12-3456789", "Pat Contact", "555-555-0100", "0000002"},
                            { .HMDAorCRA, .rid, .agencyCode, .year, .instName, .taxID, .contactName, .contactPhone, .numLoans})
        End With

        IO.File.WriteAllText(Path.Combine(folder, "C0000067890_3_2012x.enc"), "")
        Begin(cra, DialogResult.No)
        Assert.AreEqual(Path.Combine(folder, "C0000067890_3_2012x.enc"), Encryption_Utility.My.MyProject.Forms.frmMain.newFileName)
        With Encryption_Utility.My.MyProject.Forms.frmComplete
            Assert.AreEqual({"CRA", "Second Bank", "98-7654321", "Casey"}, { .HMDAorCRA, .instName, .taxID, .contactName})
        End With
    End Sub

    ''' <summary>Shows frmComplete for a filing of the given kind and returns its instructions.</summary>
    Private Shared Function Instructions(ByVal kind As String) As String
        ' newFileName is set directly so frmComplete has an output path without Begin being run.
        Encryption_Utility.My.MyProject.Forms.frmMain.newFileName = "/data/H0000012345_1_2015x.enc"
        Dim complete As frmComplete = Encryption_Utility.My.MyProject.Forms.frmComplete
        complete.HMDAorCRA = kind
        complete.rid = "0000012345"
        complete.agencyCode = "1"
        complete.year = "2015"
        complete.numLoans = "0000002"
        complete.Show()
        ' Lets the pending window messages run after Show, so msgArea is read once the form has
        ' shown.
        Application.DoEvents()
        Dim text As String = complete.msgArea.Text
        ' Closing a modeless default instance disposes it, so the next call gets a fresh
        ' frmComplete.
        complete.Close()
        Return text
    End Function

    <Test>
    Public Sub Complete_ShowsTheSendingInstructionsForHmdaAndForCra()
        Dim hmda As String = Instructions("HMDA")
        ' Only the HMDA text has the LAR count line and a step 7. The CRA text instead names the
        ' CRID_Agency_Year.ENC file pattern.
        StringAssert.Contains("to hmdasub@regulator.example for data submission.", hmda)
        StringAssert.Contains("Total LAR Count" & vbTab & "0000002", hmda)
        StringAssert.Contains("2015 HMDA, 0000012345, 1.", hmda)
        StringAssert.Contains("7)", hmda)

        Dim cra As String = Instructions("CRA")
        StringAssert.Contains("to crasub@regulator.example for data submission.", cra)
        StringAssert.DoesNotContain("Total LAR Count", cra)
        StringAssert.Contains("(CRID_Agency_Year.ENC)", cra)
        StringAssert.DoesNotContain("7)", cra)
    End Sub
End Class
