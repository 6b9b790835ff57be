' Stand-in for SQL Server Compact (System.Data.SqlServerCe): only the members that 001 calls. The work is handed
' on to SQLite through Mono's Mono.Data.Sqlite, so a .sdf file here is an SQLite database.
Imports Mono.Data.Sqlite

Public Class SqlCeConnection
    Implements IDisposable

    Private ReadOnly cn As SqliteConnection

    ''' <summary>
    ''' Takes a connection string as SQL Server Compact does ("Data Source=file.sdf;Max Database Size = 4000;").
    ''' Only the data source has an SQLite counterpart; like SQL Server Compact, a missing file is not created.
    ''' </summary>
    Public Sub New(ByVal connectionString As String)
        Dim given As New Common.DbConnectionStringBuilder()
        given.ConnectionString = connectionString
        Dim b As New SqliteConnectionStringBuilder()
        b.DataSource = CStr(given("Data Source"))
        b.FailIfMissing = True
        cn = New SqliteConnection(b.ConnectionString)
    End Sub

    Public ReadOnly Property State As ConnectionState
        Get
            Return cn.State
        End Get
    End Property

    Public Sub Open()
        cn.Open()
    End Sub

    Public Sub Close()
        cn.Close()
    End Sub

    Public Function CreateCommand() As SqlCeCommand
        Return New SqlCeCommand(cn.CreateCommand())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        cn.Dispose()
    End Sub
End Class

Public Class SqlCeCommand
    Private ReadOnly cmd As SqliteCommand
    Private ReadOnly params As SqlCeParameterCollection

    Friend Sub New(ByVal cmd As SqliteCommand)
        Me.cmd = cmd
        params = New SqlCeParameterCollection(cmd.Parameters)
    End Sub

    Public Property CommandText As String
        Get
            Return cmd.CommandText
        End Get
        Set(ByVal value As String)
            cmd.CommandText = value
        End Set
    End Property

    Public ReadOnly Property Parameters As SqlCeParameterCollection
        Get
            Return params
        End Get
    End Property

    Public Function ExecuteScalar() As Object
        Return cmd.ExecuteScalar()
    End Function

    Public Function ExecuteNonQuery() As Integer
        Return cmd.ExecuteNonQuery()
    End Function

    Public Function ExecuteReader(ByVal behavior As CommandBehavior) As SqlCeDataReader
        Return New SqlCeDataReader(cmd.ExecuteReader(behavior))
    End Function
End Class

Public Class SqlCeParameterCollection
    Private ReadOnly list As SqliteParameterCollection

    Friend Sub New(ByVal list As SqliteParameterCollection)
        Me.list = list
    End Sub

    ''' <summary>
    ''' SQL Server Compact binds the ? markers by position, whatever name is given, so the value is added unnamed
    ''' and SQLite binds it to the next ? in the text.
    ''' </summary>
    Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
        Dim p As New SqliteParameter()
        p.Value = value
        list.Add(p)
    End Sub
End Class

Public Class SqlCeDataReader
    Private ReadOnly reader As SqliteDataReader

    Friend Sub New(ByVal reader As SqliteDataReader)
        Me.reader = reader
    End Sub

    Public Function Read() As Boolean
        Return reader.Read()
    End Function

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return reader(name)
        End Get
    End Property
End Class
