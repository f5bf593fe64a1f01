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

    <Fact>
    Public Sub ParametresApplication_EnregistresPuisRelusAuDemarrageSuivant()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Valeurs As String() = {"HeureArret01=5", "HeureArret02=14", "LigneCdeCompactage=sqlite3 base VACUUM", "CaseACocherCompactageMardi=True", "ProviderAccess=Microsoft.Jet.OLEDB.4.0"}
        Essai.Demarrer(Demarrage.Concat({"Paramètres enregistrés|OK"}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande(String.Join(";", Valeurs.Select(Function(Valeur) "Form_ParametreApplication:champ=" & Valeur)) & ";Form_ParametreApplication:clic=EnregistrerLesParametre")
        Assert.True(Essai.AttendreJournal("Paramètres enregistrés"))
        Essai.Commande("Formulaire_SuiviTRS.QUITTERToolStripMenuItem_Click")
        Essai.Attendre()

        Essai.Demarrer(Demarrage)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande(String.Join(";", Valeurs.Select(Function(Valeur) "Form_ParametreApplication:lire=" & Valeur.Split("="c)(0))))
        Essai.Commande("Formulaire_SuiviTRS.QUITTERToolStripMenuItem_Click")
        Dim Journal As String = Essai.Attendre()
        For Each Valeur As String In Valeurs
            Assert.Contains("lire|" & Valeur.Replace("=", "|"), Journal)
        Next
    End Sub

    <Fact>
    Public Sub HeuresArret_ValeursHorsLimitesOuDansLeDesordreRefusees()
        Dim Essai As New Pilotage
        Essai.Demarrer(Demarrage.Concat({"Valeur incorrecte|OK"}), Essai.Installee())
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        For Each Cas As String() In {({"HeureArret01=24", "01", "True"}), ({"HeureArret01=10;Form_ParametreApplication:champ=HeureArret02=8", "02", "True"}),
                                     ({"HeureArret02=12;Form_ParametreApplication:champ=HeureArret03=11", "03", "True"}), ({"HeureArret01=7.4", "01", "False"})}
            Essai.Commande("Form_ParametreApplication:champ=" & Cas(0) & ";Form_ParametreApplication.HeureArret" & Cas(1) & "_Validating")
            Assert.True(Essai.AttendreJournal("HeureArret" & Cas(1) & "_Validating|Cancel=" & Cas(2)), Cas(0))
        Next
        Essai.Commande("Form_ParametreApplication:lire=HeureArret01")
        Essai.Commande("Formulaire_SuiviTRS.QUITTERToolStripMenuItem_Click")
        Dim Journal As String = Essai.Attendre()
        Assert.Equal(3, Journal.Split({vbLf}, StringSplitOptions.None).Count(Function(Ligne) Ligne.Contains("Valeur incorrecte")))
        Assert.Contains("lire|HeureArret01|7", Journal)
    End Sub
End Class
