Imports MySql.Data.MySqlClient

Public Class MySqlConnFactory

    ' Static method: Call this anywhere -> MySqlConnFactory.Create(...)
    Public Shared Function Create(server As String, port As Integer, dbName As String, user As String, password As String) As MySqlConnection

        ' 1. Build String manually (Cleaner and less error-prone than Builder)
        Dim connStr As String =
            $"Server={server};" &
            $"Port={port};" &
            $"Database={dbName};" &
            $"Uid={user};" &
            $"Pwd={password};" &
            "SslMode=Disabled;" &
            "Allow User Variables=True;"

        ' 2. Return a CLEAN Connection object (No connection open yet!)
        Return New MySqlConnection(connStr)

    End Function

End Class
