' Part of the SQL Server stand-in: turns the T-SQL forms that AppAssist.exe's own SQL uses into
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
        s = Convert(s)
        ' A date written into the SQL text is read month first, as SQL Server's default language does.
        s = Regex.Replace(s, "'(\d{1,2})/(\d{1,2})/(\d{4})'", "'$3-$1-$2'")
        ' SQL Server turns the text of "CASE WHEN IsInt(x) = 1 THEN x ELSE 0" into a number by itself.
        s = Regex.Replace(s, "((?:IsInt|ISNUMERIC)\s*\(\s*(CAST\((?:[^()]|\([^()]*\))*\)|[\w\.]+)\s*\)\s*=\s*1\s+THEN\s+)\2(?!\w)", "$1CAST($2 AS INT)", Options)
        ' SQL Server reads '' as 0 beside a number: Evraro's codes (..._CODE) are numbers.
        s = Regex.Replace(s, "\b(\w+_CODE)\s*<>\s*''", "$1 <> 0", Options)
        s = Regex.Replace(s, "\bDATENAME\s*\(\s*MONTH\s*,", "DATENAME_MONTH(", Options)
        s = Regex.Replace(s, "\bDATEDIFF\s*\(\s*DAY\s*,", "DATEDIFF_DAY(", Options)
        ' SQL Server reads "2025ORDER BY" as a number and a keyword; PostgreSQL needs the space.
        s = Regex.Replace(s, "'[^']*'|\b\d+(?=[A-Za-z_])", Function(m) If(m.Value.StartsWith("'"), m.Value, m.Value & " "))
        s = UnionOrderBy(s)
        ' ALTER VIEW replaces the view whatever its columns were.
        Dim alter = Regex.Match(s, "^\s*ALTER\s+VIEW\s+([\w\.]+)", Options)
        If alter.Success Then s = "DROP VIEW IF EXISTS " & alter.Groups(1).Value & "; CREATE VIEW" & s.Substring(alter.Index + alter.Length - alter.Groups(1).Length - 1)
        Return s.Trim()
    End Function

    ''' <summary>
    ''' SQL Server lets the ORDER BY of a UNION name a column of the first SELECT by its own name when
    ''' that SELECT gives it another; PostgreSQL knows only the new name.
    ''' </summary>
    Private Function UnionOrderBy(s As String) As String
        Dim order = Regex.Match(s, "\bORDER\s+BY\s+([\w\s,\.]+)$", Options)
        If Not order.Success OrElse Not Regex.IsMatch(s, "\bUNION\b", Options) Then Return s
        Dim first = Regex.Match(s, "^\s*SELECT\s+(.*?)\bFROM\b", Options Or RegexOptions.Singleline).Groups(1).Value
        Dim names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each m As Match In Regex.Matches(first, "(?:^|,)\s*(\w+)\s+AS\s+(\w+)\s*(?=,|$)", Options)
            names(m.Groups(1).Value) = m.Groups(2).Value
        Next
        Dim list = Regex.Replace(order.Groups(1).Value, "\b\w+\b", Function(m) If(names.ContainsKey(m.Value), names(m.Value), m.Value))
        Return s.Substring(0, order.Groups(1).Index) & list
    End Function

    ''' <summary>CONVERT(type, expression) becomes CAST(expression AS type), the expression up to its closing parenthesis.</summary>
    Private ReadOnly ConvertStart As New Regex("\bCONVERT\s*\(\s*(\w+(?:\s*\(\s*\d+\s*(?:,\s*\d+\s*)?\))?)\s*,", Options)

    Private Function Convert(s As String) As String
        Dim m = ConvertStart.Match(s)
        Do While m.Success
            Dim depth = 1
            Dim i = m.Index + m.Length
            Do While depth > 0
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then depth -= 1
                i += 1
            Loop
            Dim expression = s.Substring(m.Index + m.Length, i - 1 - m.Index - m.Length)
            s = s.Substring(0, m.Index) & "CAST(" & expression.Trim() & " AS " & m.Groups(1).Value & ")" & s.Substring(i)
            m = ConvertStart.Match(s)
        Loop
        Return s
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
