' Stand-in for the section-report library (GrapeCity.ActiveReports): a report keeps its sections, controls and data
' source; Run lays them out into a document of pages holding the controls' text, which the Viewer shows and Print
' sends to System.Drawing.Printing. Sizes are in inches.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports.SectionReportModel

Public Class PageSettings
    Public Property PaperHeight As Single = 11.0!
    Public Property PaperWidth As Single = 8.5!
End Class

Public Class SectionCollection
    Inherits List(Of Section)
End Class

''' <summary>One piece of text placed on a page.</summary>
Public Class PageItem
    Public Text As String
    Public Bounds As RectangleF
    Public Font As Font
    Public Alignment As StringAlignment
End Class

Public Class ReportPage
    Public ReadOnly Items As New List(Of PageItem)
End Class

Public Class ReportDocument
    Public Property Name As String = ""
    Public ReadOnly Property Printer As New PrinterSettings
    Public ReadOnly Property Pages As New List(Of ReportPage)
    Public Property PageWidth As Single
    Public Property PageHeight As Single

    ''' <summary>Draws a page with its top left corner at the graphics' origin, scaled to the graphics' units.</summary>
    Public Sub DrawPage(ByVal g As Graphics, ByVal index As Integer, ByVal unitsPerInch As Single)
        For Each item As PageItem In Pages(index).Items
            ' NoClip: Mono's printing graphics report an empty clip, which would hide text drawn in a rectangle.
            Using f As New StringFormat(StringFormatFlags.NoClip)
                f.Alignment = item.Alignment
                Dim b As RectangleF = item.Bounds
                g.DrawString(item.Text, item.Font, Brushes.Black, New RectangleF(b.X * unitsPerInch, b.Y * unitsPerInch, b.Width * unitsPerInch, b.Height * unitsPerInch), f)
            End Using
        Next
    End Sub
End Class

Public Class SectionReport
    Inherits Component

    ''' <summary>Page margin on every side.</summary>
    Private Const Margin As Single = 0.5!

    Public ReadOnly Property Document As New ReportDocument
    Public ReadOnly Property Sections As New SectionCollection
    Public ReadOnly Property PageSettings As New PageSettings
    Public Property DataSource As Object
    Public Property DataMember As String
    ''' <summary>0 for no limit.</summary>
    Public Property MaxPages As Integer
    Friend RunDateTime As Date

    Private page As ReportPage
    Private y As Single
    ''' <summary>Measures text in pixels, the one unit that Mono's MeasureString keeps.</summary>
    Private measure As Graphics

    Public Sub Run()
        Run(False)
    End Sub

    ''' <summary>Lays the report out again: page header and footer on every page, group header and footer once
    ''' around the detail section, which is repeated for each row of the data source (once without one).</summary>
    Public Sub Run(ByVal syncDocument As Boolean)
        RunDateTime = Date.Now
        Document.Pages.Clear()
        Document.PageWidth = PageSettings.PaperWidth
        Document.PageHeight = PageSettings.PaperHeight
        Using bmp As New Bitmap(1, 1)
            measure = Graphics.FromImage(bmp)
            NewPage()
            Place(Of GroupHeader)(Nothing)
            For Each row As DataRow In Rows()
                Place(Of Detail)(row)
            Next
            Place(Of GroupFooter)(Nothing)
            Place(Of PageFooter)(Nothing, PageSettings.PaperHeight - Margin - FooterHeight())
            measure.Dispose()
        End Using
    End Sub

    Private Function Rows() As IEnumerable(Of DataRow)
        Dim table As DataTable = TryCast(DataSource, DataTable)
        If TypeOf DataSource Is DataSet Then table = CType(DataSource, DataSet).Tables(DataMember)
        If table Is Nothing Then Return New DataRow() {Nothing}
        Return table.Rows.Cast(Of DataRow)()
    End Function

    Private Function FooterHeight() As Single
        Return Sections.OfType(Of PageFooter)().Sum(Function(s) s.Height)
    End Function

    Private Sub NewPage()
        If MaxPages > 0 AndAlso Document.Pages.Count >= MaxPages Then
            page = New ReportPage()
        Else
            page = New ReportPage()
            Document.Pages.Add(page)
        End If
        y = Margin
        Place(Of PageHeader)(Nothing)
    End Sub

    ''' <summary>Places each section of type T at the current position (or at top), binding its text boxes to row.</summary>
    Private Sub Place(Of T As Section)(ByVal row As DataRow, Optional ByVal top As Single = -1)
        For Each s As Section In Sections.OfType(Of T)()
            Dim placed As New List(Of PageItem)
            Dim height As Single = s.Height
            For Each c As ARControl In s.Controls
                Dim tb = TryCast(c, SectionReportModel.TextBox)
                If row IsNot Nothing AndAlso tb IsNot Nothing AndAlso tb.DataField <> "" Then tb.Value = row(tb.DataField)
                If Not c.Visible Then Continue For
                Dim item As New PageItem With {.Text = c.PrintedText(Me, Document.Pages.Count), .Font = c.Font, .Alignment = c.Align,
                                               .Bounds = New RectangleF(Margin + c.Location.X, c.Location.Y, c.Size.Width, c.Size.Height)}
                If c.Grows Then item.Bounds.Height = Math.Max(c.Size.Height, measure.MeasureString(item.Text, c.Font, CInt(c.Size.Width * measure.DpiX)).Height / measure.DpiY)
                height = Math.Max(height, item.Bounds.Bottom)
                placed.Add(item)
            Next
            If top < 0 AndAlso Not TypeOf s Is PageHeader AndAlso y + height > PageSettings.PaperHeight - Margin - FooterHeight() Then
                Place(Of PageFooter)(Nothing, PageSettings.PaperHeight - Margin - FooterHeight())
                NewPage()
            End If
            Dim at As Single = If(top < 0, y, top)
            For Each item As PageItem In placed
                item.Bounds.Y += at
                page.Items.Add(item)
            Next
            If top < 0 Then y += height
        Next
    End Sub
End Class

Public Module PrintExtension
    Public Sub Print(ByVal document As ReportDocument)
        Print(document, False, False)
    End Sub

    ''' <summary>
    ''' Prints the pages of a run on the document's printer (the default one when its name is empty); False when the
    ''' print dialog is cancelled.
    ''' </summary>
    Public Function Print(ByVal document As ReportDocument, ByVal showPrintDialog As Boolean, ByVal showProgressDialog As Boolean) As Boolean
        Using pd As New PrintDocument()
            pd.DocumentName = document.Name
            If document.Printer.PrinterName <> "" Then pd.PrinterSettings = document.Printer
            pd.DefaultPageSettings.PaperSize = New PaperSize("Report", CInt(document.PageWidth * 100), CInt(document.PageHeight * 100))
            If showPrintDialog Then
                Using dlg As New PrintDialog()
                    dlg.Document = pd
                    If dlg.ShowDialog() <> DialogResult.OK Then Return False
                End Using
            End If
            If Not showProgressDialog Then pd.PrintController = New StandardPrintController()
            Dim index As Integer = 0
            AddHandler pd.PrintPage, Sub(sender, e)
                                         ' In points, text and shapes land alike under Mono's printing as elsewhere.
                                         e.Graphics.PageUnit = GraphicsUnit.Point
                                         If index < document.Pages.Count Then document.DrawPage(e.Graphics, index, 72)
                                         index += 1
                                         e.HasMorePages = index < document.Pages.Count
                                     End Sub
            pd.Print()
        End Using
        Return True
    End Function
End Module
