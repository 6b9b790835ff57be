' Shows online edit errors in a grid and prints them as a report. The OK button closes the form
' with an OK dialog result. Printing copies the grid rows into a two-column table and fills the
' report header from one of three sources, checked in order: TS, then Loan, then loanNum. For the
' last two, agency, name, RID and year come from the shared classDESApp.submission transmittal, so
' that must be set before printing.
Imports GrapeCity.ActiveReports

Public Class frmEditError

    ''' <summary>
    ''' When set, the report is titled as a transmittal report and its loan number fields are
    ''' hidden. Loan and loanNum are then ignored.
    ''' </summary>
    Public TS As classTransmittal
    Public Loan As classLoan
    Public loanNum As String

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim dt As New DataTable
        dt.Columns.Add("Code")
        dt.Columns.Add("Description")

        ' Only the first two cells of each row are copied, in grid order. An empty grid gives a
        ' report with no detail rows.
        For Each dgrv As Windows.Forms.DataGridViewRow In dgvErrorMessage.Rows
            dt.Rows.Add(dgrv.Cells(0).Value, dgrv.Cells(1).Value)
        Next

        Dim rpt As New rptOnlineError
        ' Puts the product name in front of the header text the report already has.
        rpt.lblHeader.Text = My.Application.Info.ProductName + " " + rpt.lblHeader.Text

        If TS IsNot Nothing Then
            rpt.lblRecordHeader.Text = "Transmittal Online Error Report"
            rpt.lblLoanNumber.Visible = False
            rpt.txtLoanNumber.Visible = False

            rpt.txtAgency.Text = TS.agencyCode
            rpt.txtName.Text = TS.institutionName
            rpt.txtRID.Text = TS.RID
            rpt.txtYear.Text = TS.year
        Else
            If Loan IsNot Nothing Then
                rpt.lblRecordHeader.Text = "Loan/Application Register Online Error Report"
                rpt.txtLoanNumber.Text = Loan.loanNumber

                ' Loan supplies only the loan number. The header values come from the shared
                ' submission's transmittal.
                rpt.txtAgency.Text = classDESApp.submission.Transmittal.agencyCode
                rpt.txtName.Text = classDESApp.submission.Transmittal.institutionName
                rpt.txtRID.Text = classDESApp.submission.Transmittal.RID
                rpt.txtYear.Text = classDESApp.submission.Transmittal.year
            Else
                ' Neither TS nor Loan is set, so the plain loanNum string is printed as the loan
                ' number.
                rpt.lblRecordHeader.Text = "Loan Record Online Error Report"
                rpt.txtLoanNumber.Text = Me.loanNum

                rpt.txtAgency.Text = classDESApp.submission.Transmittal.agencyCode
                rpt.txtName.Text = classDESApp.submission.Transmittal.institutionName
                rpt.txtRID.Text = classDESApp.submission.Transmittal.RID
                rpt.txtYear.Text = classDESApp.submission.Transmittal.year
            End If
        End If


        rpt.DataSource = dt
        rpt.DataMember = dt.TableName

        rpt.Document.Name = "Online Error Report"
        rpt.Document.Printer.PrinterName = ""

        'Report is generated or run to generate the pages
        rpt.Run()
        ' The two True arguments ask for the print and progress dialogs. The result is False when
        ' nothing is printed, and then no success message is shown.
        Dim printed As Boolean = GrapeCity.ActiveReports.PrintExtension.Print(rpt.Document, True, True)

        Windows.Forms.Cursor.Current = Cursors.Default

        If printed Then MessageBox.Show("Online Error Report printed successfully.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Overridable with an empty body, so a derived form can supply the help behavior.
    ''' </summary>
    Protected Overridable Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

    End Sub

    Protected Overridable Sub frmEditError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
