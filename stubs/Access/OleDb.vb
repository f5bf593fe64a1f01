' Stand-in for the Access OLE DB provider (System.Data.OleDb), handing on to SQLite through
' Mono.Data.Sqlite. Compiled into the program off Windows only (vbproj Condition
' "'$(OS)' != 'Windows_NT'"), where the real System.Data.OleDb throws NotImplementedException.
' Only the members the program calls. Storage conventions: see AccessSql.vb.
Option Strict On
Option Infer On
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Public Property ConnectionString As String
        Friend Db As AccessDb

        Public Sub New()
        End Sub
        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            ' Opening an already open connection does nothing here. The real OleDbConnection.Open
            ' throws InvalidOperationException when the connection is already open.
            If Db Is Nothing Then Db = AccessDb.Acquire(ConnectionString)
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then Db.Release()
            Db = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>User tables only (column TABLE_NAME); the restrictions are not read.</summary>
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' The schema Guid is ignored too, so every call gives this list of user tables. The
            ' real provider returns the rowset that the Guid names, with more columns than these
            ' two.
            Dim dt As New DataTable("Tables")
            dt.Columns.Add("TABLE_NAME")
            dt.Columns.Add("TABLE_TYPE")
            For Each r In AccessDb.Run(Me, Function(db) db.Read("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%'")).Rows
                dt.Rows.Add(r(0), "TABLE")
            Next
            Return dt
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        ' Set on commands made by OleDbCommandBuilder: "I", "U" or "D", the base table and its key.
        Friend Kind As Char, BaseTable As String, Keys As String()

        Public Sub New()
        End Sub
        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            ' Run opens a closed connection around the statement and closes it again afterwards.
            ' The real ExecuteNonQuery throws InvalidOperationException when its connection is not
            ' open.
            Return AccessDb.Run(Connection, Function(db) db.Execute(db.Translate(CommandText).Sql))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand
        Public Property InsertCommand As OleDbCommand
        Public Property UpdateCommand As OleDbCommand
        Public Property DeleteCommand As OleDbCommand

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        ''' <summary>A new table takes the typed result; an existing one gets the rows appended (no key, as Fill without AddWithKey).</summary>
        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Dim src = AccessDb.Run(SelectCommand.Connection, Function(db) db.Fill(SelectCommand.CommandText))
            If Not dataSet.Tables.Contains(srcTable) Then
                src.TableName = srcTable
                dataSet.Tables.Add(src)
                Return src.Rows.Count
            End If
            Dim t = dataSet.Tables(srcTable)
            For Each c As DataColumn In src.Columns
                If Not t.Columns.Contains(c.ColumnName) Then t.Columns.Add(c.ColumnName, c.DataType)
            Next
            For Each r As DataRow In src.Rows
                Dim n = t.NewRow()
                For Each c As DataColumn In src.Columns
                    n(c.ColumnName) = r(c)
                Next
                t.Rows.Add(n)
                n.AcceptChanges()
            Next
            Return src.Rows.Count
        End Function

        ''' <summary>Writes each Added / Modified / Deleted row with the builder's command, then AcceptChanges it.</summary>
        Public Function Update(dataSet As DataSet, srcTable As String) As Integer
            Dim n = 0
            For Each row In dataSet.Tables(srcTable).Rows.Cast(Of DataRow)().ToArray()
                Dim cmd As OleDbCommand
                Select Case row.RowState
                    Case DataRowState.Added : cmd = InsertCommand
                    Case DataRowState.Modified : cmd = UpdateCommand
                    Case DataRowState.Deleted : cmd = DeleteCommand
                    Case Else : Continue For
                End Select
                ' Only commands made by OleDbCommandBuilder are run, and they are run by their
                ' Kind, BaseTable and Keys. The real adapter runs the CommandText and parameters
                ' of whatever command it holds.
                If cmd Is Nothing OrElse cmd.BaseTable Is Nothing Then Throw New InvalidOperationException("Update requires a valid command from OleDbCommandBuilder for " & row.RowState.ToString() & " rows.")
                AccessDb.Run(cmd.Connection, Function(db) db.WriteRow(cmd.Kind, cmd.BaseTable, cmd.Keys, row))
                row.AcceptChanges()
                n += 1
            Next
            Return n
        End Function
    End Class

    ''' <summary>INSERT / UPDATE / DELETE on the single base table of a "SELECT * / T.* FROM T ..." adapter, keyed on its primary key.</summary>
    Public Class OleDbCommandBuilder
        Private ReadOnly Adapter As OleDbDataAdapter

        Public Sub New(adapter As OleDbDataAdapter)
            ' The builder only keeps the adapter. The real builder hooks the adapter's RowUpdating
            ' to supply missing commands, but this one does not, so Update throws unless the
            ' results of the Get…Command calls have been set on the adapter.
            Me.Adapter = adapter
        End Sub

        Public Function GetInsertCommand() As OleDbCommand
            Return Make("I"c)
        End Function
        Public Function GetUpdateCommand() As OleDbCommand
            Return Make("U"c)
        End Function
        Public Function GetDeleteCommand() As OleDbCommand
            Return Make("D"c)
        End Function

        Private Function Make(kind As Char) As OleDbCommand
            Dim sel = Adapter.SelectCommand
            Dim table = AccessDb.Run(sel.Connection, Function(db) db.Translate(sel.CommandText).BaseTable)
            If table Is Nothing Then Throw New InvalidOperationException("Dynamic SQL generation is not supported against a SelectCommand that does not return any base table information.")
            Dim keys = AccessDb.Run(sel.Connection, Function(db) db.PrimaryKey(table))
            If kind <> "I"c AndAlso keys.Length = 0 Then Throw New InvalidOperationException("Dynamic SQL generation is not supported against a SelectCommand that does not return any key column information.")
            ' The CommandText is only a marker built from kind and table, not SQL. The real
            ' builder returns parameterised INSERT, UPDATE or DELETE text.
            Return New OleDbCommand(kind & " " & table, sel.Connection) With {.Kind = kind, .BaseTable = table, .Keys = keys}
        End Function
    End Class

    ''' <summary>One shared SQLite connection per database file; every use is serialised with SyncLock Cn.</summary>
    Partial Friend NotInheritable Class AccessDb
        Private Shared ReadOnly Files As New Dictionary(Of String, AccessDb)(StringComparer.Ordinal)
        Private ReadOnly Path As String
        Private Users As Integer
        Friend ReadOnly Cn As SqliteConnection

        Friend Class Raw
            Friend Names As String(), Decls As String(), Rows As New List(Of Object())
        End Class

        ''' <summary>Opens (or shares) the file named by "Data Source=" of an Access connection string; the rest is ignored.</summary>
        Friend Shared Function Acquire(connectionString As String) As AccessDb
            Dim file As String = Nothing
            For Each part In If(connectionString, "").Split(";"c)
                Dim kv = part.Split({"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then file = kv(1).Trim()
            Next
            If String.IsNullOrEmpty(file) Then Throw New ArgumentException("No Data Source in the connection string.")
            If IO.Path.DirectorySeparatorChar = "/"c Then file = file.Replace("\"c, "/"c)
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("Could not find file '" & file & "'.", file)
            file = IO.Path.GetFullPath(file)
            SyncLock Files
                Dim db As AccessDb = Nothing
                If Not Files.TryGetValue(file, db) Then
                    db = New AccessDb(file)
                    Files.Add(file, db)
                End If
                db.Users += 1
                Return db
            End SyncLock
        End Function

        ''' <summary>Runs f on the connection's database, opening and closing a closed connection around it as ADO.NET adapters do.</summary>
        Friend Shared Function Run(Of T)(cn As OleDbConnection, f As Func(Of AccessDb, T)) As T
            If cn Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Dim wasClosed = cn.Db Is Nothing
            If wasClosed Then cn.Open()
            Try
                Return f(cn.Db)
            Finally
                If wasClosed Then cn.Close()
            End Try
        End Function

        Private Sub New(file As String)
            Path = file
            Cn = New SqliteConnection("Data Source=" & file & ";Version=3;Default Timeout=30")
            Cn.Open()
        End Sub

        Friend Sub Release()
            SyncLock Files
                Users -= 1
                If Users > 0 Then Return
                Files.Remove(Path)
                SyncLock Cn
                    Cn.Dispose()
                End SyncLock
            End SyncLock
        End Sub

        Private Function NewCommand(sql As String, args As IList(Of Object)) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, Cn)
            For i = 0 To args.Count - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            Return cmd
        End Function

        Friend Function Execute(sql As String, ParamArray args As Object()) As Integer
            SyncLock Cn
                Using cmd = NewCommand(sql, args)
                    Return cmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        ''' <summary>Raw SQLite result: names, declared types ("" for expressions) and storage-class values.</summary>
        Friend Function Read(sql As String, ParamArray args As Object()) As Raw
            Dim r As New Raw
            SyncLock Cn
                Using cmd = NewCommand(sql, args), rd = cmd.ExecuteReader()
                    Dim n = rd.FieldCount
                    ReDim r.Names(n - 1), r.Decls(n - 1)
                    For i = 0 To n - 1
                        r.Names(i) = rd.GetName(i)
                        r.Decls(i) = If(rd.GetDataTypeName(i), "")
                    Next
                    While rd.Read()
                        Dim vals(n - 1) As Object
                        rd.GetValues(vals)
                        r.Rows.Add(vals)
                    End While
                End Using
            End SyncLock
            Return r
        End Function

        ''' <summary>Runs an Access SELECT or TRANSFORM and returns a DataTable typed as Access types its columns.</summary>
        Friend Function Fill(accessSql As String) As DataTable
            Dim tk = Tokens(accessSql)
            If tk.Count > 0 AndAlso tk(0).Equals("TRANSFORM", StringComparison.OrdinalIgnoreCase) Then Return Crosstab(tk)
            Dim q = Translate(accessSql)
            Dim raw = Read(q.Sql)
            Dim dt As New DataTable
            For i = 0 To raw.Names.Length - 1
                Dim decl = raw.Decls(i)
                If decl = "" AndAlso Not q.Aliases.TryGetValue(raw.Names(i), decl) Then decl = ""
                dt.Columns.Add(raw.Names(i), If(NetType(decl), Guess(raw.Rows, i)))
            Next
            dt.BeginLoadData()
            For Each row In raw.Rows
                Dim vals(row.Length - 1) As Object
                For i = 0 To row.Length - 1
                    vals(i) = ToNet(row(i), dt.Columns(i).DataType)
                Next
                dt.Rows.Add(vals)
            Next
            dt.EndLoadData()
            dt.AcceptChanges()
            Return dt
        End Function

        Friend Shared Function NetType(decl As String) As Type
            Select Case decl.Split("("c)(0).Trim().ToUpperInvariant()
                Case "TEXT" : Return GetType(String)
                Case "INTEGER" : Return GetType(Integer)
                Case "SMALLINT" : Return GetType(Short)
                Case "TINYINT" : Return GetType(Byte)
                Case "FLOAT" : Return GetType(Single)
                Case "CURRENCY" : Return GetType(Decimal)
                Case "OADATE" : Return GetType(DateTime)
                Case "YESNO" : Return GetType(Boolean)
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>Type of an expression column from its values: Int32 (Int64 if too large), Double, String...</summary>
        Private Shared Function Guess(rows As List(Of Object()), i As Integer) As Type
            Dim t As Type = Nothing
            For Each row In rows
                Dim v = row(i)
                If v Is DBNull.Value Then Continue For
                Dim vt = v.GetType()
                If TypeOf v Is Long Then vt = If(CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue, GetType(Long), GetType(Integer))
                If t Is Nothing OrElse t Is GetType(Integer) Then t = vt
            Next
            Return If(t, GetType(Object))
        End Function

        Friend Shared Function ToNet(v As Object, t As Type) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
            If t Is GetType(Object) Then Return v
            If t Is GetType(DateTime) Then Return DateTime.FromOADate(Convert.ToDouble(v, CultureInfo.InvariantCulture))
            If t Is GetType(Boolean) Then Return Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0
            Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>.NET value to its stored form: dates as OLE Automation doubles, Yes/No as 0/1.</summary>
        Friend Shared Function ToDb(v As Object) As Object
            If v Is Nothing OrElse v Is DBNull.Value OrElse TypeOf v Is String Then Return If(v, DBNull.Value)
            If TypeOf v Is DateTime Then Return DirectCast(v, DateTime).ToOADate()
            If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), 1L, 0L)
            If TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
            Return Convert.ToInt64(v, CultureInfo.InvariantCulture)
        End Function

        Friend Function TableName(name As String) As String
            Dim r = Read("SELECT name FROM sqlite_master WHERE type='table' AND name=@p0 COLLATE NOCASE", name)
            Return If(r.Rows.Count = 0, Nothing, CStr(r.Rows(0)(0)))
        End Function

        ''' <summary>Columns of the unique index [T.PrimaryKey], the Access primary key (none: empty).</summary>
        Friend Function PrimaryKey(table As String) As String()
            Return Read("SELECT name FROM pragma_index_info(@p0) ORDER BY seqno", table & ".PrimaryKey").Rows.Select(Function(r) CStr(r(0))).ToArray()
        End Function

        ''' <summary>
        ''' One row of the adapter's table to the base table. INSERT leaves out DBNull values so that
        ''' the column default (or the autoincrement) applies, and puts the stored value back in the row;
        ''' UPDATE / DELETE find the row by the original values of the primary key.
        ''' </summary>
        Friend Function WriteRow(kind As Char, table As String, keys As String(), row As DataRow) As Integer
            Dim dt = row.Table, args As New List(Of Object), sql As String
            Dim cols = Read("SELECT name, type, dflt_value, pk FROM pragma_table_info(@p0)", table).Rows.Where(Function(c) dt.Columns.Contains(CStr(c(0)))).ToList()
            Dim p = Function(v As Object) As String
                        args.Add(ToDb(v))
                        Return "@p" & (args.Count - 1)
                    End Function
            ' The WHERE clause compares only the original primary key values. By default the real
            ' builder also compares the original values of the other searchable columns, so a
            ' change to those columns made elsewhere is not reported here as a concurrency
            ' violation.
            Dim where = Function() " WHERE " & String.Join(" AND ", keys.Select(Function(k) "[" & k & "] IS " & p(row(k, DataRowVersion.Original))))
            SyncLock Cn
                Select Case kind
                    Case "I"c
                        Dim given = cols.Where(Function(c) Not IsDBNull(row(CStr(c(0))))).ToList()
                        sql = If(given.Count = 0, "INSERT INTO [" & table & "] DEFAULT VALUES",
                            "INSERT INTO [" & table & "] (" & String.Join(", ", given.Select(Function(c) "[" & CStr(c(0)) & "]")) & ") VALUES (" & String.Join(", ", given.Select(Function(c) p(row(CStr(c(0)))))) & ")")
                        Execute(sql, args.ToArray())
                        For Each c In cols.Except(given)
                            Dim name = CStr(c(0))
                            If CLng(c(3)) = 1 AndAlso CStr(c(1)) = "INTEGER" Then
                                ' The new autoincrement value, and the column defaults below, are
                                ' written back into the DataRow. The real Access provider does not
                                ' do this without a RowUpdated handler.
                                row(name) = Read("SELECT last_insert_rowid()").Rows(0)(0)
                            ElseIf c(2) IsNot DBNull.Value Then
                                row(name) = ToNet(CStr(c(2)).Trim("'"c), dt.Columns(name).DataType)
                            End If
                        Next
                        Return 1
                    Case "U"c
                        Dim sets = String.Join(", ", cols.Select(Function(c) "[" & CStr(c(0)) & "] = " & p(row(CStr(c(0))))))
                        sql = "UPDATE [" & table & "] SET " & sets & where()
                    Case Else
                        sql = "DELETE FROM [" & table & "]" & where()
                End Select
                If Execute(sql, args.ToArray()) = 0 Then Throw New DBConcurrencyException("Concurrency violation: the " & If(kind = "U"c, "UpdateCommand", "DeleteCommand") & " affected 0 of the expected 1 records.")
            End SyncLock
            Return 1
        End Function
    End Class

End Namespace
