Imports System.Data

Public Class BaseTests
    ''' <summary>
    ''' This is the shared first entry of every scripted run below; each test appends its own
    ''' entries after it with Concat.
    ''' </summary>
    Private Shared ReadOnly Demarrage As String() = {"Form_MessageInfo|clic=BtnOK"}

    ''' <summary>
    ''' The base file from the resources is written over the installed one. The test then checks one
    ''' confirmation and revisions 1 to 31 after the upgrade, and no question on the next start.
    ''' Finally, on a fresh copy, a "Non" at the "délicate" prompt must stop the program at revision
    ''' 8.
    ''' </summary>
    <Fact>
    Public Sub MiseAJour_DeLaRevision0A31_UneSeuleConfirmation()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Fichier As String = Path.Combine(Essai.Installation, "Base TRS VELDANIA.Accdb")
        File.WriteAllBytes(Fichier, GESTION_TRS_VELDANIA_2016.My.Resources.Base_TRS_VELDANIA)

        Essai.Demarrer(Demarrage.Concat({"Confirmez-vous|Oui", "délicate|Oui", "Mise à jour application TRS terminée|OK"}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Dim Journal As String = Essai.Quitter()
        ' Exactly one log line may contain the question, so the confirmation is asked once for the
        ' whole run of upgrades.
        Assert.Single(Journal.Split({vbLf}, StringSplitOptions.None).Where(Function(Ligne) Ligne.Contains("Confirmez-vous")))
        Assert.Contains("Version 31", Journal)
        Dim Revisions As DataTable = Requete(Fichier, "SELECT NoRevision FROM Table_RevisionBaseDeDonnee ORDER BY NoRevision")
        ' The revisions must be exactly 1 to 31 in order, so none is missing or recorded twice.
        Assert.Equal(Enumerable.Range(1, 31), Revisions.Rows.Cast(Of DataRow).Select(Function(Ligne) CInt(Ligne(0))))
        ' Upgrade 15's default of 1 is its column's alone, not the later upgrades' (CodeAjout, CodeMAJ, CodeTRSAvtArret...).
        Assert.Equal({"NbPieceEnMemeTps"}, Requete(Fichier, "SELECT name FROM pragma_table_info('Table_PointageTRS') WHERE dflt_value = '1'").Rows.Cast(Of DataRow).Select(Function(Ligne) CStr(Ligne(0))))

        ' The next start finds revision 31 and asks nothing.
        Essai.Demarrer(Demarrage)
        Assert.True(Essai.AttendreJournal("pret"))
        Assert.DoesNotContain("Confirmez-vous", Essai.Quitter())

        ' No to the backup question of upgrade 9: upgrades 1 to 8 stay, nothing from 9 on is applied, the program stops.
        File.WriteAllBytes(Fichier, GESTION_TRS_VELDANIA_2016.My.Resources.Base_TRS_VELDANIA)
        Essai.Executer(Demarrage.Concat({"Confirmez-vous|Oui", "délicate|Non", "Problème avec la structure|OK"}))
        Assert.Equal(8, CInt(Requete(Fichier, "SELECT Max(NoRevision) FROM Table_RevisionBaseDeDonnee").Rows(0)(0)))
        Assert.Empty(Requete(Fichier, "SELECT name FROM sqlite_master WHERE name = 'Table_PointageTRSRecap'").Rows)
    End Sub

    ''' <summary>
    ''' Seven timing rows are seeded over two days and two machines. The recap rebuild is then run
    ''' from the system tools, first with a wrong password and then with the right one, and the test
    ''' expects one recap row per machine and day.
    ''' </summary>
    <Fact>
    Public Sub RecalculDesRecaps_UneLigneParMachineEtJour()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Fichier As String = Path.Combine(Essai.Installation, "Base TRS VELDANIA.Accdb")
        Dim Jour1 As Date = Today.AddDays(-3), Jour2 As Date = Today.AddDays(-2)
        Dim Numero As Integer = 0
        ' Rows as the program writes them, with the machine's idle delay (60 s): M01, restored in DPROD, does not end its production during the test.
        For Each Periode In {({"M01", "DPROD", Jour1.AddHours(8), 2.0}), ({"M01", "ARRET", Jour1.AddHours(10), 1.0}), ({"M01", "DPROD", Jour2.AddHours(8), 3.0}),
                             ({"M02", "ARRET", Jour1.AddHours(9), 0.5}), ({"M02", "DPROD", Jour2.AddHours(9), 1.0}), ({"M02", "REGL", Jour2.AddHours(10), 1.0}),
                             ({"M02", DBNull.Value, Jour2.AddHours(11), 1.0})}
            ' Each Periode holds machine, code, start and hours. Numero gives every row its own
            ' CompteurInfo, and the same code fills both CodeTRS and CodeTRSClient.
            Numero += 1
            Dim Debut As Date = Periode(2)
            ' The end time is start plus hours, and TpsEnHeureT is the hours. For example, M01 on
            ' Jour1 gets 8:00 to 10:00 DPROD (2 h) and 10:00 to 11:00 ARRET (1 h); PeriodeJourT is
            ' the start date as yyyy-MM-dd.
            Executer(Fichier, "INSERT INTO Table_PointageTRS (CompteurInfo, CodeOperation, CodeMachine, CodeTRS, CodeTRSClient, CompteurMachineDebut, CompteurMachine, DateHeureDebut, DateHeureFin, TpsEnHeureT, PeriodeJourT, DateHeureCreat, NoLancement, NoOP, NbSecMacDef) VALUES (?, 'INJ', ?, ?, ?, 0, 0, ?, ?, ?, ?, ?, 0, 0, 60)",
                     Numero, Periode(0), Periode(1), Periode(1), Debut.ToOADate(), Debut.AddHours(Periode(3)).ToOADate(), CDbl(Periode(3)), Format(Debut, "yyyy-MM-dd"), Debut.ToOADate())
        Next
        ' The accepted password is TRS followed by today's date as yyMMdd. TRS000000 is answered
        ' first so that the run goes through the "Mot de passe incorrect" branch.
        Dim MotDePasse As String = "TRS" & Format(Now, "yyMMdd")
        Essai.Demarrer(Demarrage.Concat({"1:Merci de donner le mot de passe|texte=TRS000000", "Mot de passe incorrect|OK", "Merci de donner le mot de passe|texte=" & MotDePasse, "Opération terminée|OK"}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuOutilSysteme_Click")
        Essai.Commande("Form_OutilSysteme.BoutonRecalPointRecap_Click")
        Assert.True(Essai.AttendreJournal("Mot de passe incorrect"))
        ' The second click gets the dated password and must end with "Opération terminée".
        Essai.Commande("Form_OutilSysteme.BoutonRecalPointRecap_Click")
        Assert.Contains("Opération terminée", Essai.Attendre())

        ' Time of the day, of DPROD (Travail), ARRET (ArretNormal) and REGL; a code that has no time that day gives 0; a row
        ' without code counts nowhere.
        Dim Recap As DataTable = Requete(Fichier, "SELECT CodeMachine, PeriodeJourT, TpsJour, TpsTRSTravail, TpsTRSArretNormal, TpsTRSReglage FROM Table_PointageTRSRecap ORDER BY CodeMachine, DateJour")
        Dim Lignes As String() = Recap.Rows.Cast(Of DataRow).Select(Function(Ligne) String.Join("|", Ligne.ItemArray.Select(Function(Valeur) Convert.ToString(Valeur, Globalization.CultureInfo.InvariantCulture)))).ToArray()
        Dim J1 As String = Format(Jour1, "yyyy-MM-dd"), J2 As String = Format(Jour2, "yyyy-MM-dd")
        ' Worked values: M01 on Jour1 gives 2 + 1 = 3 with Travail 2 and ArretNormal 1. M02 on
        ' Jour2 has 1 h DPROD, 1 h REGL and 1 h without a code, yet its TpsJour is 2, so the
        ' uncoded hour is left out of the day's time as well.
        Assert.Equal({"M01|" & J1 & "|3|2|1|0", "M01|" & J2 & "|3|3|0|0", "M02|" & J1 & "|0.5|0|0.5|0", "M02|" & J2 & "|2|1|0|1"}, Lignes)
    End Sub

    ''' <summary>
    ''' The base file is moved away before the recap rebuild so it cannot be opened. The test then
    ''' puts it back and checks that, once the error is acknowledged, the program reaches the ready
    ''' state again.
    ''' </summary>
    <Fact>
    Public Sub RecalculDesRecaps_BaseQuiNeSOuvrePas_LeProgrammeRedemarre()
        Dim Essai As New Pilotage
        Dim Registre As List(Of String) = Essai.Installee()
        Dim Fichier As String = Path.Combine(Essai.Installation, "Base TRS VELDANIA.Accdb")
        Essai.Demarrer(Demarrage.Concat({"Merci de donner le mot de passe|texte=TRS" & Format(Now, "yyMMdd")}), Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        ' The file is moved rather than deleted so it can be put back unchanged.
        File.Move(Fichier, Fichier & ".bak")
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuOutilSysteme_Click")
        Essai.Commande("Form_OutilSysteme.BoutonRecalPointRecap_Click")
        Assert.True(Essai.AttendreJournal("Impossible d'ouvrir la base"))
        ' The file is restored before OK is sent, so the restart that follows finds the base
        ' again.
        File.Move(Fichier & ".bak", Fichier)
        ' The recording, stopped for the job, starts again with the program.
        Essai.Commande("MessageBoxForm:OK")
        Assert.True(Essai.AttendreJournal("pret", 60, 2))
        Essai.Quitter()
    End Sub
End Class
