<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class rptInstructions
    Inherits GrapeCity.ActiveReports.SectionReport

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rptInstructions))
		Me.PageHeader1 = New GrapeCity.ActiveReports.SectionReportModel.PageHeader
		Me.Detail1 = New GrapeCity.ActiveReports.SectionReportModel.Detail
		Me.tbMessage = New GrapeCity.ActiveReports.SectionReportModel.TextBox
		Me.PageFooter1 = New GrapeCity.ActiveReports.SectionReportModel.PageFooter
		CType(Me.tbMessage, System.ComponentModel.ISupportInitialize).BeginInit()
		'
		'PageHeader1
		'
		Me.PageHeader1.Height = 0.25!
		Me.PageHeader1.Name = "PageHeader1"
		'
		'Detail1
		'
		Me.Detail1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.tbMessage})
		Me.Detail1.Height = 7.53125!
		Me.Detail1.Name = "Detail1"
		'
		'tbMessage
		'
		Me.tbMessage.CanGrow = False
		Me.tbMessage.DistinctField = Nothing
		Me.tbMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbMessage.Location = CType(resources.GetObject("tbMessage.Location"), System.Drawing.PointF)
		Me.tbMessage.Name = "tbMessage"
		Me.tbMessage.OutputFormat = Nothing
		Me.tbMessage.Size = New System.Drawing.SizeF(5.875!, 6.875!)
		Me.tbMessage.Text = "TextBox1"
		'
		'PageFooter1
		'
		Me.PageFooter1.Height = 0.25!
		Me.PageFooter1.Name = "PageFooter1"
		'
		'rptInstructions
		'
		Me.PageSettings.PaperHeight = 11.0!
		Me.PageSettings.PaperWidth = 8.5!
		Me.Sections.Add(Me.PageHeader1)
		Me.Sections.Add(Me.Detail1)
		Me.Sections.Add(Me.PageFooter1)
		CType(Me.tbMessage, System.ComponentModel.ISupportInitialize).EndInit()

	End Sub
    Private WithEvents PageHeader1 As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    Private WithEvents Detail1 As GrapeCity.ActiveReports.SectionReportModel.Detail
    Private WithEvents PageFooter1 As GrapeCity.ActiveReports.SectionReportModel.PageFooter
    Friend WithEvents tbMessage As GrapeCity.ActiveReports.SectionReportModel.TextBox
End Class
