' Stand-in for the Access (Jet/ACE) SQL dialect: translates the Access SQL the program sends into
' SQLite SQL, and runs TRANSFORM ... PIVOT crosstabs. Part of the stand-in for the Access OLE DB
' provider, ADODB and ADOX that hands on to SQLite; compiled off Windows only.
'
' Storage conventions of the stand-in (a database is a plain SQLite 3 file):
'   Access type      SQLite declared type                    .NET type on Fill
'   Text(n)          TEXT(n) COLLATE NOCASE                  String   (compares case-insensitively)
'   Long             INTEGER                                 Int32
'   Integer          SMALLINT                                Int16
'   Byte             TINYINT                                 Byte
'   Single           FLOAT                                   Single
'   Currency         CURRENCY                                Decimal  (stored as REAL)
'   Yes/No           YESNO NOT NULL DEFAULT 0                Boolean  (stored 0/1)
'   Date/Time        OADATE                                  DateTime (stored as REAL OLE Automation date,
'                                                                      days since 30/12/1899, so date arithmetic is numeric)
'   AutoNumber       INTEGER PRIMARY KEY AUTOINCREMENT       Int32
' Access index N of table T is the SQLite index [T.N]; the primary key is the unique index [T.PrimaryKey].
Option Strict On
Option Infer On
Imports System.Globalization
Imports System.Linq

