' Stand-in for the section-report library's preview control: shows the pages of its document one under the other.
Namespace Viewer.Win

    Public Class SidebarPanel
        Public Property ContextMenu As ContextMenu
        Public Property Width As Integer
    End Class

    Public Class ViewerSidebar
        Public Property Width As Integer
        Public ReadOnly Property ParametersPanel As New SidebarPanel
        Public ReadOnly Property SearchPanel As New SidebarPanel
        Public ReadOnly Property ThumbnailsPanel As New SidebarPanel
        Public ReadOnly Property TocPanel As New SidebarPanel
    End Class

    Public Class Viewer
        Inherits ScrollableControl

        Private Const Gap As Integer = 10
        Private _document As ReportDocument

        Public Property CurrentPage As Integer
        ''' <summary>
        ''' CurrentPage, MultiplePageCols, MultiplePageRows and PreviewPages are only stored in this
        ''' stub, and OnPaint always stacks every page in a single column, whereas the library's
        ''' viewer uses these settings to choose and lay out the pages it shows.
        ''' </summary>
        Public Property MultiplePageCols As Integer
        Public Property MultiplePageRows As Integer
        Public Property PreviewPages As Integer
        Public ReadOnly Property Sidebar As New ViewerSidebar

        Public Sub New()
            AutoScroll = True
            DoubleBuffered = True
        End Sub

        Public Property Document As ReportDocument
            Get
                Return _document
            End Get
            Set(ByVal value As ReportDocument)
                _document = value
                Invalidate()
            End Set
        End Property

        Private Function PageSize() As Size
            Using g As Graphics = CreateGraphics()
                Return New Size(CInt(_document.PageWidth * g.DpiX), CInt(_document.PageHeight * g.DpiY))
            End Using
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _document Is Nothing OrElse _document.Pages.Count = 0 Then Return
            Dim size As Size = PageSize()
            AutoScrollMinSize = New Size(size.Width + 2 * Gap, _document.Pages.Count * (size.Height + Gap) + Gap)
            For i As Integer = 0 To _document.Pages.Count - 1
                Dim top As Integer = AutoScrollPosition.Y + Gap + i * (size.Height + Gap)
                Dim left As Integer = AutoScrollPosition.X + Gap
                e.Graphics.ResetTransform()
                e.Graphics.FillRectangle(Brushes.White, left, top, size.Width, size.Height)
                e.Graphics.DrawRectangle(Pens.Gray, left, top, size.Width, size.Height)
                e.Graphics.TranslateTransform(left, top)
                _document.DrawPage(e.Graphics, i, e.Graphics.DpiX)
            Next
        End Sub
    End Class

End Namespace
