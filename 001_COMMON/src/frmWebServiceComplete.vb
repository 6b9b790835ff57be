' Builds a confirmation text after a successful transmission, shows it in a text area, and lets
' the user print it or save it to a text file. The caller sets sResult and DES before the form is
' shown, and the Shown handler then reads the transmittal on the shared classDESApp.submission and
' assembles everything into the msg field. The print and save handlers reuse msg exactly as built,
' so both only carry content once the Shown handler has run. When DES holds "HMDA", a long block
' of follow-up instructions is appended after the standard details.
Imports System.IO

Public Class frmWebServiceComplete
    ''' <summary>
    ''' Holds the full message text; it is rebuilt on every Shown event and read unchanged by the
    ''' print and save handlers.
    ''' </summary>
    Dim msg As String = ""
    ''' <summary>
    ''' Server reply text; when it is left Nothing the "Server Response:" heading still appears,
    ''' with nothing under it.
    ''' </summary>
    Dim _sResult As String
    ''' <summary>
    ''' Only the value "HMDA" changes behaviour, by adding the instruction block; any other value,
    ''' or none, leaves just the standard details.
    ''' </summary>
    Dim _DES As String

    Dim sInnerTab As String = "  "    ' Two spaces; But since "tab" does not work to create a sub-level, I am using spaces.
    ''' <summary>
    ''' Write-only, so callers can feed the form its values but nothing outside can read them back.
    ''' </summary>
    Public WriteOnly Property sResult() As String
        Set(ByVal Value As String)
            _sResult = Value
        End Set
    End Property
    Public WriteOnly Property DES() As String
        Set(ByVal Value As String)
            _DES = Value
        End Set
    End Property

    ''' <summary>
    ''' Wired to Shown rather than Load despite its name, so it runs each time the form is shown;
    ''' msg is reset first so a second showing does not append a duplicate copy.
    ''' </summary>
    Private Sub frmComplete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        msg = ""

        ' The details come from the shared submission's transmittal rather than from this form's
        ' properties, so that object must be filled before the form appears.
        With classDESApp.submission.Transmittal
            msg = "Your submission for activity year " & .year & " has been successfully transmitted to the Example Data Agency."
            msg &= System.Environment.NewLine
            msg &= System.Environment.NewLine & "Client Transmission Details:"
            ' The number of vbTab characters varies per label so the values line up in a
            ' fixed-width view; shorter labels such as "Tax ID" and "Resp. ID" get two tabs.
            msg &= System.Environment.NewLine & "PC Date/Time" & vbTab & Date.Now.ToString
            msg &= System.Environment.NewLine & "Resp. ID" & vbTab & vbTab & .RID.ToString
            ' Shows the agency code both as its number and as its enum member name; a number with
            ' no matching member prints the number twice, because Enum.ToString falls back to the
            ' numeric value.
            msg &= System.Environment.NewLine & "Agency Code" & vbTab & .agencyCode.ToString & " - " & CType(.agencyCode, classTransmittal.AgencyCD).ToString
            msg &= System.Environment.NewLine & "Resp. Name" & vbTab & .institutionName
            msg &= System.Environment.NewLine & "Tax ID" & vbTab & vbTab & .taxID.ToString
            msg &= System.Environment.NewLine & "Contact Name" & vbTab & .contactName.ToString
            msg &= System.Environment.NewLine & "Contact Phone" & vbTab & .contactPhone.ToString

            msg &= System.Environment.NewLine
            msg &= System.Environment.NewLine & "Server Response:"

            If Not _sResult Is Nothing Then msg &= System.Environment.NewLine & _sResult

            msg &= System.Environment.NewLine
            msg &= System.Environment.NewLine & "Please read and print or save this page for your records."
            ' An unset _DES is Nothing, which VB compares equal to an empty string, so this test
            ' is simply false and the block is skipped. In the block, numbered items start with a
            ' tab and then the number; their wrapped lines use a tab plus three sInnerTab to sit
            ' under the text, and the wrapped lines of the roman-numeral sub-items use five.
            If _DES = "HMDA" Then
                msg &= System.Environment.NewLine & System.Environment.NewLine
                msg &= "The following information highlights the action that is required "
                msg &= System.Environment.NewLine & "to be taken on your HMDA data submission."
                msg &= System.Environment.NewLine & System.Environment.NewLine
                msg &= vbTab & "1)" & sInnerTab & " Your institution’s HMDA data file will be processed and an"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "Edit Report will be sent via e-mail or fax.  Once the Edit"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "Report is received by your institution, the following actions"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "are required:"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "i." & sInnerTab & " Review the entire edit report, including all"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " supplemental reports (if applicable) and follow the"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " instructions in the letter. "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "ii." & sInnerTab & " Verify all edits for data accuracy."
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "iii." & sInnerTab & "Verify the Institution Register Summary."
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "iv." & sInnerTab & "Sign and FAX the Confirmation Sheet and supplemental "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & "  reports (if applicable) to 202-555-0147."
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "v." & sInnerTab & "Your institution’s HMDA submission is NOT COMPLETE "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " until the signed Confirmation Sheet and supplemental"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " reports (if applicable) are received successfully."
                msg &= System.Environment.NewLine & System.Environment.NewLine
                msg &= System.Environment.NewLine & vbTab & "NOTE: Supplemental reports include the Summary of Q595 Edit"
                msg &= System.Environment.NewLine & vbTab & "Report, the Macro Quality Edit Report and the Q029 Micro Edit"
                msg &= System.Environment.NewLine & vbTab & "Report."
                msg &= System.Environment.NewLine & System.Environment.NewLine
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "vi." & sInnerTab & "If data are reported incorrectly, correct your institution’s"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " HMDA file and submit a complete resubmission."
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " For guidance on sending a complete resubmission,"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " reference the HMDA FAQs,"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & sInnerTab & " http://www.hmda-resources.example/hmda/faqtech.htm#srs7."
                msg &= System.Environment.NewLine & System.Environment.NewLine
                msg &= vbTab & "2)" & sInnerTab & "If your institution DOES NOT RECEIVE an Edit Report"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "via e-mail or fax within 7- 10 business days following your"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "submission, e-mail HMDAHELP@reporting.example"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "(HMDASUB@reporting.example is for data submission only)."
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "In the subject heading of the e-mail type 'Outstanding Edit"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "Report' and your institution's HMDA reporting ID, agency "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "code and state location."
                msg &= System.Environment.NewLine & System.Environment.NewLine
                msg &= vbTab & "3)" & sInnerTab & "Institutions are encouraged to review the OBRIVO HMDA"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "Internet resources for answers to HMDA questions prior"
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "to sending inquiries to HMDAHELP@reporting.example. "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "HMDA resource information can be found at "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "http://www.hmda-resources.example/hmda/quick.htm and "
                msg &= System.Environment.NewLine & vbTab & sInnerTab & sInnerTab & sInnerTab & "http://www.hmda-resources.example/hmda/timeline.htm."
            End If
        End With

        ' Set the text into the message area
        msgArea.Text = msg

    End Sub

    ''' <summary>
    ''' Only closes the form; the text in msg and any file already saved are left untouched.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Fills a one-page report with msg; Run must come before printing because it produces the
        ' Document that PrintExtension.Print sends to the printer.
        Dim VarPrintInstructions As New rptInstructions
        VarPrintInstructions.MaxPages = 1
        VarPrintInstructions.Document.Name = "Transmission Success"
        VarPrintInstructions.tbMessage.Value = msg
        VarPrintInstructions.Run()
        GrapeCity.ActiveReports.PrintExtension.Print(VarPrintInstructions.Document)
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The directory string is joined straight to the file name, so strEncSubDir must already
        ' end with a path separator. The stamp is month, day, two-digit year, 24-hour hour and
        ' minute, so two saves within the same minute produce the same name and WriteAllText
        ' replaces the earlier file.
        Dim outputFN As String = classDESApp.strEncSubDir & "output" & System.DateTime.Now.ToString("MMddyyHHmm") & ".txt"
        Try
            System.IO.File.WriteAllText(outputFN, msg)
            MessageBox.Show("Output saved to file: " & System.Environment.NewLine & outputFN, "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("There was an error saving the output.", "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            classSubmission.LogError("WebServiceCompleteOutputSave - " & ex.Message)
        End Try
    End Sub
End Class
