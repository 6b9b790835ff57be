' Encrypts a chosen .dat submission file in the background and shows a summary form when it
' finishes. Clicking Begin reads the file's first line, checks its year and record type, and
' copies header fields into members of frmComplete. It then builds the output path beside the
' input, locks the inputs and starts BackgroundWorker1. The fileName and newFileName fields must
' be set on the UI thread before RunWorkerAsync, because DoWork reads them to call
' classEncryptor.Encrypt. RunWorkerCompleted unlocks the inputs and shows frmComplete only when
' the encryption returned True.
Imports System.IO
Imports System.IO.Path

Public Class frmMain

    Private marker As String = "x"
    Private fileName As String
    ''' <summary>
    ''' Holds a one-letter prefix at first, then the finished file name, then the full output path.
    ''' </summary>
    Friend newFileName As String


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click, BrowseToolStripMenuItem.Click, tsbBrowse.Click

        Dim OFD As New OpenFileDialog

        OFD.Filter = "FFIEC Data File (*.dat)|*.dat"
        OFD.Multiselect = False
        OFD.RestoreDirectory = True
        OFD.Title = "Select an FFIEC .dat file to open:"

        ' Any result other than Cancel is taken as a chosen file.
        If OFD.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

            tbInputFile.Text = OFD.FileName

        End If

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExit.Click, btnExit.Click, ExitToolStripMenuItem.Click

        Me.Close()

    End Sub


    Private Sub btnBegin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBegin.Click, btnBegin.Click, BeginToolStripMenuItem.Click

        If tbInputFile.Text.Length = 0 Then
            MessageBox.Show("You must specify a file to encrypt.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        fileName = tbInputFile.Text
        'Source stream for the first line of the regulatory agency file

        Dim dataFileStream As FileStream
        Dim reader As StreamReader
        Dim checkLine As String

        dataFileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        reader = New StreamReader(dataFileStream)
        ' ReadLine gives Nothing on an empty file, and appending an empty string turns that into a
        ' string. PadRight(380) means every Substring below, reaching column 302 at most, finds
        ' enough characters on a short line; missing columns read as spaces.
        checkLine = (reader.ReadLine & "").PadRight(380)

        ' The length is taken before Close, while the stream is still open. It sizes the progress
        ' bar later.
        Dim file_size As Integer = dataFileStream.Length
        dataFileStream.Close()

        ' The years are compared as text, which orders four-digit years correctly. "2015" passes,
        ' while "2007" and "2023" fail. A blank year of four spaces sorts below "2008", so it is
        ' rejected too.
        If checkLine.Substring(25, 4) < "2008" Or checkLine.Substring(25, 4) > "2022" Then

            MessageBox.Show("This utility can only be used for 2008, 2009, 2010, 2011, 2012, 2013, 2014, 2015, 2016, 2017, 2018, 2019, 2020, 2021 and 2022 submissions.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' The first character picks the record layout. "1" uses the HMDA column positions and an
        ' "H" prefix, "3" uses the CRA positions and a "C" prefix, and anything else stops here.
        Select Case checkLine.Chars(0)

            Case "1"

                newFileName = "H"
                frmComplete.HMDAorCRA = "HMDA"
                frmComplete.year = checkLine.Substring(25, 4)
                frmComplete.rid = checkLine.Substring(1, 10)
                frmComplete.agencyCode = checkLine.Substring(11, 1)
                frmComplete.instName = checkLine.Substring(46, 30).Trim
                frmComplete.taxID = checkLine.Substring(29, 10)
                frmComplete.contactName = checkLine.Substring(260, 30).Trim
                frmComplete.contactPhone = checkLine.Substring(290, 12)
                frmComplete.numLoans = checkLine.Substring(39, 7)

            Case "3"
                newFileName = "C"
                frmComplete.HMDAorCRA = "CRA"
                frmComplete.year = checkLine.Substring(25, 4)
                frmComplete.rid = checkLine.Substring(1, 10)
                frmComplete.agencyCode = checkLine.Substring(11, 1)
                frmComplete.instName = checkLine.Substring(29, 30).Trim
                ' In the CRA layout the tax ID moves with the year. "2009" reads it from column
                ' 235, and "2010" or later reads it from column 256.
                If checkLine.Substring(25, 4) < "2010" Then
                    frmComplete.taxID = checkLine.Substring(235, 10)
                Else
                    frmComplete.taxID = checkLine.Substring(256, 10)
                End If

                frmComplete.contactName = checkLine.Substring(136, 30).Trim
                frmComplete.contactPhone = checkLine.Substring(166, 12)
                frmComplete.numLoans = checkLine.Substring(206, 7)

            Case Else
                MessageBox.Show("The file selected does not seem to be a valid submission file.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return

        End Select


        ' For example, HMDA with rid "0000012345", agency "1" and year "2015" gives
        ' "H0000012345_1_2015x.enc".
        newFileName &= frmComplete.rid & "_" & frmComplete.agencyCode & "_" & frmComplete.year & "x.enc"

        ' Combine adds the folder separator of the system unless the folder, such as a drive root, ends in one.
        newFileName = Combine(GetDirectoryName(fileName), newFileName)

        If File.Exists(newFileName) Then
            ' Answering No returns before any input is locked, so the form stays usable.
            If MessageBox.Show(newFileName & " already exists. Do you wish to overwrite?", "W A R N I N G", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return
        End If

        ' There is one bar unit per chunk, and the Double quotient is rounded when it is stored in
        ' the Integer Maximum.
        ToolStripProgressBar1.Maximum = file_size / classEncryptor.ChunkSize
        ToolStripProgressBar1.Enabled = True
        tsStatusLbl.Text = "Encrypting..."

        'Lock all inputs
        btnBegin.Enabled = False
        btnBrowse.Enabled = False
        tbInputFile.Enabled = False
        tsToolbar.Enabled = False
        MainMenuStrip.Enabled = False

        BackgroundWorker1.RunWorkerAsync()

    End Sub

    Private Sub tsbHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbHelpContents.Click

        Help.ShowHelp(Me, Application.StartupPath & "\Encryp.chm", HelpNavigator.TableOfContents)

    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)


        ' The worker is passed in so that Encrypt can report progress. The Boolean it returns
        ' becomes e.Result, which RunWorkerCompleted uses to decide whether to show frmComplete.
        e.Result = classEncryptor.Encrypt(fileName, newFileName, bw)
        If Not CBool(e.Result) Then MessageBox.Show("There was an error encrypting the file.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' An exception thrown in DoWork arrives here as e.Error. Reading e.Result in that case
        ' would throw, so the error is checked first.
        If e.Error IsNot Nothing Then
            MessageBox.Show("There was an error encrypting the file.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf CBool(e.Result) Then
            frmComplete.ShowDialog(Me)
        End If

        tsStatusLbl.Text = "Ready"
        ' The bar is reset so the next run starts from empty.
        ToolStripProgressBar1.Value = 0

        btnBegin.Enabled = True
        btnBrowse.Enabled = True
        tbInputFile.Enabled = True
        tsToolbar.Enabled = True
        MainMenuStrip.Enabled = True

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        ' Each progress report advances the bar by its Step, whatever percentage was reported.
        ToolStripProgressBar1.PerformStep()

    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click

        ' Opens the same help file from the application folder as the toolbar button does.
        Help.ShowHelp(Me, Application.StartupPath & "\Encryp.chm", HelpNavigator.TableOfContents)

    End Sub

    Private Sub SearchForHelpOnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchForHelpOnToolStripMenuItem.Click


        Help.ShowHelp(Me, Application.StartupPath & "\Encryp.chm", HelpNavigator.KeywordIndex)


    End Sub

    Private Sub WhereToSendEmailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WhereToSendEmailToolStripMenuItem.Click

        ' Opens one named topic in the help file.
        Help.ShowHelp(Me, Application.StartupPath & "\Encryp.chm", HelpNavigator.Topic, "EncrypWhat_is_my_regulatory_agencys_In.htm")

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click

        frmAbout.ShowDialog()

    End Sub

End Class
