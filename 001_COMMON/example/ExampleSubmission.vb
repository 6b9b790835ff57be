Imports System.Data.SqlServerCe

''' <summary>
''' The caller's submission, as this example keeps it: one submission database (data/RID-AG-YEAR.sdf, made from
''' data/template.sdf) with its transmittal row and its loan table LAR.
''' </summary>
Public Class ExampleSubmission
    Inherits classSubmission

    ''' <summary>Transmittal fields stored in the column of the same name; the institution name goes to respname.</summary>
    Private Shared ReadOnly Fields As String() = {"RID", "agencyCode", "year", "taxID", "streetAddress", "city", "state",
                                                  "zipCode", "contactName", "contactPhone", "contactFax", "contactEmail"}

    ''' <summary>
    ''' Opens a new connection to the given .sdf file and returns it already open, so the caller
    ''' must close it; the size limit is passed in the connection string.
    ''' </summary>
    Private Shared Function Open(ByVal file As String) As SqlCeConnection
        Dim cn As New SqlCeConnection("Data Source=" & file & ";Max Database Size = 4000;")
        cn.Open()
        Return cn
    End Function

    ''' <summary>
    ''' Each statement gets its own connection to the submission's Filename, and that connection is
    ''' closed in Finally whether the statement succeeds or not. Any exception is logged and turned
    ''' into False, so callers see a Boolean and never the exception.
    ''' </summary>
    Private Function Execute(ByVal sql As String, ParamArray values As Object()) As Boolean
        Dim cn As SqlCeConnection = Open(CStr(Filename))
        Try
            Dim cmd As SqlCeCommand = cn.CreateCommand()
            cmd.CommandText = sql
            For Each v As Object In values
                ' The parameters are added with empty names, so they bind by position to the "?"
                ' marks in the SQL. values must therefore be in the same order and count as the
                ' marks.
                cmd.Parameters.AddWithValue("", v)
            Next
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            LogError("ExampleSubmission - " & ex.Message)
            Return False
        Finally
            cn.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads the first transmittal row of data/&lt;rid_agency_year&gt;.sdf. If the table has no
    ''' rows, _Transmittal keeps whatever it held before.
    ''' </summary>
    Public Overrides Sub Load(ByVal rid_agency_year As String)
        Dim cn As SqlCeConnection = Open("data/" & rid_agency_year & ".sdf")
        Try
            Dim cmd As SqlCeCommand = cn.CreateCommand()
            cmd.CommandText = "SELECT * FROM transmittal"
            Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.Default)
            If reader.Read() Then
                Dim ts As New classTransmittal
                For Each f As String In Fields
                    ' The name is looked up both as a public field of classTransmittal and as a
                    ' reader column, so each entry of Fields must exist in both places. A DBNull
                    ' column becomes "".
                    GetType(classTransmittal).GetField(f).SetValue(ts, If(IsDBNull(reader(f)), "", reader(f)))
                Next
                ts.institutionName = reader("respname")
                ts.status = CInt(reader("STATUS"))
                _Transmittal = ts
            End If
        Finally
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Values are gathered in column order: the 12 Fields, then respname, then STATUS. That makes
    ''' 14 values, and the INSERT gets 14 "?" marks to match.
    ''' </summary>
    Protected Overrides Function SaveTransmittalToDB() As Boolean
        Dim values As New List(Of Object)
        For Each f As String In Fields
            values.Add(GetType(classTransmittal).GetField(f).GetValue(_Transmittal))
        Next
        values.Add(_Transmittal.institutionName)
        values.Add(CInt(_Transmittal.status).ToString)
        ' AndAlso skips the INSERT when the DELETE fails. The two statements run through Execute
        ' on separate connections, with no transaction joining them.
        Return Execute("DELETE FROM transmittal") AndAlso
            Execute("INSERT INTO transmittal (" & String.Join(", ", Fields) & ", respname, STATUS) VALUES (" &
                    String.Join(", ", Enumerable.Repeat("?", values.Count)) & ")", values.ToArray())
    End Function

    ''' <summary>
    ''' The caller's transmittal edits: each required field left empty gives a validity edit, one "code message" a
    ''' line; a transmittal without edits is Complete.
    ''' </summary>
    Public Overrides Function EditTS(ByVal TS As classTransmittal) As Boolean
        ' Each row holds an edit code, a label and the value to test. An agencyCode of "-1" is
        ' treated as empty.
        Dim required As String(,) = {{"V100", "Respondent ID", TS.RID}, {"V105", "Agency code", If(TS.agencyCode = "-1", "", TS.agencyCode)},
                                     {"V110", "Activity year", TS.year}, {"V115", "Respondent name", TS.institutionName},
                                     {"V120", "City", TS.city}, {"V125", "State", TS.state}, {"V130", "Zip code", TS.zipCode},
                                     {"V135", "Contact name", TS.contactName}}
        ' The edits are cleared first, so calling EditTS again does not add the same messages a
        ' second time.
        TS.validityEdits = ""
        For i As Integer = 0 To required.GetLength(0) - 1
            If required(i, 2) = "" Then TS.validityEdits &= required(i, 0) & " " & required(i, 1) & " is required." & vbLf
        Next
        ' For example, with RID and city both empty, validityEdits is "V100 Respondent ID is
        ' required." and "V120 City is required.", each followed by vbLf, and status becomes
        ' Errors. The function returns True whether or not edits are found.
        TS.status = If(TS.validityEdits = "", classTransmittal.TSStatus.Complete, classTransmittal.TSStatus.Errors)
        Return True
    End Function

    Public Overrides Function SetAllLoansToIncomplete() As Boolean
        ' Having no WHERE clause, this sets the STATUS of every LAR row to the integer text of
        ' Incomplete.
        Return Execute("UPDATE LAR SET STATUS = ?", CInt(classLoan.LoanStatus.Incomplete).ToString)
    End Function

    ' The loan screens are not part of this example: the members below are left empty.
    Public Overrides Function AddLoan(ByRef loan As classLoan) As Boolean
        Return False
    End Function

    Public Overrides Function UpdateLoan(ByVal loanNumber As String, ByRef loan As classLoan) As Boolean
        Return False
    End Function

    Public Overrides Function DeleteLoan(ByVal loanNumber As String, Optional ByVal loanType As String = "") As Boolean
        Return False
    End Function

    Public Overrides Function GetLoanNumberList(Optional ByVal loanType As String = "") As List(Of String)
        ' An empty list is returned rather than Nothing, so a For Each over the result runs zero
        ' times.
        Return New List(Of String)
    End Function

    Public Overrides Function GetLoan(ByVal loanNumber As String, Optional ByVal loanType As String = "") As classLoan
        Return Nothing
    End Function

    Public Overrides Function GetIncompleteLoanList(Optional ByVal loanType As String = "") As List(Of String)
        Return New List(Of String)
    End Function

    Public Overrides Function LoanEdit(ByRef loan As classLoan) As Boolean
        Return False
    End Function

    Public Overrides Function GetEdits() As classLoan
        Return Nothing
    End Function

    Public Overrides Function CheckLoanNumber(ByVal loanNumber As String, Optional ByVal loanType As String = "", Optional ByVal loanRecNum As String = "") As Boolean
        Return False
    End Function

    Public Overrides Function GetLastLoanEntered(Optional ByVal loanType As String = "") As classLoan
        Return Nothing
    End Function
End Class
