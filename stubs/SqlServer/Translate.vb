' Part of the SQL Server stand-in: turns the T-SQL forms that Assist.exe's own SQL uses into
' PostgreSQL, and PostgreSQL's errors and names back into SQL Server's. YEAR, MONTH, ISNUMERIC,
' IsInt, DATENAME_MONTH, DATEDIFF_DAY and + between strings are functions and an operator that
' evraro.sql creates.
Imports Npgsql

Friend Module Translate
    Private Const Options As RegexOptions = RegexOptions.IgnoreCase

    Public Function ToPostgres(sql As String) As String
        Dim s = Regex.Replace(sql, "\bSET\s+\w+\s+(ON|OFF)\b\s*;?", "", Options)
        s = Regex.Replace(s, "\[([^\]]+)\]", "$1")
        s = Regex.Replace(s, "\bdbo\s*\.\s*", "", Options)
        s = Regex.Replace(s, "\bISNULL\s*\(", "COALESCE(", Options)
        s = Regex.Replace(s, "\bCONVERT\s*\(\s*(\w+(?:\s*\(\s*\d+\s*\))?)\s*,\s*([\w\.\s]+?)\s*\)", "CAST($2 AS $1)", Options)
        s = Regex.Replace(s, "\bDATENAME\s*\(\s*MONTH\s*,", "DATENAME_MONTH(", Options)
        s = Regex.Replace(s, "\bDATEDIFF\s*\(\s*DAY\s*,", "DATEDIFF_DAY(", Options)
        ' SQL Server reads "2025ORDER BY" as a number and a keyword; PostgreSQL needs the space.
        s = Regex.Replace(s, "'[^']*'|\b\d+(?=[A-Za-z_])", Function(m) If(m.Value.StartsWith("'"), m.Value, m.Value & " "))
        ' ALTER VIEW replaces the view whatever its columns were.
        Dim alter = Regex.Match(s, "^\s*ALTER\s+VIEW\s+([\w\.]+)", Options)
        If alter.Success Then s = "DROP VIEW IF EXISTS " & alter.Groups(1).Value & "; CREATE VIEW" & s.Substring(alter.Index + alter.Length - alter.Groups(1).Length - 1)
        Return s.Trim()
    End Function

    ''' <summary>
    ''' PostgreSQL gives names in lower case: the name takes the spelling the query wrote it in,
    ''' else upper case, as Evraro's names are.
    ''' </summary>
    Public Function ColumnName(name As String, sql As String) As String
        For Each m As Match In Regex.Matches(sql, "\b" & Regex.Escape(name) & "\b", Options)
            If m.Value <> m.Value.ToLowerInvariant() Then Return m.Value
        Next
        Return name.ToUpperInvariant()
    End Function

    Public Function ErrorNumber(ex As PostgresException) As Integer
        Select Case ex.SqlState
            Case "42P07" : Return 2714
            Case "42P01" : Return 208
            Case "42703" : Return 207
            Case "23505" : Return 2627
            Case Else : Return 50000
        End Select
    End Function

    Public Function ErrorMessage(ex As PostgresException) As String
        Select Case ex.SqlState
            Case "42P07" : Return "There is already an object named '" & Regex.Match(ex.MessageText, """([^""]+)""").Groups(1).Value.ToUpperInvariant() & "' in the database."
            Case "42P01" : Return "Invalid object name '" & Regex.Match(ex.MessageText, """([^""]+)""").Groups(1).Value.ToUpperInvariant() & "'."
            Case Else : Return ex.MessageText
        End Select
    End Function
End Module
