' Stand-in for ADODB (the ADO COM library), handing on to SQLite through the Access OLE DB
' stand-in (OleDb.vb); compiled into the program off Windows only, where there is no COM.
' Only what the program calls: a Connection that ADOX.Catalog.ActiveConnection can use.
Option Strict On
Option Infer On

Namespace Global.ADODB

    Public Enum ConnectOptionEnum
        adConnectUnspecified = -1
    End Enum

    Public Class Connection
        Friend Db As Global.System.Data.OleDb.AccessDb

        ''' <summary>Access connection string; "Data Source=" names the database file, the rest is ignored.</summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As ConnectOptionEnum = ConnectOptionEnum.adConnectUnspecified)
            If Db Is Nothing Then Db = Global.System.Data.OleDb.AccessDb.Acquire(ConnectionString)
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then Db.Release()
            Db = Nothing
        End Sub
    End Class

End Namespace
