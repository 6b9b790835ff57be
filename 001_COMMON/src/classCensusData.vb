' Looks up names in a SQL Server Compact census database and builds display lists of states,
' counties, MSAs and tract income levels from it. Each method opens its own connection to the file
' at classDESApp.submission.CensusFilename, runs one query with positional ? parameters, and
' closes the connection in Finally; TestAccess instead uses the first file in a "census" folder.
' The shared methods return one name, and the instance methods return lists of fixed-width
' strings. A missing file yields the method's empty starting value without logging, while an
' exception is logged through classSubmission.LogError and usually yields Nothing. No method in
' the class reads the shared locType field.
Imports System.IO
Imports System.Data.SqlServerCe

Public Class classCensusData

    ''' <summary>
    ''' Location kinds numbered 0 to 2; the class stores the chosen kind in locType but none of its
    ''' queries branch on it.
    ''' </summary>
    Public Enum locationType
        MSA = 0
        State = 1
        County = 2
    End Enum
    Public Shared locType As locationType
    ''' <summary>
    ''' Returns True only if the probe query runs without throwing; the scalar it reads is
    ''' discarded, so a query matching no row still counts as success.
    ''' </summary>
    Public Shared Function TestAccess() As Boolean
        Dim sdfFile As String
        ' Directory.GetFiles resolves "census" against the current working directory. A missing
        ' folder or an empty one makes this line throw, and because it sits before the Try, that
        ' exception reaches the caller instead of being logged.
        sdfFile = Directory.GetFiles("census")(0)
        Dim census As New SqlCeConnection("Data Source=" & sdfFile & "; Max Database Size = 4000;")

        Try
            Dim cmd As SqlCeCommand = census.CreateCommand
            ' The probe only needs the State table to exist and be queryable; whatever the row
            ' holds is irrelevant.
            cmd.CommandText = "Select Name from State Where State_Code = 01"
            census.Open()

            Dim nada As String = cmd.ExecuteScalar

        Catch ex As Exception
            classSubmission.LogError("TestAccess in classCensusData failed - " & ex.Message)
            Return False
        Finally
            ' Close runs on both the success and the failure paths, and closing a connection that
            ' never opened does nothing.
            census.Close()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns an MSA name for a code, "" when the file is missing or no row matches, and Nothing
    ''' when the query throws, so callers can tell a miss from a failure.
    ''' </summary>
    Public Shared Function GetMSAName(ByVal MSA As String) As String
        Dim MSAName As String = ""

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                Dim cmd As SqlCeCommand = census.CreateCommand
                ' "NA" is the no-MSA marker; its name comes from the StateCountyMSANames row with
                ' MSA_Code 00000, because the MSA table is not queried for it.
                If MSA = "NA" Then
                    cmd.CommandText = "Select MSAName from StateCountyMSANames where MSA_Code = 00000"
                Else
                    cmd.CommandText = "Select Name from MSA Where MSA_Code = ?"
                    ' Binding uses the ? position, not the parameter name, so each AddWithValue
                    ' call must follow the order of the ? marks in the SQL.
                    cmd.Parameters.AddWithValue("msa", MSA)
                End If

                census.Open()
                MSAName = cmd.ExecuteScalar
                ' ExecuteScalar gives Nothing when no row matches; turning that into "" keeps
                ' Nothing reserved for the exception path.
                If MSAName Is Nothing Then MSAName = ""
            Else

                Return MSAName
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetMSAName in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            census.Close()
        End Try

        Return MSAName

    End Function

    ''' <summary>
    ''' Same pattern as GetMSAName: the state code string, such as "06", is bound to the single ?
    ''' and the first matching Name is returned.
    ''' </summary>
    Public Shared Function GetStateName(ByVal state As String) As String
        Dim StateName As String = ""

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                Dim cmd As SqlCeCommand = census.CreateCommand
                cmd.CommandText = "Select Name from State Where State_Code = ?"
                cmd.Parameters.AddWithValue("state", state)

                census.Open()
                StateName = cmd.ExecuteScalar
                If StateName Is Nothing Then StateName = ""
            Else

                Return StateName
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetStateName in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            census.Close()
        End Try

        Return StateName

    End Function

    ''' <summary>
    ''' Needs both codes, because the query filters on County_Code and State_Code together. County
    ''' is added first and state second to match the order "County_Code = ? and State_Code = ?";
    ''' swapping the calls would bind each value to the other column.
    ''' </summary>
    Public Shared Function GetCountyName(ByVal state As String, ByVal county As String) As String
        Dim CountyName As String = ""

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                Dim cmd As SqlCeCommand = census.CreateCommand
                cmd.CommandText = "Select Name from County Where County_Code = ? and State_Code = ?"
                cmd.Parameters.AddWithValue("county", county)
                cmd.Parameters.AddWithValue("state", state)

                census.Open()
                CountyName = cmd.ExecuteScalar
                If CountyName Is Nothing Then CountyName = ""
            Else

                Return CountyName
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetCountyName in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            census.Close()
        End Try

        Return CountyName

    End Function

    ''' <summary>
    ''' Resolves a county name through the combined StateCountyMSANames table using the county and
    ''' MSA codes; if several rows match, ExecuteScalar takes the first column of the first row.
    ''' </summary>
    Public Shared Function GetCountyNameByMSA(ByVal msa As String, ByVal county As String) As String
        Dim CountyName As String = ""

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                Dim cmd As SqlCeCommand = census.CreateCommand
                cmd.CommandText = "Select CountyName from StateCountyMSANames Where County_Code = ? and MSA_Code = ?"
                cmd.Parameters.AddWithValue("county", county)
                cmd.Parameters.AddWithValue("msa", msa)

                census.Open()
                CountyName = cmd.ExecuteScalar
                If CountyName Is Nothing Then CountyName = ""
            Else

                Return CountyName
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetCountyNameByMSA in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            census.Close()
        End Try

        Return CountyName

    End Function

    ''' <summary>
    ''' Returns "CountyName;MSA_Code;MSAName" for a county. For example, a row with county X, MSA
    ''' 12345 and MSA name Y gives "X;12345;Y". Unlike its siblings it returns "" rather than
    ''' Nothing on an exception, so failure and no match look the same.
    ''' </summary>
    Public Shared Function GetCountyandMSA(ByVal state As String, ByVal county As String) As String
        Dim Results As String = ""

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                Dim cmd As SqlCeCommand = census.CreateCommand
                cmd.CommandText = "Select County_Code, CountyName, MSA_Code, MSAName from StateCountyMSANames Where County_Code = ? and State_Code = ?"
                cmd.Parameters.AddWithValue("county", county)
                cmd.Parameters.AddWithValue("state", state)

                census.Open()
                ' CloseConnection ties the connection to the reader; the Finally block still
                ' closes the connection directly, because the reader is never closed here.
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                ' Each row overwrites Results instead of appending to it, so when a county maps to
                ' several MSAs only the last row read is returned.
                While reader.Read
                    Results = reader("CountyName") + ";" + reader("MSA_Code") + ";" + reader("MSAName")
                End While
                If Results Is Nothing Then Results = ""
            Else

                Return Results
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetCountyandMSA in classCensusData failed - " & ex.Message)
            Return ""
        Finally
            census.Close()
        End Try

        Return Results

    End Function

    ''' <summary>
    ''' Despite the name, returns an income-level label derived from the tract's Income_Code in the
    ''' Census table. It returns "" when the file is missing or no tract matches, and Nothing when
    ''' the query throws.
    ''' </summary>
    Public Shared Function GetTractName(ByVal msa As String, ByVal state As String, ByVal county As String, ByVal tract As String) As String
        Dim ICode As String = ""
        Dim TractName As String = ""

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then

                ' Callers pass "NA" for no MSA, but the Census table stores that case as 00000, so
                ' the value is translated before binding.
                If msa = "NA" Then msa = "00000"
                Dim cmd As SqlCeCommand = census.CreateCommand
                cmd.CommandText = "Select Income_Code from Census Where County_Code = ? and State_Code = ? and MSA_Code = ? and Tract_Code = ?"
                cmd.Parameters.AddWithValue("county", county)
                cmd.Parameters.AddWithValue("state", state)
                cmd.Parameters.AddWithValue("msa", msa)
                cmd.Parameters.AddWithValue("tract", tract)

                census.Open()
                ICode = cmd.ExecuteScalar
                ' Returning inside the Try still runs Finally, so the connection is closed before
                ' the empty label goes back.
                If ICode Is Nothing Then Return TractName

            Else

                Return TractName
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetTractName in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            census.Close()
        End Try

        ' ICode is a String compared with Integer cases, so VB converts it to a number for each
        ' test: "2" and "02" both give "Moderate Income", "9" gives the no-income-info label, and
        ' an unlisted value such as "5" gives "". A non-numeric code would throw here, outside the
        ' Try, so the exception reaches the caller.
        Select Case ICode
            Case 0
                TractName = "Income Not Available"
            Case 1
                TractName = "Low Income"
            Case 2
                TractName = "Moderate Income"
            Case 3
                TractName = "Middle Income"
            Case 4
                TractName = "Upper Income"
            Case 9
                TractName = "TRACT OK/NO INC. INFO AVAIL."
            Case Else
                TractName = ""
        End Select

        Return TractName

    End Function

    ''' <summary>
    ''' Instance method listing every county of a state for selection lists. An entry is the 3-digit
    ''' county code, two spaces, a 5-character MSA field, two spaces and the county name, with ",  "
    ''' and the MSA name added for real MSAs. County 1 in MSA 12345 gives "001  12345  Name,
    ''' MSAName"; in MSA 00000 it gives "001  NA     Name".
    ''' </summary>
    Public Function GetCountiesByState(ByVal state As String) As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT County_Code, CountyName, MSA_Code, MSAName from StateCountyMSANames Where State_Code = ? Order By County_Code"
        cmd.Parameters.AddWithValue("state_code", state)

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read
                    ' use format in convertDESX300 for service areas
                    If reader("MSA_Code") = "00000" Then
                        retval.Add((reader("County_Code").ToString.PadLeft(3, "0") & "  " & "NA".PadRight(5, " ") & "  ") & reader("CountyName"))
                    Else
                        retval.Add((reader("County_Code").ToString.PadLeft(3, "0") & "  " & reader("MSA_Code").ToString.PadLeft(5, "0") & "  ") & reader("CountyName") & ",  " & reader("MSAName"))
                    End If
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetCountiesByState in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            ' While the reader is still open, CloseConnection has not yet fired, so the connection
            ' is normally still Open here and this check closes it; on the missing-file path it
            ' was never opened.
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Lists the counties of one MSA with their state. The inner join to State drops any county
    ''' whose State_Code has no State row. An entry reads "CCC  SS  County,  StateName", or "CCC  NA
    ''' County" when the state code is "00".
    ''' </summary>
    Public Function GetCountiesByMSA(ByVal msa As String) As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT a.County_Code, a.CountyName, a.State_Code, b.Name from StateCountyMSANames a JOIN State b ON (a.State_Code = b.State_Code) Where MSA_Code = ? Order By County_Code"
        cmd.Parameters.AddWithValue("msa_code", msa)

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read
                    ' use format in convertDESX300 for service areas
                    If reader("State_Code") = "00" Then
                        retval.Add(reader("County_Code").ToString.PadLeft(3, "0") & "  NA  " & reader("CountyName"))
                    Else
                        retval.Add(reader("County_Code").ToString.PadLeft(3, "0") & "  " & reader("State_Code").ToString.PadLeft(2, "0") & "  " & reader("CountyName") & ",  " & reader("Name"))
                    End If
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetCountiesByState in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Same output format as GetCountiesByState, narrowed to counties that match both the state and
    ''' the MSA; the two AddWithValue calls follow the order of the ? marks, state first.
    ''' </summary>
    Public Function GetCountiesByStateMSA(ByVal state As String, ByVal msa As String) As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT County_Code, CountyName, MSA_Code, MSAName from StateCountyMSANames Where State_Code = ? and MSA_Code = ? Order By County_Code"
        cmd.Parameters.AddWithValue("state_code", state)
        cmd.Parameters.AddWithValue("msa", msa)

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read
                    ' use format in convertDESX300 for service areas
                    If reader("MSA_Code") = "00000" Then
                        retval.Add((reader("County_Code").ToString.PadLeft(3, "0") & "  " & "NA".PadRight(5, " ") & "  ") & reader("CountyName"))
                    Else
                        retval.Add((reader("County_Code").ToString.PadLeft(3, "0") & "  " & reader("MSA_Code").ToString.PadLeft(5, "0") & "  ") & reader("CountyName") & ",  " & reader("MSAName"))
                    End If
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetCountiesByStateMSA in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Lists every state as "SS - Name", where the code is padded to two digits; for example, code
    ''' 6 becomes "06 - Name". This separator is " - ", unlike the two spaces GetStateByMSA uses, so
    ''' parsers must know which list an entry came from.
    ''' </summary>
    Public Function GetAllStates() As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT State_Code, Name from State Order By State_Code"

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read()
                    ' for service areas to prevent issue with conversion from TAT
                    retval.Add(reader("State_Code").ToString.PadLeft(2, "0") & " - " & reader("Name"))
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetAllStates in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Lists the states that hold at least one county of the MSA. DISTINCT over the join collapses
    ''' the repeats that arise when an MSA has several counties in one state.
    ''' </summary>
    Public Function GetStateByMSA(ByVal msa As String) As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT s.State_Code, s.Name from State s JOIN StateCountyMSANames m ON (s.State_Code = m.State_Code) Where m.MSA_Code = ? Order By s.State_Code"
        cmd.Parameters.AddWithValue("msa", msa)

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read()
                    ' for service areas to prevent issue with conversion from TAT
                    retval.Add(reader("State_Code").ToString.PadLeft(2, "0") & "  " & reader("Name"))
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetStateByMSA in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Lists every MSA as "CCCCC  Name", or as a bare "NA" for the no-MSA code. DISTINCT covers
    ''' both code and name, so if 00000 rows carry different MSAName values, "NA" appears once per
    ''' distinct name.
    ''' </summary>
    Public Function GetAllMSAs() As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT MSA_Code, MSAName from StateCountyMSANames Order By MSA_Code"

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read
                    ' Padding before the comparison means a code read back as 0 or "0" is still
                    ' recognised as the no-MSA code.
                    If reader("MSA_Code").ToString.PadLeft(5, "0") = "00000" Then
                        retval.Add("NA")
                    Else
                        retval.Add(reader("MSA_Code").ToString.PadLeft(5, "0") & "  " & reader("MSAName"))
                    End If
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetAllMSAs in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Same formatting as GetAllMSAs, restricted to MSAs that have counties in the given state; a
    ''' state with non-MSA counties gets an "NA" entry.
    ''' </summary>
    Public Function GetMSAByState(ByVal state As String) As List(Of String)
        Dim retval As New List(Of String)

        Dim census As New SqlCeConnection("Data Source=" + classDESApp.submission.CensusFilename + "; Max Database Size = 4000;")
        Dim cmd As SqlCeCommand = census.CreateCommand
        cmd.CommandText = "Select DISTINCT MSA_Code, MSAName from StateCountyMSANames Where State_Code = ? Order By MSA_Code"
        cmd.Parameters.AddWithValue("state", state)

        Try
            If IO.File.Exists(classDESApp.submission.CensusFilename) Then
                census.Open()
                Dim reader As SqlCeDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                While reader.Read
                    If reader("MSA_Code").ToString.PadLeft(5, "0") = "00000" Then
                        retval.Add("NA")
                    Else
                        retval.Add(reader("MSA_Code").ToString.PadLeft(5, "0") & "  " & reader("MSAName"))
                    End If
                End While

            Else
                Return retval
            End If
        Catch ex As Exception
            classSubmission.LogError(" GetMSAByState in classCensusData failed - " & ex.Message)
            Return Nothing
        Finally
            If census.State = ConnectionState.Open Then census.Close()
        End Try

        Return retval

    End Function

End Class
