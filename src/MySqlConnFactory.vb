Imports MySql.Data.MySqlClient

Public Class MySqlConnFactory

    ' Static method: Call this anywhere -> MySqlConnFactory.Create(...)
    Public Shared Function Create(server As String, port As Integer, dbName As String, user As String, password As String) As MySqlConnection

        ' 1. The builder quotes each value, so a ";", "=" or quote in one stays in that value
        Dim connStr As String = New MySqlConnectionStringBuilder With {
            .Server = server,
            .Port = CUInt(port),
            .Database = dbName,
            .UserID = user,
            .Password = password,
            .SslMode = MySqlSslMode.Required,
            .AllowUserVariables = True}.ConnectionString

        ' 2. Return a CLEAN Connection object (No connection open yet!)
        Return New MySqlConnection(connStr)

    End Function

End Class
