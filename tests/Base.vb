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

    ''' <summary>Runs Sql, its "?" taking Valeurs in order (dates as Date.ToOADate()).</summary>
    Public Sub Executer(Fichier As String, Sql As String, ParamArray Valeurs As Object())
        Using Connexion As New SqliteConnection("Data Source=" & Fichier)
            Connexion.Open()
            Using Commande As New SqliteCommand(Sql, Connexion)
                For Each Valeur As Object In Valeurs
                    Commande.Parameters.Add(New SqliteParameter With {.Value = Valeur})
                Next
                Commande.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module