Namespace Global.System.Data.OleDb

    Partial Friend NotInheritable Class AccessDb

        Friend Class Query
            Friend Sql As String
            ''' <summary>T of "SELECT * / T.* FROM T [WHERE] [ORDER BY]", the builder's base table; else Nothing.</summary>
            Friend BaseTable As String
            ''' <summary>Declared type of aliased Int/Min/Max/First/Last(column) results, e.g. Int([DateHeureDebut]) AS DateDeb.</summary>
            Friend Aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        End Class

        ''' <summary>
        ''' Access SQL to SQLite: DELETE t.col FROM → DELETE FROM; UPDATE t SET t.col → SET col;
        ''' #MM/dd/yyyy [HH:mm:ss]# → OLE date number; Now(), Date() → number; Int( → floor(;
        ''' IsNull(x) → ((x) IS NULL); Yes/True → 1, No/False → 0; "text" → 'text'; &amp; → ||; trailing ;.
        ''' [names], IIf, Is [Not] Null, RIGHT JOIN and derived tables are SQLite's own.
        ''' A plain SELECT * / T.* FROM T without ORDER BY gets ORDER BY the primary key.
        ''' </summary>
        Friend Function Translate(accessSql As String) As Query
            Dim tk = Tokens(accessSql), q As New Query
            If tk.Count > 0 AndAlso tk(tk.Count - 1) = ";" Then tk.RemoveAt(tk.Count - 1)
            Dim first = If(tk.Count > 0, tk(0).ToUpperInvariant(), "")
            If first = "DELETE" Then
                Dim f = Find(tk, "FROM", 0)
                If f > 1 Then tk.RemoveRange(1, f - 1)
            ElseIf first = "UPDATE" Then
                For i = tk.Count - 2 To 2 Step -1
                    If tk(i + 1) = "." AndAlso Same(tk(i), tk(1)) Then tk.RemoveRange(i, 2)
                Next
            End If

            Dim out As New List(Of String), closers As New Stack(Of String), k = 0
            While k < tk.Count
                Dim t = tk(k), u = t.ToUpperInvariant()
                Dim nx = If(k + 1 < tk.Count, tk(k + 1), ""), qualified = nx = "." OrElse (k > 0 AndAlso tk(k - 1) = ".")
                If t.StartsWith("#") Then
                    out.Add(Num(AccessDate(t)))
                ElseIf t.StartsWith("""") Then
                    out.Add("'" & t.Substring(1, t.Length - 2).Replace("""""", """").Replace("'", "''") & "'")
                ElseIf t = "(" Then
                    closers.Push(")") : out.Add(t)
                ElseIf t = ")" Then
                    out.Add(closers.Pop())
                ElseIf t = "&" Then
                    out.Add("||")
                ElseIf qualified Then
                    out.Add(t)
                ElseIf (u = "NOW" OrElse u = "DATE") AndAlso nx = "(" AndAlso k + 2 < tk.Count AndAlso tk(k + 2) = ")" Then
                    out.Add(Num(If(u = "NOW", DateTime.Now, DateTime.Today).ToOADate())) : k += 2
                ElseIf u = "ISNULL" AndAlso nx = "(" Then
                    out.Add("((") : closers.Push(") IS NULL)") : k += 1
                ElseIf u = "INT" AndAlso nx = "(" Then
                    out.Add("floor")
                ElseIf u = "YES" OrElse u = "TRUE" Then
                    out.Add("1")
                ElseIf u = "NO" OrElse u = "FALSE" Then
                    out.Add("0")
                Else
                    out.Add(t)
                End If
                k += 1
            End While
            q.Sql = Join(out)

            Dim iFrom = Find(tk, "FROM", 0)
            If first <> "SELECT" OrElse iFrom < 0 Then Return q
            For Each item In SplitTop(tk, 1, iFrom)
                Dim n = item.Count
                If (n = 6 OrElse (n = 8 AndAlso item(3) = ".")) AndAlso item(1) = "(" AndAlso item(n - 3) = ")" AndAlso item(n - 2).Equals("AS", StringComparison.OrdinalIgnoreCase) Then
                    Dim fn = item(0).ToUpperInvariant(), decl = ColumnDecl(Unbracket(item(n - 4)))
                    If fn = "INT" AndAlso decl <> "OADATE" Then decl = Nothing
                    If decl IsNot Nothing AndAlso {"INT", "MIN", "MAX", "FIRST", "LAST"}.Contains(fn) Then q.Aliases(Unbracket(item(n - 1))) = decl
                End If
            Next
            Dim after = If(iFrom + 2 < tk.Count, tk(iFrom + 2).ToUpperInvariant(), ""), star = tk.IndexOf("*")
            If iFrom + 1 < tk.Count AndAlso tk(iFrom + 1) <> "(" AndAlso star > 0 AndAlso star < iFrom AndAlso {"", "WHERE", "ORDER"}.Contains(after) Then
                q.BaseTable = Unbracket(tk(iFrom + 1))
                Dim pk = PrimaryKey(q.BaseTable)
                If pk.Length > 0 AndAlso Find(tk, "ORDER", iFrom) < 0 Then q.Sql &= " ORDER BY " & String.Join(", ", pk.Select(Function(c) "[" & c & "]"))
            End If
            Return q
        End Function

        ''' <summary>
        ''' TRANSFORM agg AS a SELECT s FROM ... GROUP BY g PIVOT p: one row per group with the columns s
        ''' (where [a] stands for the argument of agg), then one column per distinct p, named by the value
        ''' (Null → "&lt;&gt;"), in ascending order; empty cells are DBNull.
        ''' </summary>
        Private Function Crosstab(tk As List(Of String)) As DataTable
            If tk(tk.Count - 1) = ";" Then tk.RemoveAt(tk.Count - 1)
            Dim iSel = Find(tk, "SELECT", 0), iFrom = Find(tk, "FROM", iSel), iGroup = Find(tk, "GROUP", iFrom), iPivot = Find(tk, "PIVOT", iGroup)
            Dim aggAlias = Unbracket(tk(iSel - 1)), agg = Join(tk.GetRange(1, iSel - 3))
            Dim open = tk.IndexOf("("), depth = 0, close = open
            Do
                If tk(close) = "(" Then depth += 1 Else If tk(close) = ")" Then depth -= 1
                close += 1
            Loop While depth > 0
            Dim arg = "(" & Join(tk.GetRange(open + 1, close - open - 2)) & ")"
            Dim sel = Join(tk.GetRange(iSel + 1, iFrom - iSel - 1).Select(Function(t) If(Unbracket(t).Equals(aggAlias, StringComparison.OrdinalIgnoreCase), arg, t)).ToList())
            Dim fromWhere = Join(tk.GetRange(iFrom, iGroup - iFrom)), pivot = Join(tk.GetRange(iPivot + 1, tk.Count - iPivot - 1))
            Dim groups = SplitTop(tk, iGroup + 2, iPivot).Select(Function(g) Join(g)).ToList()
            Dim gSel = String.Join(", ", groups.Select(Function(g, i) g & " AS __g" & i)), gBy = " GROUP BY " & String.Join(", ", groups)
            Dim heads = Fill("SELECT " & sel & ", " & gSel & " " & fromWhere & gBy & " ORDER BY " & String.Join(", ", groups))
            Dim cells = Fill("SELECT " & gSel & ", " & pivot & " AS __p, " & agg & " AS __v " & fromWhere & gBy & ", " & pivot)

            Dim nHead = heads.Columns.Count - groups.Count, res As New DataTable
            For i = 0 To nHead - 1
                res.Columns.Add(heads.Columns(i).ColumnName, heads.Columns(i).DataType)
            Next
            Dim pName = Function(v As Object) If(v Is DBNull.Value, "<>", Convert.ToString(v, CultureInfo.InvariantCulture))
            For Each name In cells.Rows.Cast(Of DataRow)().Select(Function(r) pName(r("__p"))).Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(Function(s) If(s = "<>", "", s), StringComparer.OrdinalIgnoreCase)
                res.Columns.Add(name, cells.Columns("__v").DataType)
            Next
            Dim key = Function(r As DataRow) String.Join(ChrW(1), Enumerable.Range(0, groups.Count).Select(Function(i) Convert.ToString(r("__g" & i), CultureInfo.InvariantCulture)))
            Dim byKey As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
            For Each h As DataRow In heads.Rows
                Dim r = res.NewRow()
                For i = 0 To nHead - 1
                    r(i) = h(i)
                Next
                res.Rows.Add(r)
                byKey(key(h)) = r
            Next
            For Each c As DataRow In cells.Rows
                byKey(key(c))(pName(c("__p"))) = c("__v")
            Next
            res.AcceptChanges()
            Return res
        End Function

        ''' <summary>Declared type of a column name in any table of the database (first found), or Nothing.</summary>
        Private Function ColumnDecl(column As String) As String
            Dim r = Read("SELECT p.type FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type='table' AND p.name=@p0 COLLATE NOCASE", column)
            Return If(r.Rows.Count = 0, Nothing, CStr(r.Rows(0)(0)).Split("("c)(0).ToUpperInvariant())
        End Function

        ''' <summary>Access SQL tokens: 'strings', "strings", [names], #dates#, words, numbers, operators.</summary>
        Friend Shared Function Tokens(s As String) As List(Of String)
            Dim tk As New List(Of String), i = 0
            While i < s.Length
                Dim ch = s(i), j = i + 1
                If Char.IsWhiteSpace(ch) Then i += 1 : Continue While
                If ch = "'"c OrElse ch = """"c Then
                    Do
                        j = s.IndexOf(ch, j) + 1
                        If j = 0 Then j = s.Length : Exit Do
                        If j < s.Length AndAlso s(j) = ch Then j += 1 Else Exit Do
                    Loop
                ElseIf ch = "["c OrElse ch = "#"c Then
                    j = s.IndexOf(If(ch = "["c, "]"c, "#"c), j) + 1
                    If j = 0 Then j = s.Length
                ElseIf Char.IsLetterOrDigit(ch) OrElse ch = "_"c Then
                    While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse (s(j) = "."c AndAlso Char.IsDigit(ch)))
                        j += 1
                    End While
                ElseIf j < s.Length AndAlso {"<>", "<=", ">=", "!=", "||"}.Contains(s.Substring(i, 2)) Then
                    j += 1
                End If
                tk.Add(s.Substring(i, j - i))
                i = j
            End While
            Return tk
        End Function

        ''' <summary>Index of word at parenthesis depth 0 from start, or -1.</summary>
        Private Shared Function Find(tk As List(Of String), word As String, start As Integer) As Integer
            Dim depth = 0
            For i = Math.Max(start, 0) To tk.Count - 1
                If tk(i) = "(" Then
                    depth += 1
                ElseIf tk(i) = ")" Then
                    depth -= 1
                ElseIf depth = 0 AndAlso tk(i).Equals(word, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>Tokens [start, stop) split at the commas of depth 0.</summary>
        Private Shared Function SplitTop(tk As List(Of String), start As Integer, [stop] As Integer) As List(Of List(Of String))
            Dim parts As New List(Of List(Of String)) From {New List(Of String)}, depth = 0
            For i = start To [stop] - 1
                If tk(i) = "(" Then depth += 1
                If tk(i) = ")" Then depth -= 1
                If tk(i) = "," AndAlso depth = 0 Then parts.Add(New List(Of String)) Else parts(parts.Count - 1).Add(tk(i))
            Next
            Return parts
        End Function

        Private Shared Function Join(tk As IList(Of String)) As String
            Dim sb As New Text.StringBuilder
            For i = 0 To tk.Count - 1
                If i > 0 AndAlso tk(i) <> "." AndAlso tk(i - 1) <> "." Then sb.Append(" "c)
                sb.Append(tk(i))
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Unbracket(name As String) As String
            Return name.TrimStart("["c).TrimEnd("]"c)
        End Function

        Private Shared Function Same(a As String, b As String) As Boolean
            Return Unbracket(a).Equals(Unbracket(b), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function Num(d As Double) As String
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>#month/day/year [time]# (also . or - as separator, or year first) to an OLE Automation date.</summary>
        Private Shared Function AccessDate(literal As String) As Double
            Dim p = literal.Trim("#"c).Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            Dim d = p(0).Split("/"c, "."c, "-"c).Select(Function(x) Integer.Parse(x, CultureInfo.InvariantCulture)).ToArray()
            Dim dt = If(d(0) > 31, New DateTime(d(0), d(1), d(2)), New DateTime(d(2), d(0), d(1)))
            If p.Length > 1 Then dt = dt.Add(TimeSpan.Parse(p(1).Trim(), CultureInfo.InvariantCulture))
            Return dt.ToOADate()
        End Function
    End Class

End Namespace
