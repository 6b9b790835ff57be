''' <summary>
''' Holds one submission's transmittal record: identifying fields, institution and parent contact
''' details, a loan count, edit strings and a status. Clone returns a shallow copy, so the
''' Transmittal property can hand callers a copy to modify. Equality compares only agencyCode, RID
''' and year, the same three values classSubmission joins to build the submission's file name.
''' </summary>
Public Class classTransmittal
    Implements ICloneable

#Region "Enumerations"
    ''' <summary>
    ''' Values are explicit and not contiguous (4, 6 and 8 are unused), so casts from stored codes
    ''' must use these numbers.
    ''' </summary>
    Public Enum AgencyCD
        OCC = 1
        FRS = 2
        FDIC = 3
        NCUA = 5
        HUD = 7
        CFPB = 9
    End Enum

    ''' <summary>
    ''' Order matches classLoan.LoanStatus, so classExport can compare both as integers: Complete is
    ''' 2 and Exported is 4 in each.
    ''' </summary>
    Public Enum TSStatus
        Add         'Transmittal is just being added to the database
        Errors      'Transmittal has syntax(S), validity(V) or quality(Q) edits
        Complete    'Transmittal has been given {U}pload status and is ready to be exported
        Incomplete  'Transmittal is missing information
        Exported    'Transmittal has been successfully exported
    End Enum
#End Region

    Public status As TSStatus
    Public RID As String
    Public agencyCode As String
    Public year As String
    Public taxID As String
    Public institutionName As String
    Public streetAddress As String
    Public city As String
    Public state As String
    Public zipCode As String
    Public contactName As String
    Public contactPhone As String
    Public contactFax As String
    Public contactEmail As String
    Public parentName As String
    Public parentStreet As String
    Public parentCity As String
    Public parentState As String
    Public parentZipCode As String
    Public numLARs As Integer = 0
    Public validityEdits As String = ""
    Public qualityEdits As String = ""
    Public syntaxEdits As String = ""
    Public localEdits As String = ""

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    Public Function Clone() As classTransmittal
        Return CType(Me.MemberwiseClone, classTransmittal)
    End Function

    ''' <summary>
    ''' Fields of both operands are read directly, so a Nothing operand raises
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Operator =(ByVal lhs As classTransmittal, ByVal rhs As classTransmittal) As Boolean
        Return lhs.agencyCode = rhs.agencyCode AndAlso _
            lhs.RID = rhs.RID AndAlso _
            lhs.year = rhs.year
    End Operator

    Public Shared Operator <>(ByVal lhs As classTransmittal, ByVal rhs As classTransmittal) As Boolean
        Return Not (lhs = rhs)
    End Operator
End Class
