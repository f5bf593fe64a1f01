' Stand-in for ADOX (ADO Extensions for DDL), handing on to SQLite through the Access OLE DB
' stand-in (OleDb.vb); compiled into the program off Windows only, where there is no COM.
' Only what the program calls. A Table taken from Catalog.Tables(name) is live: its
' Columns/Indexes Append and Delete alter the database at once; a New Table is created by
' Catalog.Tables.Append. Storage conventions (types, index names, primary key): see AccessSql.vb.
' src/Resources/Base_TRS_VELDANIA.accdb (revision 0: Table_PointageTRS alone) is made with:
'   sqlite3 Base_TRS_VELDANIA.accdb "CREATE TABLE [Table_PointageTRS] ([CompteurInfo] INTEGER, [CodeOperation] TEXT(10) COLLATE NOCASE, [CodeMachine] TEXT(10) COLLATE NOCASE, [CodeTRS] TEXT(10) COLLATE NOCASE, [CompteurMachineDebut] INTEGER, [CompteurMachine] INTEGER, [DateHeureDebut] OADATE, [DateHeureFin] OADATE, [TravailEnCourON] YESNO NOT NULL DEFAULT 0, [TravailNRPrisEnCompte] YESNO NOT NULL DEFAULT 0); CREATE UNIQUE INDEX [Table_PointageTRS.PrimaryKey] ON [Table_PointageTRS] ([CompteurInfo]);"
Option Strict On
Option Infer On
Imports System.Globalization
Imports System.Linq
Imports AccessDb = System.Data.OleDb.AccessDb

