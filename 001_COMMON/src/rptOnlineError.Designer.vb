<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class rptOnlineError
    Inherits GrapeCity.ActiveReports.SectionReport

    Private components As System.ComponentModel.IContainer
    Private WithEvents PageHeader1 As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    Private WithEvents Detail1 As GrapeCity.ActiveReports.SectionReportModel.Detail
    Private WithEvents PageFooter1 As GrapeCity.ActiveReports.SectionReportModel.PageFooter
    Friend WithEvents lblHeader As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblRecordHeader As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents ReportInfo1 As GrapeCity.ActiveReports.SectionReportModel.ReportInfo
    Friend WithEvents ReportInfo2 As GrapeCity.ActiveReports.SectionReportModel.ReportInfo
    Friend WithEvents Label3 As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents Label4 As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents Label5 As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents Label6 As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblLoanNumber As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents txtNum As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtMessage As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents GroupHeader1 As GrapeCity.ActiveReports.SectionReportModel.GroupHeader
    Friend WithEvents Label8 As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents GroupFooter1 As GrapeCity.ActiveReports.SectionReportModel.GroupFooter
    Friend WithEvents Label9 As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents txtRID As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtAgency As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtYear As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtName As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Public WithEvents txtLoanNumber As GrapeCity.ActiveReports.SectionReportModel.TextBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rptOnlineError))
        Me.PageHeader1 = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.lblHeader = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblRecordHeader = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.ReportInfo1 = New GrapeCity.ActiveReports.SectionReportModel.ReportInfo()
        Me.ReportInfo2 = New GrapeCity.ActiveReports.SectionReportModel.ReportInfo()
        Me.Detail1 = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.txtNum = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtMessage = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.PageFooter1 = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.Label3 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label4 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label5 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label6 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblLoanNumber = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.GroupHeader1 = New GrapeCity.ActiveReports.SectionReportModel.GroupHeader()
        Me.Label8 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.txtRID = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtAgency = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtYear = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtName = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtLoanNumber = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.GroupFooter1 = New GrapeCity.ActiveReports.SectionReportModel.GroupFooter()
        Me.Label9 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.lblHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblRecordHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportInfo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportInfo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblLoanNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAgency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLoanNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'PageHeader1
        '
        Me.PageHeader1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.lblHeader, Me.lblRecordHeader, Me.ReportInfo1, Me.ReportInfo2})
        Me.PageHeader1.Height = 0.7604167!
        Me.PageHeader1.Name = "PageHeader1"
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Times New Roman", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.HyperLink = Nothing
        Me.lblHeader.Location = CType(resources.GetObject("lblHeader.Location"), System.Drawing.PointF)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.SizeF(3.0!, 0.1875!)
        Me.lblHeader.Text = "Data Entry System"
        '
        'lblRecordHeader
        '
        Me.lblRecordHeader.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecordHeader.HyperLink = Nothing
        Me.lblRecordHeader.Location = CType(resources.GetObject("lblRecordHeader.Location"), System.Drawing.PointF)
        Me.lblRecordHeader.Name = "lblRecordHeader"
        Me.lblRecordHeader.Size = New System.Drawing.SizeF(2.875!, 0.1875!)
        Me.lblRecordHeader.Text = "Loan Record Online Error Report"
        '
        'ReportInfo1
        '
        Me.ReportInfo1.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportInfo1.FormatString = "{RunDateTime:M/d/yyyy h:mm tt}"
        Me.ReportInfo1.Location = CType(resources.GetObject("ReportInfo1.Location"), System.Drawing.PointF)
        Me.ReportInfo1.Name = "ReportInfo1"
        Me.ReportInfo1.Size = New System.Drawing.SizeF(2.8125!, 0.1875!)
        '
        'ReportInfo2
        '
        Me.ReportInfo2.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportInfo2.FormatString = "Page {PageNumber}"
        Me.ReportInfo2.Location = CType(resources.GetObject("ReportInfo2.Location"), System.Drawing.PointF)
        Me.ReportInfo2.Name = "ReportInfo2"
        Me.ReportInfo2.Size = New System.Drawing.SizeF(1.1875!, 0.1875!)
        '
        'Detail1
        '
        Me.Detail1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.txtNum, Me.txtMessage})
        Me.Detail1.Height = 0.2604167!
        Me.Detail1.Name = "Detail1"
        '
        'txtNum
        '
        Me.txtNum.DataField = "Code"
        Me.txtNum.DistinctField = Nothing
        Me.txtNum.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNum.Location = CType(resources.GetObject("txtNum.Location"), System.Drawing.PointF)
        Me.txtNum.Name = "txtNum"
        Me.txtNum.OutputFormat = Nothing
        Me.txtNum.Size = New System.Drawing.SizeF(0.5!, 0.1875!)
        Me.txtNum.Text = Nothing
        '
        'txtMessage
        '
        Me.txtMessage.DataField = "Description"
        Me.txtMessage.DistinctField = Nothing
        Me.txtMessage.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMessage.Location = CType(resources.GetObject("txtMessage.Location"), System.Drawing.PointF)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.OutputFormat = Nothing
        Me.txtMessage.Size = New System.Drawing.SizeF(5.8125!, 0.1875!)
        Me.txtMessage.Text = Nothing
        '
        'PageFooter1
        '
        Me.PageFooter1.Height = 0.25!
        Me.PageFooter1.Name = "PageFooter1"
        '
        'Label3
        '
        Me.Label3.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Center
        Me.Label3.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.HyperLink = Nothing
        Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.PointF)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.SizeF(0.8125!, 0.1875!)
        Me.Label3.Text = "Reporter ID:"
        '
        'Label4
        '
        Me.Label4.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Center
        Me.Label4.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.HyperLink = Nothing
        Me.Label4.Location = CType(resources.GetObject("Label4.Location"), System.Drawing.PointF)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.SizeF(0.8125!, 0.1875!)
        Me.Label4.Text = "Agency:"
        '
        'Label5
        '
        Me.Label5.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Center
        Me.Label5.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.HyperLink = Nothing
        Me.Label5.Location = CType(resources.GetObject("Label5.Location"), System.Drawing.PointF)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.SizeF(0.8125!, 0.1875!)
        Me.Label5.Text = "Year:"
        '
        'Label6
        '
        Me.Label6.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Center
        Me.Label6.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.HyperLink = Nothing
        Me.Label6.Location = CType(resources.GetObject("Label6.Location"), System.Drawing.PointF)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.SizeF(0.8125!, 0.1875!)
        Me.Label6.Text = "Name:"
        '
        'lblLoanNumber
        '
        Me.lblLoanNumber.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Center
        Me.lblLoanNumber.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoanNumber.HyperLink = Nothing
        Me.lblLoanNumber.Location = CType(resources.GetObject("lblLoanNumber.Location"), System.Drawing.PointF)
        Me.lblLoanNumber.Name = "lblLoanNumber"
        Me.lblLoanNumber.Size = New System.Drawing.SizeF(1.0!, 0.1979167!)
        Me.lblLoanNumber.Text = "Loan Number:"
        '
        'GroupHeader1
        '
        Me.GroupHeader1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label3, Me.Label4, Me.Label5, Me.Label6, Me.lblLoanNumber, Me.Label8, Me.txtRID, Me.txtAgency, Me.txtYear, Me.txtName, Me.txtLoanNumber})
        Me.GroupHeader1.Height = 1.46875!
        Me.GroupHeader1.Name = "GroupHeader1"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.HyperLink = Nothing
        Me.Label8.Location = CType(resources.GetObject("Label8.Location"), System.Drawing.PointF)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.SizeF(4.875!, 0.1875!)
        Me.Label8.Text = "Validity, Quality, Syntax, and Local Edit Messages:"
        '
        'txtRID
        '
        Me.txtRID.DistinctField = Nothing
        Me.txtRID.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRID.Location = CType(resources.GetObject("txtRID.Location"), System.Drawing.PointF)
        Me.txtRID.Name = "txtRID"
        Me.txtRID.OutputFormat = Nothing
        Me.txtRID.Size = New System.Drawing.SizeF(1.0!, 0.1979167!)
        Me.txtRID.Text = Nothing
        '
        'txtAgency
        '
        Me.txtAgency.DistinctField = Nothing
        Me.txtAgency.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAgency.Location = CType(resources.GetObject("txtAgency.Location"), System.Drawing.PointF)
        Me.txtAgency.Name = "txtAgency"
        Me.txtAgency.OutputFormat = Nothing
        Me.txtAgency.Size = New System.Drawing.SizeF(1.0!, 0.1979167!)
        Me.txtAgency.Text = Nothing
        '
        'txtYear
        '
        Me.txtYear.DistinctField = Nothing
        Me.txtYear.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYear.Location = CType(resources.GetObject("txtYear.Location"), System.Drawing.PointF)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.OutputFormat = Nothing
        Me.txtYear.Size = New System.Drawing.SizeF(1.0!, 0.1979167!)
        Me.txtYear.Text = Nothing
        '
        'txtName
        '
        Me.txtName.DistinctField = Nothing
        Me.txtName.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = CType(resources.GetObject("txtName.Location"), System.Drawing.PointF)
        Me.txtName.Name = "txtName"
        Me.txtName.OutputFormat = Nothing
        Me.txtName.Size = New System.Drawing.SizeF(5.0625!, 0.1875!)
        Me.txtName.Text = Nothing
        '
        'txtLoanNumber
        '
        Me.txtLoanNumber.DistinctField = Nothing
        Me.txtLoanNumber.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoanNumber.Location = CType(resources.GetObject("txtLoanNumber.Location"), System.Drawing.PointF)
        Me.txtLoanNumber.Name = "txtLoanNumber"
        Me.txtLoanNumber.OutputFormat = Nothing
        Me.txtLoanNumber.Size = New System.Drawing.SizeF(1.0!, 0.1979167!)
        Me.txtLoanNumber.Text = Nothing
        '
        'GroupFooter1
        '
        Me.GroupFooter1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label9})
        Me.GroupFooter1.Height = 0.2604167!
        Me.GroupFooter1.Name = "GroupFooter1"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.HyperLink = Nothing
        Me.Label9.Location = CType(resources.GetObject("Label9.Location"), System.Drawing.PointF)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.SizeF(3.0625!, 0.1875!)
        Me.Label9.Text = "*** End of Report"
        '
        'rptOnlineError
        '
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.Sections.Add(Me.PageHeader1)
        Me.Sections.Add(Me.GroupHeader1)
        Me.Sections.Add(Me.Detail1)
        Me.Sections.Add(Me.GroupFooter1)
        Me.Sections.Add(Me.PageFooter1)
        CType(Me.lblHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblRecordHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportInfo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportInfo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblLoanNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAgency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLoanNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
