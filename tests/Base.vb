Imports Mono.Data.Sqlite
Imports System.Data

''' <summary>
''' Reads and seeds the program's base file directly (the Access stand-in keeps it as a SQLite file: dates as OLE
''' Automation numbers, Yes/No as 0/1), to check what a job recorded.
''' </summary>
Public Module Base
    Public Function Requete(Fichier As String, Sql As String) As DataTable
        Using Connexion As New SqliteConnection("Data Source=" & Fichier), Adaptateur As New SqliteDataAdapter(Sql, Connexion)
            Dim Resultat As New DataTable
            Adaptateur.Fill(Resultat)
            Return Resultat
        End Using
    End Function

    Public Sub Executer(Fichier As String, Sql As String)
        Using Connexion As New SqliteConnection("Data Source=" & Fichier)
            Connexion.Open()
            Using Commande As New SqliteCommand(Sql, Connexion)
                Commande.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The OLE Automation number of a date, as the base stores it.</summary>
    Public Function DateBase(Jour As Date) As String
        Return Jour.ToOADate().ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Module