Namespace Global.ADOX

    Public Enum DataTypeEnum
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adUnsignedTinyInt = 17
        adVarWChar = 202
    End Enum

    Public Enum KeyTypeEnum
        adKeyPrimary = 1
        adKeyUnique = 3
    End Enum

    Public Interface _Catalog
    End Interface

    Public Class Catalog
        Implements _Catalog
        ''' <summary>An open ADODB.Connection.</summary>
        Public Property ActiveConnection As Object
        Public ReadOnly Property Tables As Tables

        Public Sub New()
            Tables = New Tables(Me)
        End Sub

        Friend ReadOnly Property Db As AccessDb
            Get
                Return DirectCast(ActiveConnection, ADODB.Connection).Db
            End Get
        End Property
    End Class

    Public Class Tables
        Private ReadOnly Cat As Catalog

        Friend Sub New(cat As Catalog)
            Me.Cat = cat
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Table
            Get
                Dim name = Cat.Db.TableName(CStr(Index))
                If name Is Nothing Then Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Table With {.Name = name, .Db = Cat.Db}
            End Get
        End Property

        Public Sub Append(Item As Object)
            Dim t = DirectCast(Item, Table)
            Cat.Db.Execute("CREATE TABLE [" & t.Name & "] (" & String.Join(", ", t.Columns.Items.Select(Function(c) c.Sql())) & ")")
            t.Db = Cat.Db
            For Each ix In t.Indexes.Items
                t.Indexes.Create(ix)
            Next
        End Sub
    End Class

    Public Class Table
        Public Property Name As String
        Public ReadOnly Property Columns As Columns
        Public ReadOnly Property Indexes As Indexes
        Public ReadOnly Property Keys As Keys
        ''' <summary>Set once the table is in the database: changes are then applied at once.</summary>
        Friend Db As AccessDb

        Public Sub New()
            Columns = New Columns(Me)
            Indexes = New Indexes(Me)
            Keys = New Keys(Me)
        End Sub
    End Class

    Public Class Column
        Public Property Name As String
        Public Property [Type] As DataTypeEnum = DataTypeEnum.adVarWChar
        Public Property DefinedSize As Integer
        Public Property ParentCatalog As _Catalog
        Public Property RelatedColumn As String
        ''' <summary>"Description" (kept in memory only), "Autoincrement", "Default".</summary>
        Public ReadOnly Property Properties As New Properties

        ''' <summary>SQLite column definition in the stand-in's conventions.</summary>
        Friend Function Sql() As String
            Dim def = Properties.Value("Default")
            If Convert.ToBoolean(If(Properties.Value("Autoincrement"), False)) Then Return "[" & Name & "] INTEGER PRIMARY KEY AUTOINCREMENT"
            Dim s As String
            Select Case [Type]
                Case DataTypeEnum.adVarWChar : s = "TEXT(" & If(DefinedSize > 0, DefinedSize, 255) & ") COLLATE NOCASE"
                Case DataTypeEnum.adInteger : s = "INTEGER"
                Case DataTypeEnum.adSmallInt : s = "SMALLINT"
                Case DataTypeEnum.adUnsignedTinyInt : s = "TINYINT"
                Case DataTypeEnum.adSingle : s = "FLOAT"
                Case DataTypeEnum.adCurrency : s = "CURRENCY"
                Case DataTypeEnum.adDate : s = "OADATE"
                Case DataTypeEnum.adBoolean : s = "YESNO NOT NULL" : def = If(def, 0)
                Case Else : Throw New NotSupportedException("ADOX type " & [Type].ToString())
            End Select
            If TypeOf def Is Boolean Then def = If(CBool(def), 1, 0)
            If TypeOf def Is String Then def = "'" & CStr(def).Replace("'", "''") & "'"
            Return "[" & Name & "] " & s & If(def Is Nothing, "", " DEFAULT " & Convert.ToString(def, CultureInfo.InvariantCulture))
        End Function
    End Class

    Public Class Properties
        Private ReadOnly Items As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                Dim p As [Property] = Nothing
                If Not Items.TryGetValue(CStr(Index), p) Then
                    p = New [Property]
                    Items.Add(CStr(Index), p)
                End If
                Return p
            End Get
        End Property

        Friend Function Value(name As String) As Object
            Dim p As [Property] = Nothing
            Return If(Items.TryGetValue(name, p), p.Value, Nothing)
        End Function
    End Class

    Public Class [Property]
        Public Property Value As Object
    End Class

    ''' <summary>Columns of a table, or (Owner Nothing) the column names of an index.</summary>
    Public Class Columns
        Friend ReadOnly Items As New List(Of Column)
        Private ReadOnly Owner As Table

        Friend Sub New(owner As Table)
            Me.Owner = owner
        End Sub

        ''' <summary>A Column object keeps its own Type and DefinedSize; a name takes Type and DefinedSize.</summary>
        Public Sub Append(Item As Object, Optional Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional DefinedSize As Integer = 0)
            Dim c = TryCast(Item, Column)
            If c Is Nothing Then c = New Column With {.Name = CStr(Item), .Type = Type, .DefinedSize = DefinedSize}
            If Owner IsNot Nothing AndAlso Owner.Db IsNot Nothing Then
                Owner.Db.Execute("ALTER TABLE [" & Owner.Name & "] ADD COLUMN " & c.Sql())
            Else
                Items.Add(c)
            End If
        End Sub

        Public Sub Delete(Item As Object)
            If Owner IsNot Nothing AndAlso Owner.Db IsNot Nothing Then
                Owner.Db.Execute("ALTER TABLE [" & Owner.Name & "] DROP COLUMN [" & CStr(Item) & "]")
            Else
                Items.RemoveAll(Function(c) c.Name.Equals(CStr(Item), StringComparison.OrdinalIgnoreCase))
            End If
        End Sub
    End Class

    Public Class Index
        Public Property Name As String
        Public Property Unique As Boolean
        ''' <summary>Makes the index unique; the primary key is the index named "PrimaryKey".</summary>
        Public Property PrimaryKey As Boolean
        Public ReadOnly Property Columns As New Columns(Nothing)
    End Class

    Public Class Indexes
        Friend ReadOnly Items As New List(Of Index)
        Private ReadOnly Owner As Table

        Friend Sub New(owner As Table)
            Me.Owner = owner
        End Sub

        Public Sub Append(Item As Object, Optional Columns As Object = Nothing)
            Dim ix = DirectCast(Item, Index)
            If Owner.Db IsNot Nothing Then Create(ix) Else Items.Add(ix)
        End Sub

        Friend Sub Create(ix As Index)
            Owner.Db.Execute("CREATE " & If(ix.Unique OrElse ix.PrimaryKey, "UNIQUE ", "") & "INDEX [" & Owner.Name & "." & ix.Name & "] ON [" & Owner.Name & "] (" &
                             String.Join(", ", ix.Columns.Items.Select(Function(c) "[" & c.Name & "]")) & ")")
        End Sub

        Public Sub Delete(Item As Object)
            If Owner.Db IsNot Nothing Then
                Owner.Db.Execute("DROP INDEX [" & Owner.Name & "." & CStr(Item) & "]")
            Else
                Items.RemoveAll(Function(ix) ix.Name.Equals(CStr(Item), StringComparison.OrdinalIgnoreCase))
            End If
        End Sub
    End Class

    Public Class Keys
        Private ReadOnly Owner As Table

        Friend Sub New(owner As Table)
            Me.Owner = owner
        End Sub

        ''' <summary>A primary or unique key, kept as a unique index of that name on the column.</summary>
        Public Sub Append(Item As Object, Optional Type As KeyTypeEnum = KeyTypeEnum.adKeyPrimary, Optional Column As Object = Nothing)
            Dim ix As New Index With {.Name = CStr(Item), .Unique = True, .PrimaryKey = Type = KeyTypeEnum.adKeyPrimary}
            ix.Columns.Append(Column)
            Owner.Indexes.Append(ix)
        End Sub
    End Class

End Namespace
