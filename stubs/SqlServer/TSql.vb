' Stand-in for SQL Server: turns the T-SQL forms that BWDashboard and its schema use into PostgreSQL.
Module TSql
    Const Opt As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Function Quote(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    Function Translate(sql As String, host As String, user As String) As String
        ' if exists (select * from sysobjects where id = object_id('v') and sysstat & 0xf = 2) drop view v
        Dim m = Regex.Match(sql, "^\s*if\s+exists\s*\(\s*select\s+\*\s+from\s+sysobjects\s+where\s+id\s*=\s*object_id\s*\(\s*'([^']*)'\s*\)\s*and\s+sysstat\s*&\s*0xf\s*=\s*2\s*\)\s*drop\s+view\s+([\w.]+)\s*$", Opt)
        If m.Success Then
            Return "DO $$BEGIN IF EXISTS (SELECT 1 FROM pg_views WHERE schemaname = current_schema() AND viewname = lower(" &
                Quote(m.Groups(1).Value) & ")) THEN DROP VIEW " & m.Groups(2).Value & "; END IF; END$$"
        End If

        ' CONVERT(type, expr) -> CAST(expr AS type), with a balanced-parenthesis scan
        Do
            Dim c = Regex.Match(sql, "\bconvert\s*\(", RegexOptions.IgnoreCase)
            If Not c.Success Then Exit Do
            Dim start = c.Index + c.Length, depth = 1, comma = -1, i = start
            While i < sql.Length
                Select Case sql(i)
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                    Case ","c : If depth = 1 AndAlso comma < 0 Then comma = i
                End Select
                If depth = 0 Then Exit While
                i += 1
            End While
            If depth <> 0 OrElse comma < 0 Then Exit Do
            sql = sql.Substring(0, c.Index) & "CAST(" & sql.Substring(comma + 1, i - comma - 1).Trim() & " AS " &
                sql.Substring(start, comma - start).Trim() & ")" & sql.Substring(i + 1)
        Loop

        sql = Regex.Replace(sql, "\bdatepart\s*\(\s*(year|month|weekday)\s*,\s*([^()]+?)\s*\)",
            Function(d)
                Dim part = d.Groups(1).Value.ToLowerInvariant()
                If part = "weekday" Then Return "CAST(EXTRACT(DOW FROM " & d.Groups(2).Value & ") + 1 AS int)" ' Sunday = 1
                Return "CAST(EXTRACT(" & part.ToUpperInvariant() & " FROM " & d.Groups(2).Value & ") AS int)"
            End Function, RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\{d\s*'([^']*)'\s*\}", "DATE '$1'", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\[([^\]]*)\]", """$1""")
        sql = Regex.Replace(sql, "\bdatetime\b", "timestamp", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bnvarchar\b", "varchar", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bhost_name\s*\(\s*\)", Function(x) Quote(host), RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bsuser_sname\s*\(\s*\)", Function(x) Quote(user), RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "('(?:[^']|'')*')\s*\+\s*(?=')", "$1 || ")

        ' UPDATE t SET ... FROM t [INNER JOIN u ON cond] [WHERE w]
        m = Regex.Match(sql, "^\s*UPDATE\s+(\w+)\s+SET\s+(.+?)\s+FROM\s+(\w+)(?:\s+INNER\s+JOIN\s+(\w+)\s+ON\s+(.+?))?(?:\s+WHERE\s+(.+?))?\s*$", Opt)
        If m.Success AndAlso String.Equals(m.Groups(1).Value, m.Groups(3).Value, StringComparison.OrdinalIgnoreCase) Then
            Dim t = m.Groups(1).Value, where = m.Groups(6)
            Dim sets = Regex.Replace(m.Groups(2).Value, "(^|,)\s*" & t & "\.(\w+)\s*=", "$1 $2 =", RegexOptions.IgnoreCase)
            sql = "UPDATE " & t & " SET " & sets.Trim()
            If m.Groups(4).Success Then
                sql &= " FROM " & m.Groups(4).Value & " WHERE (" & m.Groups(5).Value & ")" & If(where.Success, " AND (" & where.Value & ")", "")
            ElseIf where.Success Then
                sql &= " WHERE " & where.Value
            End If
        End If
        Return sql
    End Function

    ' PostgreSQL folds unquoted names to lower case: give back the statement's own spelling of the
    ' name (not as a function name), or "" when the statement does not write it (SQL Server's unnamed column).
    Function ColumnName(name As String, sql As String) As String
        Dim m = Regex.Match(sql, "(?<![\w@])" & Regex.Escape(name) & "(?!\w|\s*\()", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Value, "")
    End Function
End Module
