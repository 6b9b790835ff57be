' Example caller of the COM-visible connection-string builder: it creates the class by its ProgId,
' as the programs that use it through COM do, and prints the three results of the library's jobs.
Module Program
    Sub Main(args As String())
        Dim builder = CreateObject("WKConnectionStringBuilder.ConnectionStringBuilder")
        Console.WriteLine("SQL Server: " & builder.GetConnectionString("localhost", "wizuser", "secret", "WizData", "False"))
        Console.WriteLine("FoxPro ODBC: " & builder.GetConnectionString("localhost", "wizuser", "secret", "WizData", "False", True, True))
        Console.WriteLine("Provider: " & builder.GetConnectionStringProvider(False))
    End Sub
End Module
