' Shows the SectionReport that the caller put in rpt before loading, running it inside Viewer1.
Imports GrapeCity.ActiveReports

Public Class frmReportViewer
    Public rpt As SectionReport

    Private Sub frmReportViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Viewer1.Document = rpt.Document
        rpt.Document.Printer.PrinterName = ""
        rpt.Run(True)
    End Sub
End Class
