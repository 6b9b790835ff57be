' Stand-in for the section-report library (GrapeCity.ActiveReports): the sections and controls that the reports of
' 001 and 002 lay out, keeping what their designer code sets. Sizes and locations are in inches.
Imports System.ComponentModel

Namespace Document.Section
    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum
End Namespace

Namespace SectionReportModel

    Public MustInherit Class ARControl
        Implements ISupportInitialize

        Public Property Name As String
        Public Property Location As PointF
        Public Property Size As SizeF
        Public Property Font As Font = New Font("Times New Roman", 10.0!)
        Public Property Visible As Boolean = True

        ''' <summary>The text that the control shows on the given page of a run.</summary>
        Friend MustOverride Function PrintedText(ByVal report As SectionReport, ByVal pageNumber As Integer) As String

        Friend Overridable ReadOnly Property Align As StringAlignment
            Get
                Return StringAlignment.Near
            End Get
        End Property

        Friend Overridable ReadOnly Property Grows As Boolean
            Get
                Return False
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class Label
        Inherits ARControl

        Public Property Text As String
        Public Property HyperLink As String
        Public Property Alignment As Document.Section.TextAlignment

        Friend Overrides Function PrintedText(ByVal report As SectionReport, ByVal pageNumber As Integer) As String
            Return Text
        End Function

        Friend Overrides ReadOnly Property Align As StringAlignment
            Get
                Return CType(Alignment, StringAlignment)
            End Get
        End Property
    End Class

    Public Class TextBox
        Inherits ARControl

        Public Property Text As String
        Public Property Value As Object
        Public Property DataField As String
        Public Property DistinctField As String
        Public Property OutputFormat As String
        Public Property CanGrow As Boolean = True

        Friend Overrides Function PrintedText(ByVal report As SectionReport, ByVal pageNumber As Integer) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return Text
            If OutputFormat <> "" AndAlso TypeOf Value Is IFormattable Then Return CType(Value, IFormattable).ToString(OutputFormat, Nothing)
            Return Value.ToString()
        End Function

        Friend Overrides ReadOnly Property Grows As Boolean
            Get
                Return CanGrow
            End Get
        End Property
    End Class

    ''' <summary>Shows the run's date and time and the page number through a FormatString such as
    ''' "{RunDateTime:M/d/yyyy h:mm tt}" or "Page {PageNumber}".</summary>
    Public Class ReportInfo
        Inherits ARControl

        Public Property FormatString As String

        Friend Overrides Function PrintedText(ByVal report As SectionReport, ByVal pageNumber As Integer) As String
            Dim s As String = If(FormatString, "")
            ' Only {PageNumber} and {RunDateTime} are replaced in this stub; other ActiveReports
            ' tokens such as {PageCount} stay in the output as literal text.
            s = s.Replace("{PageNumber}", pageNumber.ToString())
            Dim m = Text.RegularExpressions.Regex.Match(s, "\{RunDateTime(:([^}]*))?\}")
            If m.Success Then s = s.Replace(m.Value, report.RunDateTime.ToString(If(m.Groups(2).Value = "", "G", m.Groups(2).Value)))
            Return s
        End Function
    End Class

    Public Class ControlCollection
        Inherits List(Of ARControl)
    End Class

    Public MustInherit Class Section
        Public Property Name As String
        Public Property Height As Single
        Public ReadOnly Property Controls As New ControlCollection
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
    End Class

End Namespace
