Imports System.Data

Public Class ParametresTests
    Private Shared ReadOnly Demarrage As String() = {"Form_MessageInfo|clic=BtnOK"}

    <Fact>
    Public Sub Compacter_RedemarreEtLanceLaCommandeAuDemarrage()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Fichier As String = Path.Combine(Essai.Installation, "Base TRS VELDANIA.Accdb")
        Registre.Add("LigneCommandeCompactage=sqlite3 """ & Fichier & """ VACUUM")
        Executer(Fichier, "CREATE TABLE Encombrement AS WITH RECURSIVE N(I) AS (SELECT 1 UNION ALL SELECT I + 1 FROM N WHERE I < 20000) SELECT I, hex(randomblob(100)) AS T FROM N")
        Executer(Fichier, "DROP TABLE Encombrement")
        Dim Taille As Long = New FileInfo(Fichier).Length

        Essai.Demarrer(Demarrage.Concat({"Confirmez-vous le lancement du compactage|Oui"}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande("Form_ParametreApplication.BoutonCompacter_Click")
        ' The program restarts, runs the command before opening the base, then goes on.
        Assert.True(Essai.AttendreJournal("pret", 90, 2))
        Essai.Commande("Formulaire_SuiviTRS.QUITTERToolStripMenuItem_Click")
        Essai.Attendre()
        Assert.True(New FileInfo(Fichier).Length < Taille / 4)
        Dim Registre2 As String = Essai.Lire("registre-fin.txt")
        Assert.Contains("CompactageDemandeON=0", Registre2)
        Assert.Contains("DateHeureDernierCompactage=" & Format(Now, "dd/MM/yyyy"), Registre2)
    End Sub
End Class
