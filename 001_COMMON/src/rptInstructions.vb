''' <summary>
''' Printed form of the instructions that frmEncryptionComplete and frmWebServiceComplete show: one text box that
''' holds the whole message.
''' </summary>
Public Class rptInstructions
    Inherits GrapeCity.ActiveReports.SectionReport

    Private Detail1 As New GrapeCity.ActiveReports.SectionReportModel.Detail
    Friend tbMessage As New GrapeCity.ActiveReports.SectionReportModel.TextBox

    Public Sub New()
        tbMessage.Name = "tbMessage"
        tbMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        tbMessage.Location = New System.Drawing.PointF(0.25!, 0.25!)
        tbMessage.Size = New System.Drawing.SizeF(7.0!, 0.25!)
        Detail1.Name = "Detail1"
        Detail1.Height = 0.5!
        Detail1.Controls.Add(tbMessage)
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.Sections.Add(Detail1)
    End Sub

End Class
