' Replacement of the Jet (Access) engine behind System.Data.OleDb: translates Jet's SQL, as the
' program writes it, into SQLite's, and types values the way Jet returns them.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetStatement
        Friend Sql As String
        Friend ParameterCount As Integer
        Friend Trims As New List(Of Boolean)
        ' Result columns that Jet returns as Decimal (SUM/AVG/MIN/MAX of a CURRENCY or DECIMAL column).
        Friend Decimals As New HashSet(Of Integer)

        Friend Function TrimParameter(n As Integer) As Boolean
            Return n < Trims.Count AndAlso Trims(n)
        End Function
    End Class

    Friend NotInheritable Class JetSql

        Private Enum K
            Word
            Name
            Str
            Num
            Param
            Op
            LP
            RP
            Comma
        End Enum

        Private Class Tok
            Friend Kind As K
            Friend Text As String
            Sub New(kind As K, text As String)
                Me.Kind = kind
                Me.Text = text
            End Sub
            Function Is_(word As String) As Boolean
                Return Kind = K.Word AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
            End Function
        End Class

        ''' <summary>
        ''' CSNG and CCUR go to the same function as CDBL, so they give an unrounded Double. Jet's
        ''' CSng gives a Single, and its CCur gives a Currency value rounded to four decimal places.
        ''' </summary>
        Private Shared ReadOnly FunctionNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"ISNULL", "JISNULL"}, {"NZ", "JNZ"}, {"VAL", "JVAL"}, {"CSTR", "JCSTR"}, {"CLNG", "JCLNG"},
            {"CINT", "JCINT"}, {"CDBL", "JCDBL"}, {"CSNG", "JCDBL"}, {"CCUR", "JCDBL"}, {"CDATE", "JCDATE"}, {"CBOOL", "JCBOOL"},
            {"FORMAT", "JFORMAT"}, {"SWITCH", "JSWITCH"}, {"MID", "JMID"}, {"LEFT", "JLEFT"}, {"RIGHT", "JRIGHT"},
            {"LEN", "JLEN"}, {"TRIM", "JTRIM"}, {"UCASE", "JUCASE"}, {"LCASE", "JLCASE"}, {"INSTR", "JINSTR"},
            {"ROUND", "JROUND"}, {"INT", "JINT"}, {"FIX", "JFIX"}, {"STR", "JSTR"}, {"CHR", "JCHR"},
            {"DATE", "JDATE"}, {"NOW", "JNOW"}, {"YEAR", "JYEAR"}, {"MONTH", "JMONTH"}, {"DAY", "JDAY"},
            {"DATEDIFF", "JDATEDIFF"}, {"DATEADD", "JDATEADD"}, {"IIF", "JIIF"}}

        ' Words that end an operand of "&" or "+".
        Private Shared ReadOnly Bounds As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "WHEN", "THEN", "ELSE", "END", "BY",
            "HAVING", "LIKE", "IN", "BETWEEN", "IS", "ORDER", "GROUP", "SET", "VALUES", "UNION", "ALL",
            "DISTINCT", "DESC", "ASC", "INTO", "JOIN", "INNER", "OUTER", "LIMIT", "CASE", "ESCAPE", "XOR"}

        Private Shared ReadOnly Comparisons As New HashSet(Of String) From {"=", "<>", "!=", "<", ">", "<=", ">=", ";"}

        ' ---- translation ----

        Friend Shared Function Translate(sql As String, cn As SqliteConnection, Optional values As List(Of Object) = Nothing) As List(Of JetStatement)
            Dim toks = Tokenize(sql)
            While toks.Count > 0 AndAlso toks(toks.Count - 1).Text = ";"
                toks.RemoveAt(toks.Count - 1)
            End While
            Dim result As New List(Of JetStatement)
            If toks.Count = 0 Then Throw New OleDbException("Invalid SQL statement; expected 'DELETE', 'INSERT', 'PROCEDURE', 'SELECT', or 'UPDATE'.")
            If toks(0).Is_("CREATE") AndAlso toks.Count > 1 AndAlso toks(1).Is_("TABLE") Then
                result.Add(Render(CreateTable(toks)))
                Return result
            End If
            If toks(0).Is_("ALTER") AndAlso toks.Count > 3 AndAlso toks(1).Is_("TABLE") Then
                For Each s In AlterTable(toks, cn)
                    result.Add(Render(s))
                Next
                Return result
            End If
            If toks(0).Is_("CREATE") Then
                ' CREATE [UNIQUE] INDEX ... [WITH PRIMARY | DISALLOW NULL | IGNORE NULL]
                Dim w = toks.FindIndex(Function(t) t.Is_("WITH"))
                ' The WITH options are dropped here, so they have no effect. Jet makes the index
                ' the primary key for WITH PRIMARY and refuses Null values in its columns for WITH
                ' DISALLOW NULL.
                If w > 0 Then toks.RemoveRange(w, toks.Count - w)
                result.Add(Render(toks))
                Return result
            End If
            OtherFiles(toks, cn)
            Expressions(toks)
            If toks(0).Is_("DELETE") Then toks = Delete(toks)
            If toks(0).Is_("UPDATE") Then toks = Update(toks)
            GroupConstants(toks)
            Dim decimals As New HashSet(Of Integer)
            If toks(0).Is_("SELECT") OrElse toks(0).Kind = K.LP Then
                For p = toks.Count - 1 To 0 Step -1
                    If toks(p).Is_("SELECT") Then
                        Qualified(toks, p)
                        ReusedAliases(toks, p, cn)
                        NameColumns(toks, p, cn, If(p = 0, decimals, Nothing))
                    End If
                Next
            End If
            result.Add(Render(toks, values))
            result(0).Decimals = decimals
            Return result
        End Function

        Private Shared Function Tokenize(sql As String) As List(Of Tok)
            Dim list As New List(Of Tok)
            Dim i = 0
            Dim n = sql.Length
            While i < n
                Dim c = sql(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder
                    Dim j = i + 1
                    While True
                        If j >= n Then Throw New OleDbException("Syntax error in string in query expression '" & sql.Substring(i) & "'.")
                        If sql(j) = c Then
                            If j + 1 < n AndAlso sql(j + 1) = c Then
                                sb.Append(c)
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(sql(j))
                        j += 1
                    End While
                    list.Add(New Tok(K.Str, sb.ToString()))
                    i = j + 1
                ElseIf c = "#"c Then
                    Dim j = sql.IndexOf("#"c, i + 1)
                    If j < 0 Then Throw New OleDbException("Syntax error in date in query expression '" & sql.Substring(i) & "'.")
                    Dim d As Date
                    If Not Date.TryParse(sql.Substring(i + 1, j - i - 1), CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.AllowWhiteSpaces, d) Then
                        d = ParseDate(sql.Substring(i + 1, j - i - 1))
                    End If
                    list.Add(New Tok(K.Str, IsoText(d)))
                    i = j + 1
                ElseIf c = "["c Then
                    Dim j = sql.IndexOf("]"c, i + 1)
                    ' A "[" with no closing "]" takes the rest of the text as its name. Jet
                    ' reports a syntax error for it instead.
                    If j < 0 Then j = n - 1
                    ' [Table.Column] names the column of that table, as Jet reads it.
                    list.Add(New Tok(K.Name, Regex.Replace(sql.Substring(i, j - i + 1), "^\[(\w+)\.(\w+)\]$", "[$1].[$2]")))
                    i = j + 1
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j = i + 1
                    While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "$"c)
                        j += 1
                    End While
                    list.Add(New Tok(K.Word, sql.Substring(i, j - i)))
                    i = j
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1)) AndAlso (list.Count = 0 OrElse list(list.Count - 1).Kind <> K.Word AndAlso list(list.Count - 1).Kind <> K.Name AndAlso list(list.Count - 1).Kind <> K.RP)) Then
                    Dim m = Regex.Match(sql.Substring(i), "^(\d*\.?\d+|\d+\.)([eE][+-]?\d+)?")
                    list.Add(New Tok(K.Num, m.Value))
                    i += m.Length
                ElseIf c = "?"c Then
                    list.Add(New Tok(K.Param, "?"))
                    i += 1
                ElseIf c = "("c Then
                    list.Add(New Tok(K.LP, "("))
                    i += 1
                ElseIf c = ")"c Then
                    list.Add(New Tok(K.RP, ")"))
                    i += 1
                ElseIf c = ","c Then
                    list.Add(New Tok(K.Comma, ","))
                    i += 1
                Else
                    Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" Then
                        list.Add(New Tok(K.Op, two))
                        i += 2
                    Else
                        list.Add(New Tok(K.Op, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return list
        End Function

        ' Text compared with "=" or "<>" in a condition is compared as Jet does: without regard to
        ' case and to trailing spaces.
        Private Shared Function Render(toks As List(Of Tok), Optional values As List(Of Object) = Nothing) As JetStatement
            Dim st As New JetStatement
            Dim sb As New StringBuilder
            Dim prev As Tok = Nothing
            Dim inWhere = False
            For Each t In toks
                If prev IsNot Nothing AndAlso Not (t.Text = "." AndAlso t.Kind = K.Op) AndAlso Not (prev.Text = "." AndAlso prev.Kind = K.Op) Then sb.Append(" "c)
                Select Case t.Kind
                    Case K.Str
                        Dim s = t.Text
                        Dim compared = inWhere AndAlso prev IsNot Nothing AndAlso (prev.Text = "=" OrElse prev.Text = "<>")
                        If compared Then s = s.TrimEnd(" "c)
                        sb.Append("'").Append(s.Replace("'", "''")).Append("'")
                        If compared Then sb.Append(" COLLATE NOCASE")
                    Case K.Param
                        st.ParameterCount += 1
                        Dim compared = inWhere AndAlso prev IsNot Nothing AndAlso (prev.Text = "=" OrElse prev.Text = "<>")
                        st.Trims.Add(compared)
                        sb.Append("@p").Append(st.ParameterCount)
                        If compared AndAlso values IsNot Nothing AndAlso st.ParameterCount <= values.Count AndAlso TypeOf values(st.ParameterCount - 1) Is String Then sb.Append(" COLLATE NOCASE")
                    Case Else
                        If t.Is_("WHERE") OrElse t.Is_("ON") OrElse t.Is_("HAVING") Then inWhere = True
                        If t.Is_("SET") OrElse t.Is_("VALUES") Then inWhere = False
                        sb.Append(t.Text)
                End Select
                prev = t
            Next
            st.Sql = sb.ToString()
            Return st
        End Function

        ' Literals, True/False, functions, TOP, DISTINCTROW, "&" and text "+".
        Private Shared Sub Expressions(toks As List(Of Tok))
            Dim limits As New Dictionary(Of Integer, String)
            Dim depth = 0
            Dim i = 0
            While i < toks.Count
                Dim t = toks(i)
                Dim prevDot = i > 0 AndAlso toks(i - 1).Text = "."
                Dim nextLP = i + 1 < toks.Count AndAlso toks(i + 1).Kind = K.LP
                If t.Kind = K.LP Then
                    depth += 1
                ElseIf t.Kind = K.RP Then
                    If limits.ContainsKey(depth) Then
                        toks.Insert(i, New Tok(K.Word, "LIMIT " & limits(depth)))
                        limits.Remove(depth)
                        i += 1
                    End If
                    depth -= 1
                ElseIf t.Kind = K.Str Then
                    Dim d As Date
                    If TryShortDate(t.Text, d) Then t.Text = IsoText(d)
                ElseIf t.Kind = K.Word AndAlso Not prevDot Then
                    If t.Is_("TRUE") Then
                        t.Kind = K.Num : t.Text = "-1"
                    ElseIf t.Is_("FALSE") Then
                        t.Kind = K.Num : t.Text = "0"
                    ElseIf t.Is_("DISTINCTROW") Then
                        t.Text = "DISTINCT"
                    ElseIf t.Is_("UNION") AndAlso limits.ContainsKey(depth) Then
                        toks.Insert(i, New Tok(K.Word, "LIMIT " & limits(depth)))
                        limits.Remove(depth)
                        i += 1
                    ElseIf t.Is_("TOP") AndAlso i + 1 < toks.Count AndAlso toks(i + 1).Kind = K.Num AndAlso i > 0 AndAlso (toks(i - 1).Is_("SELECT") OrElse toks(i - 1).Is_("DISTINCT") OrElse toks(i - 1).Is_("DISTINCTROW")) Then
                        ' TOP becomes a plain LIMIT of that many rows. Jet's TOP with ORDER BY
                        ' also returns every row tied with the last one, so Jet can return more
                        ' rows than this.
                        limits(depth) = toks(i + 1).Text
                        toks.RemoveRange(i, 2)
                        ' PERCENT is dropped and its number is kept as a row count, so TOP 10
                        ' PERCENT gives 10 rows. Jet returns that percentage of all the rows.
                        If i < toks.Count AndAlso toks(i).Is_("PERCENT") Then toks.RemoveAt(i)
                        Continue While
                    ElseIf t.Is_("MOD") Then
                        t.Kind = K.Op : t.Text = "%"
                    ElseIf nextLP AndAlso FunctionNames.ContainsKey(t.Text) Then
                        t.Text = FunctionNames(t.Text)
                    ElseIf nextLP AndAlso (t.Is_("UCASE") OrElse t.Is_("LCASE")) Then
                        t.Text = If(t.Is_("UCASE"), "upper", "lower")
                    End If
                ElseIf t.Kind = K.Op AndAlso t.Text = "/" Then
                    ' Jet's "/" always divides as real numbers; SQLite's divides integers whole.
                    t.Text = "* 1.0 /"
                ElseIf t.Kind = K.Op AndAlso t.Text = "\" Then
                    ' The integer division becomes SQLite's plain "/", which divides reals as
                    ' reals: 7.5 \ 2 gives 3.75 here. Jet rounds both operands to whole numbers
                    ' first, so it gives 8 \ 2 = 4.
                    t.Text = "/"
                End If
                i += 1
            End While
            If limits.ContainsKey(0) Then toks.Add(New Tok(K.Word, "LIMIT " & limits(0)))
            Chains(toks, "&", "JCAT", False)
            Chains(toks, "+", "JPLUS", True)
        End Sub

        ' Jet groups by a number written in GROUP BY as by its value; SQLite reads it as a column's position.
        Private Shared Sub GroupConstants(toks As List(Of Tok))
            For g = 0 To toks.Count - 2
                If Not (toks(g).Is_("GROUP") AndAlso toks(g + 1).Is_("BY")) Then Continue For
                Dim i = g + 2, depth = 0
                While i < toks.Count AndAlso depth >= 0 AndAlso Not (depth = 0 AndAlso (ClauseEnd(toks(i)) OrElse toks(i).Is_("HAVING")))
                    If toks(i).Kind = K.LP Then depth += 1
                    If toks(i).Kind = K.RP Then depth -= 1
                    If depth = 0 AndAlso toks(i).Kind = K.Num AndAlso (toks(i - 1).Kind = K.Comma OrElse toks(i - 1).Is_("BY")) AndAlso
                       (i + 1 = toks.Count OrElse toks(i + 1).Kind = K.Comma OrElse toks(i + 1).Kind = K.RP OrElse toks(i + 1).Kind = K.Word) Then
                        toks(i) = New Tok(K.Word, "CAST(" & toks(i).Text & " AS NUMERIC)")
                    End If
                    i += 1
                End While
            Next
        End Sub

        Private Shared Function IsBound(t As Tok) As Boolean
            If t.Kind = K.Comma OrElse t.Kind = K.LP OrElse t.Kind = K.RP Then Return True
            If t.Kind = K.Op AndAlso Comparisons.Contains(t.Text) Then Return True
            Return t.Kind = K.Word AndAlso Bounds.Contains(t.Text)
        End Function

        ' Rewrites "a op b op c" into "fn(a, b, c)"; with onlyText, only where an operand is a text literal.
        Private Shared Sub Chains(toks As List(Of Tok), op As String, fn As String, onlyText As Boolean)
            Dim i = 0
            While i < toks.Count
                If Not (toks(i).Kind = K.Op AndAlso toks(i).Text = op) Then
                    i += 1
                    Continue While
                End If
                ' left operand
                Dim s = i - 1
                While s >= 0
                    If toks(s).Kind = K.RP Then
                        s = Match(toks, s, -1) - 1
                        Continue While
                    End If
                    If IsBound(toks(s)) Then Exit While
                    s -= 1
                End While
                s += 1
                ' operands to the right
                Dim ops As New List(Of Integer) From {i}
                Dim e = i + 1
                While e < toks.Count
                    If toks(e).Kind = K.LP Then
                        e = Match(toks, e, 1) + 1
                        Continue While
                    End If
                    If toks(e).Kind = K.Op AndAlso toks(e).Text = op Then
                        ops.Add(e)
                    ElseIf IsBound(toks(e)) Then
                        Exit While
                    End If
                    e += 1
                End While
                If s >= i OrElse e <= ops(ops.Count - 1) + 1 Then
                    i += 1
                    Continue While
                End If
                If onlyText Then
                    Dim hasText = False
                    Dim bounds As New List(Of Integer)(ops)
                    bounds.Insert(0, s - 1)
                    bounds.Add(e)
                    For b = 0 To bounds.Count - 2
                        If bounds(b + 1) - bounds(b) = 2 AndAlso toks(bounds(b) + 1).Kind = K.Str Then hasText = True
                    Next
                    If Not hasText Then
                        i = ops(ops.Count - 1) + 1
                        Continue While
                    End If
                End If
                For Each o In ops
                    toks(o) = New Tok(K.Comma, ",")
                Next
                toks.Insert(e, New Tok(K.RP, ")"))
                toks.Insert(s, New Tok(K.LP, "("))
                toks.Insert(s, New Tok(K.Word, fn))
                i = s
            End While
        End Sub

        Private Shared Function Match(toks As List(Of Tok), i As Integer, dir As Integer) As Integer
            Dim depth = 0
            While i >= 0 AndAlso i < toks.Count
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth = 0 Then Return i
                i += dir
            End While
            Return If(dir < 0, 0, toks.Count - 1)
        End Function

        ' Index of the first word at parenthesis level 0 from start, or -1.
        Private Shared Function TopLevel(toks As List(Of Tok), word As String, start As Integer) As Integer
            Dim depth = 0
            For i = start To toks.Count - 1
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth = 0 AndAlso toks(i).Is_(word) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function Words(ParamArray text() As String) As List(Of Tok)
            Dim l As New List(Of Tok)
            For Each s In text
                l.Add(New Tok(If(s = "(", K.LP, If(s = ")", K.RP, If(s = ".", K.Op, K.Word))), s))
            Next
            Return l
        End Function

        ' DELETE T.* FROM joins WHERE ... / DELETE * FROM T
        Private Shared Function Delete(toks As List(Of Tok)) As List(Of Tok)
            Dim f = TopLevel(toks, "FROM", 1)
            If f < 0 Then Return toks
            Dim target As Tok = Nothing
            If f >= 4 AndAlso toks(f - 1).Text = "*" AndAlso toks(f - 2).Text = "." Then target = toks(f - 3)
            Dim w = TopLevel(toks, "WHERE", f)
            Dim source = toks.GetRange(f + 1, If(w < 0, toks.Count, w) - f - 1)
            Dim cond = If(w < 0, New List(Of Tok), toks.GetRange(w, toks.Count - w))
            Dim r = Words("DELETE", "FROM")
            If source.Count = 1 OrElse target Is Nothing Then
                r.AddRange(source)
                r.AddRange(cond)
                Return r
            End If
            r.Add(target)
            r.AddRange(RowIds(target, source, cond))
            Return r
        End Function

        ' UPDATE joins SET T.a = x WHERE ...: SQLite updates one table, the rows chosen by the join.
        Private Shared Function Update(toks As List(Of Tok)) As List(Of Tok)
            Dim s = TopLevel(toks, "SET", 1)
            If s < 0 Then Return toks
            Dim w = TopLevel(toks, "WHERE", s)
            Dim source = toks.GetRange(1, s - 1)
            Dim sets = toks.GetRange(s + 1, If(w < 0, toks.Count, w) - s - 1)
            Dim cond = If(w < 0, New List(Of Tok), toks.GetRange(w, toks.Count - w))
            ' take qualifiers off the assigned columns
            Dim target As Tok = Nothing
            Dim depth = 0
            Dim i = 0
            Dim atStart = True
            While i < sets.Count
                If atStart AndAlso i + 2 < sets.Count AndAlso sets(i + 1).Text = "." AndAlso (sets(i + 2).Kind = K.Word OrElse sets(i + 2).Kind = K.Name) Then
                    If target Is Nothing Then target = sets(i)
                    sets.RemoveRange(i, 2)
                End If
                atStart = False
                If sets(i).Kind = K.LP Then depth += 1
                If sets(i).Kind = K.RP Then depth -= 1
                If depth = 0 AndAlso sets(i).Kind = K.Comma Then atStart = True
                i += 1
            End While
            Dim joined = source.Exists(Function(t) t.Is_("JOIN"))
            Dim r = Words("UPDATE")
            If Not joined Then
                r.AddRange(source)
                r.Add(New Tok(K.Word, "SET"))
                r.AddRange(sets)
                r.AddRange(cond)
                Return r
            End If
            If target Is Nothing Then Throw New OleDbException("Operation must use an updateable query.")
            r.Add(target)
            r.Add(New Tok(K.Word, "SET"))
            r.AddRange(sets)
            r.AddRange(RowIds(target, source, cond))
            Return r
        End Function

        ' WHERE rowid IN (the rows of T the join selects). T's rowid does not reach out of a join in
        ' parentheses (SQLite would take the outer row's), so the join reads T through a subquery
        ' that names its rowid.
        Private Shared Function RowIds(target As Tok, source As List(Of Tok), cond As List(Of Tok)) As List(Of Tok)
            Dim r = Words("WHERE", "rowid", "IN", "(", "SELECT")
            r.Add(target)
            r.AddRange(Words(".", "jet_rowid", "FROM"))
            For i = 0 To source.Count - 1
                If Unquote(source(i).Text).Equals(Unquote(target.Text), StringComparison.OrdinalIgnoreCase) AndAlso (i = 0 OrElse source(i - 1).Text <> ".") AndAlso (i + 1 = source.Count OrElse source(i + 1).Text <> ".") Then
                    source(i) = New Tok(K.Word, "(SELECT rowid AS jet_rowid, * FROM " & source(i).Text & ") AS " & source(i).Text)
                    Exit For
                End If
            Next
            r.AddRange(source)
            r.AddRange(cond)
            r.Add(New Tok(K.RP, ")"))
            Return r
        End Function

        ' ---- other files, result names ----

        ' [<path>.mdb;pwd=...].Table reads a table of another file: the file is attached to the
        ' connection (once) and the reference names it there. The password is not needed.
        Private Shared Sub OtherFiles(toks As List(Of Tok), cn As SqliteConnection)
            For i = 0 To toks.Count - 2
                If toks(i).Kind <> K.Name OrElse toks(i + 1).Text <> "." Then Continue For
                Dim source = Unquote(toks(i).Text).Split(";"c)(0).Trim()
                If Not (source.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) OrElse source.EndsWith(".accdb", StringComparison.OrdinalIgnoreCase)) Then Continue For
                Dim file = OleDbConnection.MapPath(source)
                If file Is Nothing Then Throw New OleDbException("Could not find file '" & source & "'.")
                file = IO.Path.GetFullPath(file)
                Dim attached As String = Nothing
                Dim count = 0
                Using c = cn.CreateCommand()
                    c.CommandText = "PRAGMA database_list"
                    Using r = c.ExecuteReader()
                        While r.Read()
                            count += 1
                            If String.Equals(Convert.ToString(r("file")), file, StringComparison.Ordinal) Then attached = CStr(r("name"))
                        End While
                    End Using
                End Using
                If attached Is Nothing Then
                    attached = "jetfile" & count
                    Using c = cn.CreateCommand()
                        c.CommandText = "ATTACH DATABASE @f AS " & attached
                        c.Parameters.Add(New SqliteParameter("@f", file))
                        c.ExecuteNonQuery()
                    End Using
                End If
                toks(i) = New Tok(K.Name, "[" & attached & "]")
            Next
        End Sub

        Private Shared ReadOnly NotAlias As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "ON", "INNER", "LEFT", "RIGHT", "OUTER", "JOIN", "CROSS", "FULL", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "LIMIT"}

        ' The end of a SELECT's FROM clause at its own level.
        Private Shared Function ClauseEnd(t As Tok) As Boolean
            Return t.Kind = K.Word AndAlso (t.Is_("WHERE") OrElse t.Is_("GROUP") OrElse t.Is_("ORDER") OrElse t.Is_("HAVING") OrElse t.Is_("UNION") OrElse t.Text.StartsWith("LIMIT ", StringComparison.OrdinalIgnoreCase))
        End Function

        ' The names (tables or aliases) of the row sources in the FROM clause toks(f+1 .. e-1).
        Private Shared Function Sources(toks As List(Of Tok), f As Integer, e As Integer) As List(Of Tok)
            Dim list As New List(Of Tok)
            Dim expect = True
            Dim i = f + 1
            While i < e
                Dim t = toks(i)
                If t.Kind = K.LP AndAlso (Not expect OrElse (i + 1 < e AndAlso toks(i + 1).Is_("SELECT"))) Then
                    ' a condition in parentheses, or a subquery and its alias
                    i = Match(toks, i, 1) + 1
                    If expect Then
                        If i < e AndAlso toks(i).Is_("AS") Then i += 1
                        If i < e AndAlso (toks(i).Kind = K.Name OrElse toks(i).Kind = K.Word AndAlso Not NotAlias.Contains(toks(i).Text)) Then list.Add(toks(i)) : i += 1
                        expect = False
                    End If
                    Continue While
                End If
                If expect AndAlso (t.Kind = K.Word OrElse t.Kind = K.Name) Then
                    Dim name = t
                    i += 1
                    While i + 1 < e AndAlso toks(i).Text = "."
                        name = toks(i + 1)
                        i += 2
                    End While
                    If i < e AndAlso toks(i).Is_("AS") Then i += 1
                    If i < e AndAlso (toks(i).Kind = K.Name OrElse toks(i).Kind = K.Word AndAlso Not NotAlias.Contains(toks(i).Text)) Then
                        name = toks(i)
                        i += 1
                    End If
                    list.Add(name)
                    expect = False
                    Continue While
                End If
                If t.Is_("JOIN") OrElse t.Kind = K.Comma Then expect = True
                i += 1
            End While
            Return list
        End Function

        ' The result of "SELECT <what> FROM <toks f+1 .. e-1>" without its rows: its column names
        ' and declared types; Nothing where SQLite refuses it.
        Private Shared Function Probe(toks As List(Of Tok), what As List(Of Tok), f As Integer, e As Integer, cn As SqliteConnection) As List(Of String())
            Dim q = Words("SELECT")
            q.AddRange(what)
            q.AddRange(toks.GetRange(f, e - f))
            q.Add(New Tok(K.Word, "LIMIT 0"))
            Dim st = Render(q)
            Try
                Using c = cn.CreateCommand()
                    c.CommandText = st.Sql
                    For n = 1 To st.ParameterCount
                        c.Parameters.Add(New SqliteParameter("@p" & n, DBNull.Value))
                    Next
                    Using r = c.ExecuteReader()
                        Dim list As New List(Of String())
                        For n = 0 To r.FieldCount - 1
                            Dim dt = ""
                            Try
                                dt = r.GetDataTypeName(n)
                            Catch
                            End Try
                            list.Add(New String() {r.GetName(n), dt})
                        Next
                        Return list
                    End Using
                End Using
            Catch ex As SqliteException
                Return Nothing
            End Try
        End Function

        ' The FROM (f) and the end of its clause (e) of the SELECT at p, and the end of that SELECT (the
        ' return value): its closing parenthesis, UNION or the end of the text.
        Private Shared Function Bounds_(toks As List(Of Tok), p As Integer, ByRef f As Integer, ByRef e As Integer) As Integer
            f = -1 : e = -1
            Dim depth = 0
            For i = p + 1 To toks.Count - 1
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth < 0 OrElse (depth = 0 AndAlso toks(i).Is_("UNION")) Then
                    If e < 0 Then e = i
                    Return i
                End If
                If depth = 0 AndAlso f >= 0 AndAlso e < 0 AndAlso ClauseEnd(toks(i)) Then e = i
                If depth = 0 AndAlso f < 0 AndAlso toks(i).Is_("FROM") Then f = i
            Next
            If e < 0 Then e = toks.Count
            Return toks.Count
        End Function

        ' The name of the result column of the SELECT at sp whose item is x.y (with or without its
        ' alias), or Nothing.
        Private Shared Function ItemName(toks As List(Of Tok), sp As Integer, x As String, y As String) As String
            Dim f = 0, e = 0
            Bounds_(toks, sp, f, e)
            If f < 0 Then Return Nothing
            Dim a = sp + 1, depth = 0
            For i = sp + 1 To f
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth = 0 AndAlso (toks(i).Kind = K.Comma OrElse i = f) Then
                    Dim c = i - a
                    If (c = 3 OrElse (c = 5 AndAlso toks(a + 3).Is_("AS"))) AndAlso toks(a + 1).Text = "." AndAlso
                       String.Equals(Unquote(toks(a).Text), x, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(Unquote(toks(a + 2).Text), y, StringComparison.OrdinalIgnoreCase) Then
                        Return Unquote(toks(i - 1).Text)
                    End If
                    a = i + 1
                End If
            Next
            Return Nothing
        End Function

        ' Jet finds a column of a derived table by the name it had inside it: X.Y where X is a table
        ' inside the derived table D (D.Y), and D.X.Y (the column of D named "X.Y", or D's item X.Y).
        Private Shared Sub Qualified(toks As List(Of Tok), p As Integer)
            Dim f = 0, e = 0
            Dim last = Bounds_(toks, p, f, e)
            If f < 0 Then Return
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each t In Sources(toks, f, e)
                names.Add(Unquote(t.Text))
            Next
            ' the derived tables of the FROM clause: (alias or Nothing, position of their SELECT)
            Dim derived As New List(Of KeyValuePair(Of String, Integer))
            Dim i = f + 1
            While i < e
                If toks(i).Kind = K.LP AndAlso i + 1 < e AndAlso toks(i + 1).Is_("SELECT") Then
                    Dim j = Match(toks, i, 1) + 1
                    If j < e AndAlso toks(j).Is_("AS") Then j += 1
                    Dim name As String = Nothing
                    If j < e AndAlso (toks(j).Kind = K.Name OrElse toks(j).Kind = K.Word AndAlso Not NotAlias.Contains(toks(j).Text)) Then name = Unquote(toks(j).Text)
                    derived.Add(New KeyValuePair(Of String, Integer)(name, i + 1))
                    i = j
                    Continue While
                End If
                i += 1
            End While
            If derived.Count = 0 Then Return
            i = last - 1
            While i > p
                If toks(i).Kind = K.RP AndAlso Match(toks, i, -1) > p AndAlso toks(Match(toks, i, -1) + 1).Is_("SELECT") Then
                    i = Match(toks, i, -1) - 1
                    Continue While
                End If
                If i + 2 < last AndAlso (toks(i).Kind = K.Word OrElse toks(i).Kind = K.Name) AndAlso toks(i + 1).Text = "." AndAlso (toks(i + 2).Kind = K.Word OrElse toks(i + 2).Kind = K.Name) AndAlso toks(i - 1).Text <> "." Then
                    Dim x = Unquote(toks(i).Text), y = Unquote(toks(i + 2).Text)
                    If i + 4 < last AndAlso toks(i + 3).Text = "." AndAlso (toks(i + 4).Kind = K.Word OrElse toks(i + 4).Kind = K.Name) AndAlso Not x.StartsWith("jetfile") Then
                        Dim z = Unquote(toks(i + 4).Text), col = y & "." & z
                        For Each d In derived
                            If String.Equals(d.Key, x, StringComparison.OrdinalIgnoreCase) Then col = If(ItemName(toks, d.Value, y, z), col)
                        Next
                        toks.RemoveRange(i + 2, 3)
                        toks.Insert(i + 2, New Tok(K.Name, "[" & col & "]"))
                    ElseIf Not names.Contains(x) Then
                        For Each d In derived
                            Dim col = ItemName(toks, d.Value, x, y)
                            If col Is Nothing Then Continue For
                            toks.RemoveRange(i, 3)
                            toks.Insert(i, New Tok(K.Name, "[" & col & "]"))
                            If d.Key IsNot Nothing Then toks.InsertRange(i, {New Tok(K.Name, "[" & d.Key & "]"), New Tok(K.Op, ".")})
                            Exit For
                        Next
                    End If
                End If
                i -= 1
            End While
        End Sub

        ' Jet lets an expression of a select list use an alias given in it (CalcMark in
        ' "Sum(x) AS CalcMark, Round(CalcMark/y, 2)"); SQLite gets the aliased expression there.
        Private Shared Sub ReusedAliases(toks As List(Of Tok), p As Integer, cn As SqliteConnection)
            Dim f = 0, e = 0
            Bounds_(toks, p, f, e)
            If f < 0 Then Return
            Dim exprs As New Dictionary(Of String, List(Of Tok))(StringComparer.OrdinalIgnoreCase)
            Dim a = p + 1, depth = 0
            Dim i = p + 1
            ' an alias may be used before the item that gives it, too
            For q = p + 1 To f
                If toks(q).Kind = K.LP Then depth += 1
                If toks(q).Kind = K.RP Then depth -= 1
                If depth = 0 AndAlso (toks(q).Kind = K.Comma OrElse q = f) Then
                    If q - a >= 3 AndAlso toks(q - 2).Is_("AS") Then exprs(Unquote(toks(q - 1).Text)) = toks.GetRange(a, q - 2 - a)
                    a = q + 1
                End If
            Next
            a = p + 1 : depth = 0
            While i <= f
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth = 0 AndAlso (toks(i).Kind = K.Comma OrElse i = f) Then
                    If i - a >= 3 AndAlso toks(i - 2).Is_("AS") Then exprs(Unquote(toks(i - 1).Text)) = toks.GetRange(a, i - 2 - a)
                    a = i + 1
                ElseIf exprs.Count > 0 AndAlso (toks(i).Kind = K.Word OrElse toks(i).Kind = K.Name) AndAlso exprs.ContainsKey(Unquote(toks(i).Text)) AndAlso
                       toks(i - 1).Text <> "." AndAlso toks(i + 1).Text <> "." AndAlso toks(i + 1).Kind <> K.LP AndAlso Not toks(i - 1).Is_("AS") AndAlso
                       Probe(toks, New List(Of Tok) From {toks(i)}, f, e, cn) Is Nothing Then
                    Dim expr = exprs(Unquote(toks(i).Text))
                    toks.RemoveAt(i)
                    toks.Insert(i, New Tok(K.RP, ")"))
                    toks.InsertRange(i, expr.Select(Function(t) New Tok(t.Kind, t.Text)))
                    toks.Insert(i, New Tok(K.LP, "("))
                    i += expr.Count + 2
                    f += expr.Count + 1
                    e += expr.Count + 1
                    Continue While
                End If
                i += 1
            End While
        End Sub

        ' Jet names two result columns of the same name "<source>.<column>" (Q1.TrialId and
        ' Q2.TrialId) where SQLite repeats the name (or, in a subquery, makes it "TrialId:1"); an
        ' alias given with AS stays. The SELECT at p gets those names as aliases, its "*" items
        ' spelled out where needed. With decimals, the top SELECT's aggregates of a CURRENCY or
        ' DECIMAL column are noted, as Jet returns them as Decimal.
        Private Shared Sub NameColumns(toks As List(Of Tok), p As Integer, cn As SqliteConnection, decimals As HashSet(Of Integer))
            Dim f = -1, e = toks.Count, depth = 0
            For i = p + 1 To toks.Count - 1
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth < 0 OrElse (depth = 0 AndAlso (f >= 0 OrElse toks(i).Is_("UNION")) AndAlso ClauseEnd(toks(i))) Then
                    e = i
                    Exit For
                End If
                If depth = 0 AndAlso f < 0 AndAlso toks(i).Is_("FROM") Then f = i
            Next
            If f < 0 Then Return
            ' the items of the select list
            Dim starts As New List(Of Integer), ends As New List(Of Integer)
            Dim s = p + 1
            While s < f AndAlso (toks(s).Is_("DISTINCT") OrElse toks(s).Is_("ALL"))
                s += 1
            End While
            depth = 0
            starts.Add(s)
            For i = s To f - 1
                If toks(i).Kind = K.LP Then depth += 1
                If toks(i).Kind = K.RP Then depth -= 1
                If depth = 0 AndAlso toks(i).Kind = K.Comma Then
                    ends.Add(i - 1)
                    starts.Add(i + 1)
                End If
            Next
            ends.Add(f - 1)
            Dim n = starts.Count
            Dim kinds(n - 1) As Integer   ' 0 expression, 1 alias, 2 source.column, 3 source.*, 4 *, 5 column
            Dim names(n - 1) As String
            Dim srcs(n - 1) As Tok
            Dim stars = False
            For m = 0 To n - 1
                Dim a = starts(m), b = ends(m), c = b - a + 1
                If c >= 2 AndAlso toks(b - 1).Is_("AS") Then
                    kinds(m) = 1 : names(m) = Unquote(toks(b).Text)
                ElseIf c = 1 AndAlso toks(a).Text = "*" Then
                    kinds(m) = 4 : stars = True
                ElseIf c = 3 AndAlso toks(a + 1).Text = "." AndAlso toks(b).Text = "*" Then
                    kinds(m) = 3 : srcs(m) = toks(a) : stars = True
                ElseIf c = 3 AndAlso toks(a + 1).Text = "." AndAlso (toks(b).Kind = K.Word OrElse toks(b).Kind = K.Name) Then
                    kinds(m) = 2 : srcs(m) = toks(a) : names(m) = Unquote(toks(b).Text)
                ElseIf c = 1 AndAlso (toks(a).Kind = K.Word OrElse toks(a).Kind = K.Name) Then
                    kinds(m) = 5 : names(m) = Unquote(toks(a).Text)
                End If
            Next
            Dim sourceList As List(Of Tok) = Nothing
            If Array.IndexOf(kinds, 4) >= 0 Then sourceList = Sources(toks, f, e)
            ' Each item's result columns: (source or Nothing, name, renamed name or Nothing).
            Dim cols(n - 1) As List(Of Object())
            Dim counts As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            Dim seen As New HashSet(Of String)
            Dim known = True
            Dim probeStars = stars AndAlso (n > 1 OrElse (kinds(0) = 4 AndAlso sourceList.Count > 1))
            For m = 0 To n - 1
                cols(m) = New List(Of Object())
                Dim from As List(Of Tok) = Nothing
                If kinds(m) = 3 Then
                    from = New List(Of Tok) From {srcs(m)}
                ElseIf kinds(m) = 4 Then
                    from = sourceList
                End If
                If from IsNot Nothing Then
                    If Not probeStars Then
                        known = False
                        Continue For
                    End If
                    For Each src In from
                        Dim found = Probe(toks, New List(Of Tok) From {New Tok(src.Kind, src.Text), New Tok(K.Op, "."), New Tok(K.Op, "*")}, f, e, cn)
                        If found Is Nothing Then Return
                        For Each col In found
                            Dim plain = Regex.Replace(col(0), ":\d+$", "")
                            cols(m).Add(New Object() {src, plain, If(plain = col(0), Nothing, plain)})
                        Next
                    Next
                ElseIf names(m) IsNot Nothing Then
                    cols(m).Add(New Object() {If(kinds(m) = 2, srcs(m), Nothing), names(m), Nothing})
                Else
                    cols(m).Add(New Object() {Nothing, Nothing, Nothing})
                End If
                For Each col In cols(m)
                    If col(1) Is Nothing Then Continue For
                    ' the same column of the same source twice is one name
                    If col(0) IsNot Nothing AndAlso Not seen.Add(Unquote(CType(col(0), Tok).Text).ToUpperInvariant() & "." & CStr(col(1)).ToUpperInvariant()) Then Continue For
                    Dim name = CStr(col(1))
                    counts(name) = If(counts.ContainsKey(name), counts(name), 0) + 1
                Next
            Next
            ' SQLite names a column read through a join in parentheses after the inner result
            ' ("AssessmentId:1" where two of its tables have AssessmentId); Jet names it "AssessmentId".
            Dim grouped = False
            For i = f + 1 To e - 2
                If toks(i).Kind = K.LP AndAlso (toks(i - 1).Is_("FROM") OrElse toks(i - 1).Is_("JOIN") OrElse toks(i - 1).Kind = K.LP) AndAlso Not toks(i + 1).Is_("SELECT") Then grouped = True
            Next
            Dim renamed = False
            For m = 0 To n - 1
                If kinds(m) < 2 Then Continue For
                For Each col In cols(m)
                    If kinds(m) < 5 AndAlso counts(CStr(col(1))) > 1 Then
                        col(2) = Unquote(CType(col(0), Tok).Text) & "." & CStr(col(1))
                    ElseIf grouped AndAlso (kinds(m) = 2 OrElse kinds(m) = 5) Then
                        col(2) = col(1)
                    End If
                    If col(2) IsNot Nothing Then renamed = True
                Next
            Next
            If decimals IsNot Nothing AndAlso known Then
                Dim index = 0
                For m = 0 To n - 1
                    Dim a = starts(m)
                    If kinds(m) <= 1 AndAlso ends(m) - a >= 3 AndAlso toks(a).Kind = K.Word AndAlso toks(a + 1).Kind = K.LP AndAlso Match(toks, a + 1, 1) = If(kinds(m) = 1, ends(m) - 2, ends(m)) AndAlso
                       (toks(a).Is_("SUM") OrElse toks(a).Is_("AVG") OrElse toks(a).Is_("MIN") OrElse toks(a).Is_("MAX")) Then
                        Dim arg = toks.GetRange(a + 2, Match(toks, a + 1, 1) - a - 2)
                        If arg.TrueForAll(Function(t) t.Kind = K.Word OrElse t.Kind = K.Name OrElse t.Text = ".") Then
                            Dim found = Probe(toks, arg, f, e, cn)
                            If found IsNot Nothing AndAlso TypeOfDeclared(found(0)(1)) Is GetType(Decimal) Then decimals.Add(index)
                        End If
                    End If
                    index += cols(m).Count
                Next
            End If
            If Not renamed Then Return
            For m = n - 1 To 0 Step -1
                If kinds(m) < 2 OrElse Not cols(m).Exists(Function(col) col(2) IsNot Nothing) Then Continue For
                If kinds(m) = 2 OrElse kinds(m) = 5 Then
                    toks.InsertRange(ends(m) + 1, {New Tok(K.Word, "AS"), New Tok(K.Name, "[" & CStr(cols(m)(0)(2)) & "]")})
                    Continue For
                End If
                Dim list As New List(Of Tok)
                For Each col In cols(m)
                    If list.Count > 0 Then list.Add(New Tok(K.Comma, ","))
                    Dim src = CType(col(0), Tok)
                    list.Add(New Tok(src.Kind, src.Text))
                    list.Add(New Tok(K.Op, "."))
                    list.Add(New Tok(K.Name, "[" & CStr(col(1)) & "]"))
                    If col(2) IsNot Nothing Then list.AddRange({New Tok(K.Word, "AS"), New Tok(K.Name, "[" & CStr(col(2)) & "]")})
                Next
                toks.RemoveRange(starts(m), ends(m) - starts(m) + 1)
                toks.InsertRange(starts(m), list)
            Next
        End Sub

        ' ---- DDL ----

        Private Shared Function CreateTable(toks As List(Of Tok)) As List(Of Tok)
            Dim r As New List(Of Tok)
            Dim depth = 0
            Dim colStart = True
            Dim i = 0
            While i < toks.Count
                Dim t = toks(i)
                If t.Kind = K.LP Then depth += 1
                If t.Kind = K.RP Then depth -= 1
                If depth = 1 AndAlso colStart AndAlso (t.Kind = K.Word OrElse t.Kind = K.Name) AndAlso Not t.Is_("CONSTRAINT") AndAlso Not t.Is_("PRIMARY") AndAlso Not t.Is_("FOREIGN") AndAlso Not t.Is_("UNIQUE") Then
                    r.Add(t)
                    i += 1
                    i = ColumnType(toks, i, r, True)
                    colStart = False
                    Continue While
                End If
                colStart = (depth = 1 AndAlso t.Kind = K.Comma) OrElse (depth = 1 AndAlso t.Kind = K.LP AndAlso r.Count = 3)
                r.Add(t)
                i += 1
            End While
            Return r
        End Function

        ' Copies a Jet column type at toks(i) into r; COUNTER becomes SQLite's AUTOINCREMENT key,
        ' text types compare without regard to case, as Jet's do.
        Private Shared Function ColumnType(toks As List(Of Tok), i As Integer, r As List(Of Tok), keepNotNull As Boolean) As Integer
            If i >= toks.Count Then Return i
            Dim t = toks(i)
            Dim name = t.Text.ToUpperInvariant()
            If name = "COUNTER" OrElse name = "AUTOINCREMENT" OrElse name = "IDENTITY" Then
                r.AddRange(Words("INTEGER", "PRIMARY", "KEY", "AUTOINCREMENT"))
                i += 1
                ' A COUNTER(seed, increment) has its parenthesised seed and increment skipped
                ' here, so numbering always starts at 1 and steps by 1. Jet uses the given values.
                If i < toks.Count AndAlso toks(i).Kind = K.LP Then i = Match(toks, i, 1) + 1
                ' drop a PRIMARY KEY written after it
                While i < toks.Count AndAlso Not (toks(i).Kind = K.Comma OrElse toks(i).Kind = K.RP)
                    If toks(i).Is_("PRIMARY") AndAlso i + 1 < toks.Count AndAlso toks(i + 1).Is_("KEY") Then
                        i += 2
                    Else
                        r.Add(toks(i))
                        i += 1
                    End If
                End While
                Return i
            End If
            r.Add(t)
            ' MEMO keeps its text as written ("0123"): SQLite reads a type name without TEXT, CHAR
            ' or CLOB as a number's.
            If TypeOfDeclared(name) Is GetType(String) AndAlso Not (name.Contains("TEXT") OrElse name.Contains("CHAR") OrElse name.Contains("CLOB")) Then r.Add(New Tok(K.Word, "TEXT"))
            i += 1
            If i < toks.Count AndAlso toks(i).Kind = K.LP Then
                Dim e = Match(toks, i, 1)
                r.AddRange(toks.GetRange(i, e - i + 1))
                i = e + 1
            End If
            Dim text = TypeOfDeclared(name) Is GetType(String)
            While i < toks.Count AndAlso Not (toks(i).Kind = K.Comma OrElse toks(i).Kind = K.RP)
                If Not keepNotNull AndAlso toks(i).Is_("NOT") AndAlso i + 1 < toks.Count AndAlso toks(i + 1).Is_("NULL") Then
                    i += 2
                Else
                    r.Add(toks(i))
                    i += 1
                End If
            End While
            If text Then r.AddRange(Words("COLLATE", "NOCASE"))
            Return i
        End Function

        Private Shared Function AlterTable(toks As List(Of Tok), cn As SqliteConnection) As List(Of List(Of Tok))
            Dim table = toks(2)
            Dim result As New List(Of List(Of Tok))
            Dim i = 3
            Dim action = toks(i).Text.ToUpperInvariant()
            i += 1
            If action = "ADD" AndAlso i < toks.Count AndAlso toks(i).Is_("CONSTRAINT") Then
                ' Relations are kept by the program's own checks; SQLite only checks both tables.
                Dim kind = If(i + 2 < toks.Count, toks(i + 2).Text.ToUpperInvariant(), "")
                If kind = "FOREIGN" Then
                    Dim ref = toks.FindIndex(Function(x) x.Is_("REFERENCES"))
                    Dim probe = Words("SELECT", "1", "FROM")
                    probe.Add(table)
                    probe.AddRange(Words("WHERE", "0"))
                    result.Add(probe)
                    If ref > 0 AndAlso ref + 1 < toks.Count Then
                        probe = Words("SELECT", "1", "FROM")
                        probe.Add(toks(ref + 1))
                        probe.AddRange(Words("WHERE", "0"))
                        result.Add(probe)
                    End If
                Else
                    Dim lp = toks.FindIndex(i, Function(x) x.Kind = K.LP)
                    ' This covers every constraint other than FOREIGN. ADD CONSTRAINT ... PRIMARY
                    ' KEY is made only a unique index, so its columns still take Null, which Jet's
                    ' primary key refuses.
                    Dim r = Words("CREATE", "UNIQUE", "INDEX")
                    r.Add(toks(i + 1))
                    r.Add(New Tok(K.Word, "ON"))
                    r.Add(table)
                    r.AddRange(toks.GetRange(lp, Match(toks, lp, 1) - lp + 1))
                    result.Add(r)
                End If
                Return result
            End If
            If action = "DROP" AndAlso i < toks.Count AndAlso toks(i).Is_("CONSTRAINT") Then
                ' DROP INDEX IF EXISTS passes silently when no such constraint exists, where Jet
                ' reports an error. The table named in the statement is not checked against the
                ' index.
                Dim r = Words("DROP", "INDEX", "IF", "EXISTS")
                r.Add(toks(i + 1))
                result.Add(r)
                Return result
            End If
            If i < toks.Count AndAlso toks(i).Is_("COLUMN") Then i += 1
            Dim column = toks(i)
            i += 1
            If action = "ADD" Then
                Dim r = Words("ALTER", "TABLE")
                r.Add(table)
                r.AddRange(Words("ADD", "COLUMN"))
                r.Add(column)
                ' NOT NULL is dropped from an added column, so later rows may leave it Null here.
                ' Jet refuses Null in such a column.
                ColumnType(toks, i, r, False)
                result.Add(r)
            ElseIf action = "DROP" Then
                Dim r = Words("ALTER", "TABLE")
                r.Add(table)
                r.AddRange(Words("DROP", "COLUMN"))
                r.Add(column)
                result.Add(r)
            ElseIf action = "ALTER" Then
                Dim def As New List(Of Tok)
                ColumnType(toks, i, def, True)
                result.AddRange(Rebuild(cn, Unquote(table.Text), Unquote(column.Text), def))
            Else
                Throw New OleDbException("Syntax error in ALTER TABLE statement.")
            End If
            Return result
        End Function

        Private Shared Function Unquote(s As String) As String
            If s.StartsWith("[") AndAlso s.EndsWith("]") Then Return s.Substring(1, s.Length - 2)
            Return s
        End Function

        ' ALTER COLUMN: SQLite keeps a column's type in the table's definition, so the table is
        ' made again with the new type and its rows and indexes copied over.
        Private Shared Function Rebuild(cn As SqliteConnection, table As String, column As String, def As List(Of Tok)) As List(Of List(Of Tok))
            Dim cols As New List(Of String)
            Dim defs As New List(Of String)
            Dim pks As New List(Of String)
            Dim found = False
            Dim realName = table
            Using c = cn.CreateCommand()
                c.CommandText = "SELECT name FROM sqlite_master WHERE type='table' AND name=@t COLLATE NOCASE"
                c.Parameters.Add(New SqliteParameter("@t", table))
                Dim n = c.ExecuteScalar()
                If n Is Nothing Then Throw New OleDbException("Cannot find table or constraint.")
                realName = CStr(n)
            End Using
            Using c = cn.CreateCommand()
                c.CommandText = "PRAGMA table_info(""" & realName.Replace("""", """""") & """)"
                Using r = c.ExecuteReader()
                    While r.Read()
                        Dim name = CStr(r("name"))
                        Dim q = "[" & name & "]"
                        cols.Add(q)
                        If String.Equals(name, column, StringComparison.OrdinalIgnoreCase) Then
                            found = True
                            defs.Add(q & " " & Render(def).Sql)
                        Else
                            Dim d = q & " " & CStr(r("type"))
                            If TypeOfDeclared(CStr(r("type"))) Is GetType(String) Then d &= " COLLATE NOCASE"
                            If Convert.ToInt64(r("notnull")) <> 0 Then d &= " NOT NULL"
                            If Not TypeOf r("dflt_value") Is DBNull Then d &= " DEFAULT " & CStr(r("dflt_value"))
                            defs.Add(d)
                        End If
                        If Convert.ToInt64(r("pk")) > 0 Then pks.Add(q)
                    End While
                End Using
            End Using
            If Not found Then Throw New OleDbException("Field '" & column & "' does not exist in table '" & table & "'.")
            Dim indexes As New List(Of String)
            Using c = cn.CreateCommand()
                c.CommandText = "SELECT sql FROM sqlite_master WHERE type='index' AND tbl_name=@t AND sql IS NOT NULL"
                c.Parameters.Add(New SqliteParameter("@t", realName))
                Using r = c.ExecuteReader()
                    While r.Read()
                        indexes.Add(CStr(r(0)))
                    End While
                End Using
            End Using
            If pks.Count > 0 Then defs.Add("PRIMARY KEY (" & String.Join(",", pks) & ")")
            Dim tmp = "[" & realName & "_jetalter]"
            Dim list As New List(Of String) From {
                "CREATE TABLE " & tmp & " (" & String.Join(", ", defs) & ")",
                "INSERT INTO " & tmp & " SELECT " & String.Join(",", cols) & " FROM [" & realName & "]",
                "DROP TABLE [" & realName & "]",
                "ALTER TABLE " & tmp & " RENAME TO [" & realName & "]"}
            list.AddRange(indexes)
            Dim result As New List(Of List(Of Tok))
            For Each s In list
                result.Add(New List(Of Tok) From {New Tok(K.Word, s)})
            Next
            Return result
        End Function

        ' ---- values ----

        Private Const IsoFormat As String = "yyyy-MM-dd HH:mm:ss"

        Friend Shared Function IsoText(d As Date) As String
            Return d.ToString(IsoFormat, CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function TryIsoDate(s As String, ByRef d As Date) As Boolean
            If s Is Nothing OrElse s.Length < 10 OrElse s(4) <> "-"c Then Return False
            Return Date.TryParseExact(s, New String() {IsoFormat, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
        End Function

        ' The 'dd/MMM/yyyy' text that sqlDate writes (month by name, in the current culture or English).
        Friend Shared Function TryShortDate(s As String, ByRef d As Date) As Boolean
            If s.Length < 8 OrElse s.Length > 30 OrElse Not Regex.IsMatch(s, "^\d{1,2}[-/ ][^\d\s/-]{3,}[-/ ]\d{4}( \d{1,2}:\d{2}(:\d{2})?( ?[AaPp][Mm])?)?$") Then Return False
            Dim fmts = New String() {"dd/MMM/yyyy", "d/MMM/yyyy", "dd-MMM-yyyy", "d-MMM-yyyy", "dd MMM yyyy", "dd/MMM/yyyy HH:mm:ss", "dd/MMM/yyyy hh:mm:ss tt", "dd/MMMM/yyyy"}
            Return Date.TryParseExact(s, fmts, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) OrElse
                   Date.TryParseExact(s, fmts, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d)
        End Function

        Friend Shared Function ParseDate(s As String) As Date
            Dim d As Date
            If TryIsoDate(s, d) OrElse TryShortDate(s, d) Then Return d
            If Date.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            If Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            Throw New OleDbException("Syntax error in date in query expression '#" & s & "#'.")
        End Function

        ' A parameter's value as SQLite stores it: dates as text, Booleans as -1/0.
        Friend Shared Function ToStorage(v As Object, trimText As Boolean) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
            If TypeOf v Is Boolean Then Return If(CBool(v), -1L, 0L)
            If TypeOf v Is Date Then Return IsoText(CDate(v))
            ' Decimal values, including Currency, are stored as Double here. A value with more
            ' digits than a Double holds comes back slightly changed, where Jet keeps Currency
            ' values exact.
            If TypeOf v Is Decimal Then Return CDbl(v)
            If TypeOf v Is Single Then Return CDbl(CSng(v))
            If TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer Then Return Convert.ToInt64(v)
            If TypeOf v Is Char Then Return v.ToString()
            If TypeOf v Is String Then
                Dim s = CStr(v)
                Dim d As Date
                ' Any text parameter in the 'dd/MMM/yyyy' form is stored as ISO date text, even
                ' when it goes into a text column. Jet stores such text as written.
                If TryShortDate(s, d) Then Return IsoText(d)
                If trimText Then Return s.TrimEnd(" "c)
                Return s
            End If
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v)
            Return v
        End Function

        ' The stored value, without Mono.Data.Sqlite's own conversion by declared type.
        Friend Shared Function ReadRaw(r As SqliteDataReader, i As Integer) As Object
            Try
                Return r.GetValue(i)
            Catch ex As FormatException
                Return r.GetString(i)
            Catch ex As InvalidCastException
                Return r.GetString(i)
            End Try
        End Function

        Friend Shared Function TypeOfDeclared(declared As String) As Type
            If String.IsNullOrEmpty(declared) Then Return Nothing
            Dim name = declared.ToUpperInvariant().Trim()
            Dim p = name.IndexOfAny(New Char() {"("c, " "c})
            If p > 0 Then name = name.Substring(0, p)
            Select Case name
                Case "COUNTER", "AUTOINCREMENT", "LONG", "INTEGER", "INT", "INT4", "IDENTITY", "MEDIUMINT"
                    Return GetType(Integer)
                Case "SHORT", "SMALLINT", "INT2"
                    Return GetType(Short)
                Case "BYTE", "TINYINT"
                    Return GetType(Byte)
                Case "BIGINT", "INT8"
                    Return GetType(Long)
                Case "YESNO", "BIT", "BOOLEAN", "BOOL", "LOGICAL"
                    Return GetType(Boolean)
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC", "DEC"
                    Return GetType(Decimal)
                Case "DOUBLE", "FLOAT", "REAL", "NUMBER", "FLOAT8"
                    Return GetType(Double)
                Case "SINGLE", "FLOAT4"
                    Return GetType(Single)
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP", "SMALLDATETIME"
                    Return GetType(Date)
                Case "TEXT", "MEMO", "VARCHAR", "CHAR", "NVARCHAR", "NCHAR", "LONGTEXT", "STRING", "CHARACTER", "NTEXT", "LONGCHAR", "NOTE", "CLOB", "VARCHAR2"
                    Return GetType(String)
                Case "BLOB", "BINARY", "VARBINARY", "IMAGE", "OLEOBJECT", "LONGBINARY", "GENERAL"
                    Return GetType(Byte())
            End Select
            Return Nothing
        End Function

        ' The type of a column with no declared type, from its values: whole numbers as Int32
        ' (Int64 if one does not fit), other numbers as Double, date texts as Date, else String.
        Friend Shared Function InferType(rows As List(Of Object()), i As Integer) As Type
            Dim anyInt = False, anyBig = False, anyReal = False, anyText = False, allDates = True, anyBlob = False
            For Each row In rows
                Dim v = row(i)
                If v Is Nothing OrElse v Is DBNull.Value Then Continue For
                If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then
                    anyInt = True
                    Dim l = Convert.ToInt64(v)
                    If l > Integer.MaxValue OrElse l < Integer.MinValue Then anyBig = True
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                    anyReal = True
                ElseIf TypeOf v Is Byte() Then
                    anyBlob = True
                ElseIf TypeOf v Is Date Then
                    anyText = True
                Else
                    anyText = True
                    Dim d As Date
                    If allDates AndAlso Not TryIsoDate(Convert.ToString(v, CultureInfo.InvariantCulture), d) Then allDates = False
                End If
            Next
            If anyText Then Return If(allDates AndAlso Not anyInt AndAlso Not anyReal, GetType(Date), GetType(String))
            If anyBlob Then Return GetType(Byte())
            If anyReal Then Return GetType(Double)
            If anyBig Then Return GetType(Long)
            If anyInt Then Return GetType(Integer)
            Return GetType(String)
        End Function

        Friend Shared Function ToJet(v As Object, t As Type) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
            If v.GetType() Is t Then Return v
            Try
                If t Is GetType(Date) Then
                    If TypeOf v Is String Then Return ParseDate(CStr(v))
                    If TypeOf v Is Double OrElse TypeOf v Is Long Then Return Date.FromOADate(Convert.ToDouble(v))
                    Return Convert.ToDateTime(v)
                End If
                If t Is GetType(Boolean) Then
                    If TypeOf v Is String Then Return JetFunctions.Truth(v)
                    Return Convert.ToDouble(v) <> 0
                End If
                If t Is GetType(String) Then
                    If TypeOf v Is Date Then Return JetFunctions.Text(IsoText(CDate(v)))
                    If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
                    Return JetFunctions.Text(v)
                End If
                If t Is GetType(Byte()) Then Return v
                If TypeOf v Is String Then v = JetFunctions.Num(v)
                If TypeOf v Is Boolean Then v = If(CBool(v), -1, 0)
                If t Is GetType(Integer) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) OrElse t Is GetType(Long) Then
                    If TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single Then v = Math.Round(Convert.ToDouble(v))
                End If
                Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is InvalidCastException
                Return v
            End Try
        End Function

        Friend Shared Function Message(ex As SqliteException) As String
            Dim m = ex.Message
            Dim nl = m.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
            If nl >= 0 AndAlso nl < m.Length - 1 Then m = m.Substring(nl + 1).Trim()
            Return m
        End Function
    End Class

End Namespace
