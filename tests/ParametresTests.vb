Imports System.Data

Public Class ParametresTests
    ''' <summary>
    ''' Closes the info message shown at start. Tests append their own rules after it, and a form
    ''' takes the first rule whose text it contains.
    ''' </summary>
    Private Shared ReadOnly Demarrage As String() = {"Form_MessageInfo|clic=BtnOK"}

    <Fact>
    Public Sub Compacter_RedemarreEtLanceLaCommandeAuDemarrage()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Fichier As String = Path.Combine(Essai.Installation, "Base TRS VELDANIA.Accdb")
        ' The path holds spaces, so the doubled quotes wrap it for the command line.
        Registre.Add("LigneCommandeCompactage=sqlite3 """ & Fichier & """ VACUUM")
        ' The recursive query makes rows 1 to 20000, each with 200 hex characters from 100 random
        ' bytes, about 4 MB.
        Executer(Fichier, "CREATE TABLE Encombrement AS WITH RECURSIVE N(I) AS (SELECT 1 UNION ALL SELECT I + 1 FROM N WHERE I < 20000) SELECT I, hex(randomblob(100)) AS T FROM N")
        ' Dropping the table leaves those pages free inside the file, so the size stays large
        ' until a VACUUM.
        Executer(Fichier, "DROP TABLE Encombrement")
        Dim Taille As Long = New FileInfo(Fichier).Length

        ' "Oui" answers the compaction confirmation that the button asks for.
        Essai.Demarrer(Demarrage.Concat({"Confirmez-vous le lancement du compactage|Oui"}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande("Form_ParametreApplication.BoutonCompacter_Click")
        ' The program restarts, runs the command before opening the base, then goes on.
        Assert.True(Essai.AttendreJournal("pret", 90, 2))
        Essai.Quitter()
        ' VACUUM returns the freed pages, so the file must shrink below a quarter of its bloated
        ' size.
        Assert.True(New FileInfo(Fichier).Length < Taille / 4)
        Dim Registre2 As String = Essai.Lire("registre-fin.txt")
        ' registre-fin.txt is written at each exit, so it shows the request flag reset and today's
        ' date recorded.
        Assert.Contains("CompactageDemandeON=0", Registre2)
        Assert.Contains("DateHeureDernierCompactage=" & Format(Now, "dd/MM/yyyy"), Registre2)
    End Sub

    <Fact>
    Public Sub ParametresApplication_EnregistresPuisRelusAuDemarrageSuivant()
        Dim Essai As New Pilotage
        ' Each entry is "Name=Value". It serves for setting (champ=), then for reading back
        ' (lire=Name), which journals "lire|Name|Value".
        Dim Registre As List(Of String) = Essai.Installee()
        ' The exchange folders as the folder dialog gives them here, with "/".
        Dim Valeurs As String() = {"HeureArret01=5", "HeureArret02=14", "LigneCdeCompactage=sqlite3 base VACUUM", "CaseACocherPreRensCodeArret=True", "ProviderAccess=Microsoft.Jet.OLEDB.4.0",
                                   "NomDossierEchangeInfoGPAFC=" & Path.Combine(Essai.Installation, "EchGP"), "NomDossierEchangeTabletteTRS=" & Path.Combine(Essai.Installation, "EchTab")}
        Essai.Demarrer(Demarrage.Concat({"Paramètres enregistrés|OK"}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        ' The "Form_ParametreApplication:" prefix aims each action at that open form rather than
        ' the main form. The save click comes last, after every field is set.
        Essai.Commande(String.Join(";", Valeurs.Select(Function(Valeur) "Form_ParametreApplication:champ=" & Valeur)) & ";Form_ParametreApplication:clic=EnregistrerLesParametre")
        Assert.True(Essai.AttendreJournal("Paramètres enregistrés"))
        ' Reopened and saved again, the form keeps what was saved.
        Essai.Commande("Form_ParametreApplication:clic=BoutonFermerFormulaire")
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande("Form_ParametreApplication:clic=EnregistrerLesParametre")
        ' Fois is 2 because the first "Paramètres enregistrés" line is still in the journal.
        Assert.True(Essai.AttendreJournal("Paramètres enregistrés", 60, 2))
        Essai.Quitter()

        ' No registry lines are passed, so the program starts on what the previous run left under
        ' the same HOME.
        Essai.Demarrer(Demarrage)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande(String.Join(";", Valeurs.Select(Function(Valeur) "Form_ParametreApplication:lire=" & Valeur.Split("="c)(0))))
        Dim Journal As String = Essai.Quitter()
        For Each Valeur As String In Valeurs
            ' "HeureArret01=5" becomes "lire|HeureArret01|5". No value here contains a second "=",
            ' so Replace changes only the separator.
            Assert.Contains("lire|" & Valeur.Replace("=", "|"), Journal)
        Next
    End Sub

    <Fact>
    Public Sub HeuresArret_ValeursHorsLimitesOuDansLeDesordreRefusees()
        Dim Essai As New Pilotage
        Essai.Demarrer(Demarrage.Concat({"Valeur incorrecte|OK"}), Essai.Installee())
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        ' Each case holds fields set, the handler's number, and the expected Cancel. 24 is out of
        ' range, 02=8 falls before 01=10, 03=11 falls before 02=12, and 7.4 is accepted.
        For Each Cas As String() In {({"HeureArret01=24", "01", "True"}), ({"HeureArret01=10;Form_ParametreApplication:champ=HeureArret02=8", "02", "True"}),
                                     ({"HeureArret02=12;Form_ParametreApplication:champ=HeureArret03=11", "03", "True"}), ({"HeureArret01=7.4", "01", "False"})}
            ' The first part of Cas(0) follows "champ=", and any further field is set before the
            ' Validating handler runs on the last field named.
            Essai.Commande("Form_ParametreApplication:champ=" & Cas(0) & ";Form_ParametreApplication.HeureArret" & Cas(1) & "_Validating")
            ' The Cancel line is journaled only after the posted handler returns, including any
            ' message box it opened.
            Assert.True(Essai.AttendreJournal("HeureArret" & Cas(1) & "_Validating|Cancel=" & Cas(2)), Cas(0))
        Next
        Essai.Commande("Form_ParametreApplication:lire=HeureArret01")
        Dim Journal As String = Essai.Quitter()
        ' Each refused case shows one "Valeur incorrecte" box, answered with OK. The accepted one
        ' shows none, hence 3.
        Assert.Equal(3, Journal.Split({vbLf}, StringSplitOptions.None).Count(Function(Ligne) Ligne.Contains("Valeur incorrecte")))
        Assert.Contains("lire|HeureArret01|7", Journal)
    End Sub

    <Fact>
    Public Sub HorairesParDefaut_EnregistresPuisRelusAuDemarrageSuivant()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Essai.Demarrer(Demarrage, Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande("Form_ParametreApplication.BtnParamParDef_Click")
        Assert.True(Essai.AttendreJournal("Form_ParametreParDefaut"))
        ' Only Saturday's second shift end changes before BtnEnrParametre saves the default hours.
        Essai.Commande("Form_ParametreParDefaut:champ=HeureFinEquipe02SA=22:15:00;Form_ParametreParDefaut:clic=BtnEnrParametre")
        Essai.Quitter()
        Assert.Contains("HeureFinEquipe02SA=22:15:00", Essai.Lire("registre-fin.txt"))

        Essai.Demarrer(Demarrage)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuParamApplication_Click")
        Essai.Commande("Form_ParametreApplication.BtnParamParDef_Click")
        Assert.True(Essai.AttendreJournal("Form_ParametreParDefaut"))
        Essai.Commande("Form_ParametreParDefaut:lire=HeureFinEquipe02SA;Form_ParametreParDefaut:lire=HeureFinEquipe02VE")
        Dim Journal As String = Essai.Quitter()
        Assert.Contains("lire|HeureFinEquipe02SA|22:15:00", Journal)
        ' Friday keeps 00:00:00. Outside the first install, a saved day is not copied to the
        ' others.
        Assert.Contains("lire|HeureFinEquipe02VE|00:00:00", Journal)
    End Sub

    <Fact>
    Public Sub VerificationDeVersion_AvecEtSansAdresse()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Versions As String = Path.Combine(Essai.Dossier, "versions.txt")
        ' The version file holds an unrelated line and the program's own line; only the second
        ' must appear as the current version.
        File.WriteAllText(Versions, "Autre_Appli=1" & vbCrLf & "Gestion_TRS_16=26-01-05 09:00 - BDD : 32" & vbCrLf)
        Registre.Add("AdresseVersionAppli=" & Versions)
        ' Starts the program, opens A propos and quits; returns the journal.
        Dim APropos = Function(Reglages As IEnumerable(Of String)) As String
                          ' The rule reads both fields of the A propos form, then closes it with
                          ' Cancel.
                          Essai.Demarrer(Demarrage.Concat({"Form_APropos|lire=Version;lire=TextBoxSuiviApp;Annuler"}), Reglages)
                          Assert.True(Essai.AttendreJournal("pret"))
                          Essai.Commande("Formulaire_SuiviTRS.ElementMenuAPropos_Click")
                          ' Quitting before this read is journaled would lose the TextBoxSuiviApp
                          ' line.
                          Assert.True(Essai.AttendreJournal("lire|TextBoxSuiviApp"))
                          Return Essai.Quitter()
                      End Function
        Dim Journal As String = APropos(Registre)
        ' The installed copy from Installee reports its own version at revision 31.
        Assert.Contains("lire|Version|Version 25-02-24 11:05 - BDD : 31", Journal)
        Assert.Contains("Version actuelle : 26-01-05 09:00 - BDD : 32", Journal)
        Assert.Contains("Application démarrée le " & Format(Now, "dddd dd/MM/yyyy"), Journal)

        ' With an empty address the form still opens, but no current version is shown.
        Journal = APropos({"AdresseVersionAppli="})
        Assert.Contains("Form_APropos", Journal)
        Assert.DoesNotContain("Version actuelle", Journal)
    End Sub

    <Fact>
    Public Sub SansLicenceValide_ModeDemo()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        ' A licence file that the check does not accept changes nothing.
        Dim Licence As String = Path.Combine(Essai.Dossier, "home", ".config", "Veldania Info", "GESTION TRS VELDANIA 2016", "LicenceGestionTRS.Lic")
        Directory.CreateDirectory(Path.GetDirectoryName(Licence))
        ' These three lines form a licence that the check refuses, so the program falls back to
        ' demo mode.
        File.WriteAllLines(Licence, {"0123456789012345678901234567890123456789", "000000000000000000000000000000000000000099", "000000000000000000000000000000000000000099"})
        ' The start message is read, not clicked, so its demo text reaches the journal.
        Essai.Demarrer({"Form_MessageInfo|lire=LabelMessage"}, Registre)
        Assert.True(Essai.AttendreJournal("pret", 60))
        Dim SuiviLic As String = Path.Combine(Essai.Installation, "EchTab", "SuiviLic.Log")
        Dim Fin As Date = Now.AddSeconds(60)
        ' SuiviLic.Log may be written after "pret", so the test polls every 500 ms for up to 60
        ' seconds.
        Do Until File.Exists(SuiviLic) OrElse Now > Fin
            Threading.Thread.Sleep(500)
        Loop
        Dim Journal As String = Essai.Quitter()
        Assert.Contains("Version de démo", Journal)
        Assert.Contains("Suivi d'un seul boîtier", Journal)
        ' The log records the demo licence number and a single available box, matching the one-box
        ' message.
        Assert.Contains("NoLicence=VERSION DE DEMO", File.ReadAllText(SuiviLic))
        Assert.Contains("NbLicBoitDispo=1", File.ReadAllText(SuiviLic))
    End Sub
End Class
