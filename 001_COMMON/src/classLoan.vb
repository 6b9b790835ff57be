Public Class classLoan
    Implements ICloneable

    ''' <summary>
    ''' Stored in the database as the integer text of each member (Add = 0 to Exported = 4).
    ''' Reordering changes the meaning of existing rows.
    ''' </summary>
    Public Enum LoanStatus
        Add         'Loan is just being added to the database
        Errors      'Loan has syntax(S), validity(V) or quality(Q) edits
        Complete    'Loan has been given {U}pload status and is ready to be exported
        Incomplete  'Loan is missing information
        Exported    'Loan has been successfully exported
    End Enum

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    Public Function Clone() As classLoan
        ' A shallow copy is independent here because every field is a String or an enum.
        Return CType(Me.MemberwiseClone, classLoan)
    End Function
    Public RecordID As String
    Public status As LoanStatus
    Public loanType As String
    Public loanNumber As String
    Public loanAmount As String
    Public actionTakenType As String
    Public actionTakenDate As String
    Public msa As String
    Public state As String
    Public county As String
    Public tract As String
    Public validityEdits As String = ""
    Public qualityEdits As String = ""
    Public syntaxEdits As String = ""
    Public localEdits As String = ""

    Public Shared Operator =(ByVal lhs As classLoan, ByVal rhs As classLoan) As Boolean
        ' Equality considers only loanNumber; loanType and all other fields are ignored. A Nothing
        ' operand throws, so test for Nothing with Is.
        Return lhs.loanNumber = rhs.loanNumber
    End Operator

    Public Shared Operator <>(ByVal lhs As classLoan, ByVal rhs As classLoan) As Boolean
        Return Not (lhs = rhs)
    End Operator
End Class
