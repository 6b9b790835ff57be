' Shows a post-encryption instruction screen that tells the user how to e-mail the encrypted
' submission file, and lets them print it, save it as text or open help. Callers set the file name
' and the submission type through the two write-only properties before the form appears. The Shown
' handler then builds one message string from those values and the shared transmittal data and
' displays it. Print and save reuse that stored string, so they output exactly what was built when
' the form appeared.
Imports System.IO

Public Class frmEncryptionComplete
    ''' <summary>
    ''' Holds the full instruction text built in the Shown handler; print and save send this string,
    ''' not the text box contents.
    ''' </summary>
    Dim msg As String
    Dim sNewFileName As String
    Private _DES As String
    Private sInnerTab As String = "  "

    Public WriteOnly Property setsNewFileName() As String
        Set(ByVal Value As String)
            sNewFileName = Value
            ' Long paths are split onto tab-indented continuation lines. For a 100-character name
            ' the pieces are characters 0-23, 24-73 and 74-99, so nothing is dropped. Names under
            ' 25 characters are kept unchanged. Value must not be Nothing, since its Length is
            ' read.
            If sNewFileName.Length >= 25 Then
                If sNewFileName.Length >= 75 Then
                    sNewFileName = sNewFileName.Substring(0, 24) & Environment.NewLine & vbTab & sNewFileName.Substring(24, 50) & Environment.NewLine & vbTab & sNewFileName.Substring(74)
                Else
                    ' For 25 to 74 characters only one break is inserted, after the first 24.
                    sNewFileName = sNewFileName.Substring(0, 24) & Environment.NewLine & vbTab & sNewFileName.Substring(24)
                End If
            End If
        End Set
    End Property

    Public WriteOnly Property DES() As String
        Set(ByVal Value As String)
            _DES = Value
        End Set

    End Property

    ''' <summary>
    ''' Runs on Shown rather than Load, so setsNewFileName and DES must be assigned before the form
    ''' is displayed for their values to appear in the text.
    ''' </summary>
    Private Sub frmComplete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The shared submission's transmittal must already be populated, because every respondent
        ' field below is read from it.
        Dim t As classTransmittal = classDESApp.submission.Transmittal
        Dim toAddy As String = ""

        ' Only the CRA submission type gets a recipient address. For any other value toAddy stays
        ' empty, and steps 1 and 5 show no address.
        If _DES = "CRA" Then
            toAddy = "submissions@regulator.example"
        End If

        msg = "Complete the following steps to ensure a successful Internet transmission:" & Environment.NewLine & Environment.NewLine
        msg &= "1)" & vbTab & "Access your Internet e-mail and prepare a message" & Environment.NewLine
        msg &= vbTab & "to " & toAddy & " for data submission." & Environment.NewLine & Environment.NewLine
        msg &= "2)" & vbTab & "Attach the " & _DES & " submission file to the e-mail message." & Environment.NewLine & Environment.NewLine
        msg &= vbTab & "The file location and name is: " & sNewFileName & "." & Environment.NewLine & Environment.NewLine
        msg &= vbTab & "ONLY attach and e-mail the file with the .enc file extension." & Environment.NewLine
        msg &= vbTab & "An electronic Internet submission file that is not prepared" & Environment.NewLine
        msg &= vbTab & "using this software WILL NOT be accepted by your regulator" & Environment.NewLine
        msg &= vbTab & "as compliant.  You will be required to resubmit your data if an" & Environment.NewLine
        msg &= vbTab & "invalid, noncompliant submissoin format is used for electronic" & Environment.NewLine
        msg &= vbTab & "submission." & Environment.NewLine & Environment.NewLine
        msg &= "3)" & vbTab & "Type the following text in the body of the e-mail:" & Environment.NewLine

        msg &= Environment.NewLine & vbTab & "Respondent ID" & vbTab & t.RID.ToString
        ' The agency code appears twice: as its stored value and as the name of the matching
        ' AgencyCD member. If no member matches, Enum.ToString yields the number again.
        msg &= Environment.NewLine & vbTab & "Agency Code" & vbTab & t.agencyCode.ToString & " - " & CType(t.agencyCode, classTransmittal.AgencyCD).ToString
        msg &= Environment.NewLine & vbTab & "Respondent Name" & vbTab & t.institutionName
        msg &= Environment.NewLine & vbTab & "Tax ID" & vbTab & vbTab & t.taxID.ToString
        msg &= Environment.NewLine & vbTab & "Contact Name" & vbTab & t.contactName.ToString
        msg &= Environment.NewLine & vbTab & "Contact Phone" & vbTab & t.contactPhone.ToString
        msg &= Environment.NewLine & Environment.NewLine

        msg &= "4)" & vbTab & "Type the following text in the subject line of the e-mail:"
        ' The subject line is assembled from the same transmittal fields as the body, in the order
        ' year, submission type, respondent ID and agency.
        msg &= Environment.NewLine & vbTab & t.year.ToString & " " & _DES & ", " & t.RID.ToString & ", " & t.agencyCode.ToString & " - " & CType(t.agencyCode, classTransmittal.AgencyCD).ToString & "." & Environment.NewLine & Environment.NewLine
        msg &= "5)" & vbTab & "Once the above steps are completed, send the e-mail message"
        msg &= Environment.NewLine & vbTab & "with the attached encrypted file to " & toAddy & "."
        msg &= Environment.NewLine & Environment.NewLine
        msg &= "6)" & vbTab & "Upon receipt of your submission, you will receive an automatic"
        msg &= Environment.NewLine & vbTab & "response via e-mail. If you do not receive a reply within 48 hours,"
        msg &= Environment.NewLine & vbTab & "please resend the file.  This automatic response ONLY confirms"
        msg &= Environment.NewLine & vbTab & "that we successfully received your e-mail message; it DOES NOT"
        msg &= Environment.NewLine & vbTab & "confirm that a compliant encrypted file"
        msg &= Environment.NewLine & vbTab & "(CRID_Agency_Year.ENC) was attached. To ensure that your "
        msg &= Environment.NewLine & vbTab & "submission is marked as on time, promptly respond to all"
        msg &= Environment.NewLine & vbTab & "correspondence regarding " & _DES & " processing."
        msg &= Environment.NewLine & Environment.NewLine
        msg &= vbTab & "NOTE: If you do not receive a reply within 48 hours,"
        msg &= Environment.NewLine & vbTab & "please resend the file."
        msg &= Environment.NewLine & Environment.NewLine
        msg &= "Please follow these instructions carefully. An electronic Internet submission file that is not prepared using this software WILL NOT be accepted by your regulator.  You will be required to resubmit your data if an invalid submission format is used for electronic submission."
        msg &= Environment.NewLine & Environment.NewLine
        msg &= "For additional information regarding the requirements on transmitting your " & _DES & " submission via Internet, click on the HELP button."
        ' The text box receives the whole message in a single assignment once it is complete.
        msgArea.Text = msg

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim rInstructions As New rptInstructions
        rInstructions.Document.Name = "Export Instructions"
        rInstructions.tbMessage.Value = Me.msg
        ' Run generates the report pages before they are handed to the printer.
        rInstructions.Run()
        GrapeCity.ActiveReports.PrintExtension.Print(rInstructions.Document)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The help file is looked up in the executable's startup directory.
        Help.ShowHelp(Me, Application.StartupPath & "\Encryp.chm", HelpNavigator.TableOfContents)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The name carries the current month, day, year, hour and minute. The directory string is
        ' joined without a separator, so it must end in one. Two saves in the same minute target
        ' the same file, and WriteAllText overwrites it.
        Dim sTextFilePath As String = classDESApp.strEncSubDir & "output" & DateTime.Now.ToString("MMddyyHHmm") & ".txt"
        Try
            File.WriteAllText(sTextFilePath, Me.msg)
            MessageBox.Show("Output saved to file: " & Environment.NewLine & sTextFilePath, "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("There was an error saving the output.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A failure is both reported to the user and logged with the exception message.
            classSubmission.LogError("EncryptionCompleteOutputSave - " & ex.Message)
        End Try
    End Sub

End Class
