''' <summary>
''' Builds the post-encryption instructions for the finished file and shows them in msgArea. The
''' text is put together once, when the form is first shown, from the Friend fields that the caller
''' fills in and from frmMain.newFileName. The built text stays in msg, so Print reuses exactly what
''' is on screen. Other buttons close the form, print the text, open the help file, or open the
''' folder that holds the encrypted file.
''' </summary>
Public Class frmComplete
    ''' <summary>
    ''' Holds the full instruction text. It is set in the Shown handler and read again by
    ''' btnPrint_Click, so printing before the form has been shown would send an empty report.
    ''' </summary>
    Private msg As String
    ''' <summary>
    ''' These values are read only in the Shown handler, so the caller must set them before the form
    ''' is displayed. HMDAorCRA selects the branch and must be exactly "HMDA" or "CRA"
    ''' (case-sensitive) to choose the matching recipient and sections.
    ''' </summary>
    Friend HMDAorCRA, year, rid, agencyCode, instName, taxID, contactName, contactPhone, numLoans As String

    ''' <summary>
    ''' Despite its name, this handler is bound to Shown, not Load, so it runs once, the first time
    ''' the form appears.
    ''' </summary>
    Private Sub frmComplete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The path is read from the default frmMain instance, so newFileName must already hold the
        ' encrypted file's path.
        msg = "The encrypted file has been successfully prepared for submission over the Internet. The path to locate the encrypted file for submission is:" & Environment.NewLine
        msg &= frmMain.newFileName & Environment.NewLine & Environment.NewLine

        ' If HMDAorCRA is neither "HMDA" nor "CRA", this stays empty and steps 1 and 5 name no
        ' recipient.
        Dim emailAddress As String = ""
        If HMDAorCRA = "HMDA" Then
            emailAddress = "hmdasub@regulator.example"
        ElseIf HMDAorCRA = "CRA" Then
            emailAddress = "crasub@regulator.example"
        End If

        ' Chr(9) is a tab. It indents each step's text past its number, and each continuation line
        ' repeats it to stay aligned.
        msg &= "Complete the following steps to ensure a successful Internet transmission:" & Environment.NewLine & Environment.NewLine & _
            "1)" & Chr(9) & "Access your Internet e-mail and prepare a message" & Environment.NewLine & _
            Chr(9) & "to " & emailAddress & " for data submission." & Environment.NewLine & Environment.NewLine & _
            "2)" & Chr(9) & "Attach the " & HMDAorCRA & " submission file to the e-mail message." & Environment.NewLine & Environment.NewLine
        msg &= Chr(9) & "The file location and name is: " & frmMain.newFileName & Environment.NewLine & Environment.NewLine
        msg &= Chr(9) & "ONLY attach and e-mail the file with the .enc file extension." & Environment.NewLine & _
            Chr(9) & "An electronic Internet submission file that is not prepared" & Environment.NewLine & _
            Chr(9) & "using this software WILL NOT be accepted by your regulator" & Environment.NewLine & _
            Chr(9) & "as compliant.  You will be required to resubmit your data if an" & Environment.NewLine & _
            Chr(9) & "invalid, noncompliant submissoin format is used for electronic" & Environment.NewLine & _
            Chr(9) & "submission." & Environment.NewLine & Environment.NewLine & _
            "3)" & Chr(9) & "Type the following text in the body of the e-mail:" & Environment.NewLine
        ' Each label and value pair is separated by a tab so the values line up in a column under
        ' step 3.
        msg &= Environment.NewLine & Chr(9) & "Respondent ID" & Chr(9) & rid
        msg &= Environment.NewLine & Chr(9) & "Agency Code" & Chr(9) & agencyCode
        msg &= Environment.NewLine & Chr(9) & "Respondent Name" & Chr(9) & instName
        ' "Tax ID" is shorter than the other labels, so a second tab pushes its value into the
        ' same column as the rest.
        msg &= Environment.NewLine & Chr(9) & "Tax ID" & Chr(9) & Chr(9) & taxID
        msg &= Environment.NewLine & Chr(9) & "Contact Name" & Chr(9) & contactName
        msg &= Environment.NewLine & Chr(9) & "Contact Phone" & Chr(9) & contactPhone
        ' Only HMDA submissions report a loan count, so this line is left out for CRA and for any
        ' other value.
        If HMDAorCRA = "HMDA" Then
            msg &= Environment.NewLine & Chr(9) & "Total LAR Count" & Chr(9) & numLoans
        End If
        msg &= Environment.NewLine & Environment.NewLine & _
            "4)" & Chr(9) & "Type the following text in the subject line of the e-mail:"
        ' The subject line is year, type, respondent ID and agency code, joined by a space and
        ' then commas and ended with a period. For example, type "CRA", rid "R1" and agencyCode
        ' "5" give "<year> CRA, R1, 5."
        msg &= Environment.NewLine & Chr(9) & year & " " & HMDAorCRA & ", " & rid & ", " & agencyCode & "." & _
            Environment.NewLine & Environment.NewLine
        msg &= "5)" & Chr(9) & "Once the above steps are completed, send the e-mail message" & Environment.NewLine & _
            Chr(9) & "with the attached encrypted file to " & emailAddress & "." & _
            Environment.NewLine & Environment.NewLine
        msg &= "6)" & Chr(9) & "Upon receipt of your submission, you will receive an automatic"
        msg &= Environment.NewLine & Chr(9) & "response via e-mail. If you do not receive a reply within 48 hours,"
        msg &= Environment.NewLine & Chr(9) & "please resend the file.  This automatic response ONLY confirms"
        msg &= Environment.NewLine & Chr(9) & "that we successfully received your e-mail message; it DOES NOT"
        msg &= Environment.NewLine & Chr(9) & "confirm that a compliant encrypted file"
        ' The first letter of HMDAorCRA prefixes the sample file-name pattern, giving "H" for HMDA
        ' and "C" for CRA. An empty or Nothing value would make Substring throw here, so HMDAorCRA
        ' must be set.
        msg &= Environment.NewLine & Chr(9) & "(" & HMDAorCRA.Substring(0, 1) & "RID_Agency_Year.ENC) was attached. To ensure that your"
        msg &= Environment.NewLine & Chr(9) & "submission is marked as on time, promptly respond to all"
        msg &= Environment.NewLine & Chr(9) & "correspondence regarding " & HMDAorCRA & " processing."
        msg &= Environment.NewLine & Environment.NewLine

        ' CRA ends with a resend note and a pointer to Help. Every other value, not only "HMDA",
        ' falls through to the HMDA step 7 text.
        If HMDAorCRA = "CRA" Then
            msg &= Chr(9) & "NOTE: If you do not receive a reply within 48 hours," & Environment.NewLine & Chr(9) & "please resend the file."
            msg &= Environment.NewLine & Environment.NewLine
            msg &= "Please follow these instructions carefully. An electronic Internet submission file that is not prepared using this software WILL NOT be accepted by your regulator.  You will be required to resubmit your data if an invalid submission format is used for electronic submission."
            msg &= Environment.NewLine & Environment.NewLine
            msg &= "For additional information regarding the requirements on transmitting your CRA submission via Internet, click on the HELP button."
        Else
            ' Step 7 is HMDA-only, since the CRA branch has no numbered step after 6.
            msg &= "7)" & Chr(9) & "The following information highlights the action that is required" & Environment.NewLine & _
                Chr(9) & "to be taken on your HMDA data submission.  If a compliant file" & Environment.NewLine & _
                Chr(9) & "was successfully received and processed, expect the following:"
            msg &= Environment.NewLine & Environment.NewLine
            ' Lettered items start after a tab. Their continuation lines use a tab plus Space(9)
            ' so they sit under the item text rather than under the letter.
            msg &= Chr(9) & "a)" & Space(6) & "Your institution’s HMDA data file will be processed and an" & Environment.NewLine & _
                Chr(9) & Space(9) & "Edit Report will be sent via e-mail or fax.  Once the Edit" & Environment.NewLine & _
                Chr(9) & Space(9) & "Report is received by your institution, the following actions" & Environment.NewLine & _
                Chr(9) & Space(9) & "are required" & Environment.NewLine
            ' Roman-numeral items add a further Space(8) on continuation lines. Labels "i.", "ii."
            ' and "iii." are padded to eight characters to match, so wrapped text lines up under
            ' the first line.
            msg &= Chr(9) & Space(9) & "i." & Space(6) & "Review the entire edit report, including all" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "supplemental reports (if applicable) and follow the" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "instructions in the letter. " & Environment.NewLine
            msg &= Chr(9) & Space(9) & "ii." & Space(5) & "Verify all edits for data accuracy." & Environment.NewLine
            msg &= Chr(9) & Space(9) & "iii." & Space(4) & "Verify the Institution Register Summary." & Environment.NewLine
            msg &= Chr(9) & Space(9) & "iv." & Space(4) & "Sign and FAX the Confirmation Sheet and" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "supplemental reports (if applicable) to" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "202-555-0199." & Environment.NewLine
            msg &= Chr(9) & Space(9) & "v." & Space(4) & "Your institution’s HMDA submission is NOT" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "COMPLETE until the signed Confirmation Sheet" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "and supplemental reports (if applicable) are" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "received successfully." & Environment.NewLine & Environment.NewLine
            msg &= Chr(9) & "NOTE: Supplemental reports include the Summary of Q595 Edit" & Environment.NewLine & _
                Chr(9) & "Report, the Macro Quality Edit Report and the Q029 Micro Edit" & Environment.NewLine & _
                Chr(9) & "Report." & Environment.NewLine & Environment.NewLine
            msg &= Chr(9) & Space(9) & "vi." & Space(5) & "If data are reported incorrectly, correct your" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "institution’s HMDA file and submit a complete" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "resubmission. For guidance on sending a complete" & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "resubmission, reference the HMDA FAQs," & Environment.NewLine & _
                Chr(9) & Space(9) & Space(8) & "http://www.ffiec.gov/hmda/faqtech.htm#srs7." & Environment.NewLine & Environment.NewLine
            msg &= Chr(9) & "b)" & Space(6) & "If your institution DOES NOT RECEIVE an Edit Report" & Environment.NewLine & _
                Chr(9) & Space(9) & "via e-mail or fax within 7- 10 business days following your" & Environment.NewLine & _
                Chr(9) & Space(9) & "submission, e-mail HMDAHELP@regulator.example" & Environment.NewLine & _
                Chr(9) & Space(9) & "(HMDASUB@regulator.example is for data submission only)." & Environment.NewLine & _
                Chr(9) & Space(9) & "In the subject heading of the e-mail type 'Outstanding Edit" & Environment.NewLine & _
                Chr(9) & Space(9) & "Report' and your institution's HMDA reporting ID, agency" & Environment.NewLine & _
                Chr(9) & Space(9) & "code and state location." & Environment.NewLine & Environment.NewLine
            msg &= Chr(9) & "c)" & Space(6) & "Institutions are encouraged to review the FFIEC HMDA" & Environment.NewLine & _
                Chr(9) & Space(9) & "Internet resources for answers to HMDA questions prior" & Environment.NewLine & _
                Chr(9) & Space(9) & "to sending inquiries to HMDAHELP@REGULATOR.EXAMPLE." & Environment.NewLine & _
                Chr(9) & Space(9) & "HMDA resource information can be found at" & Environment.NewLine & _
                Chr(9) & Space(9) & "http://www.ffiec.gov/hmda/faq.htm and" & Environment.NewLine & _
                Chr(9) & Space(9) & "http://www.ffiec.gov/hmda/timeline.htm."
        End If
        ' The text is assigned only after it is fully built, so the text box is filled in a single
        ' update.
        msgArea.Text = msg

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prints the same msg text shown in the form, through the rptInstructions report.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' A new report instance is made on each click, so repeated prints do not share state.
        Dim r As New Encryption_Utility.rptInstructions
        r.tbMessage.Value = msg
        ' Run generates the report pages from tbMessage. It must come before Document is used, or
        ' there would be nothing to name or print.
        r.Run()
        ' The name is set on the generated document, after Run, and is what the print job is
        ' titled with.
        r.Document.Name = "Encryption Utility"

        ' The ActiveReports print extension sends the generated document to the printer.
        GrapeCity.ActiveReports.PrintExtension.Print(r.Document)

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The help file is found by name in the application's startup folder and opens at its
        ' table of contents.
        Help.ShowHelp(Me, Application.StartupPath & "\Encryp.chm", HelpNavigator.TableOfContents)
    End Sub


    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' FileInfo is used only to split off the directory part of the encrypted file's path.
        Dim fi As New System.IO.FileInfo(frmMain.newFileName)
        ' Explorer is started with just the folder, so it opens the folder containing the .enc
        ' file rather than the file itself.
        System.Diagnostics.Process.Start("explorer.exe", fi.DirectoryName)
    End Sub
End Class
