Imports System.Data
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Machine boxes: the test plays the box (as stubs/Boitier does) with a UdpClient listening on Pilotage.PortUDP - 100,
''' the port given in its count messages, against the program started with the demo licence.
''' </summary>
Public Class BoitierTests
    Implements IDisposable

    Private ReadOnly Essai As New Pilotage
    Private ReadOnly Boitier As New UdpClient(Pilotage.PortUDP - 100)
    ''' <summary>Count message fields after the counter: the box's port, relay 3, and the unread last field.</summary>
    Private ReadOnly Suite As String = "|" & (Pilotage.PortUDP - 100) & "|3|0"
    Private ReadOnly Fichier As String = Path.Combine(Essai.Installation, "Base TRS VELDANIA.Accdb")
    Private Const PointageM01 As String = "SELECT CodeTRS, DateHeureFin IS NULL, CptPceConfDeb, CptPceConfFin, NbPceConf, CptPceNonConfFin, NbPceNonConf, CodeAjout, CodeMAJ FROM Table_PointageTRS WHERE CodeMachine = 'M01' ORDER BY CompteurInfo"

    Private Sub Demarrer(ParamArray Script As String())
        Essai.Demarrer({"Form_MessageInfo|clic=BtnOK"}.Concat(Script), Essai.Installee())
        Assert.True(Essai.AttendreJournal("pret"))
    End Sub

    Private Sub Envoyer(Texte As String)
        Dim Donnees As Byte() = Encoding.ASCII.GetBytes(Texte)
        Boitier.Send(Donnees, Donnees.Length, "127.0.0.1", Pilotage.PortUDP)
    End Sub

    ''' <summary>Rows of the base, each as its values joined by "|" (Null as "").</summary>
    Private Function Lignes(Sql As String) As String()
        Return Requete(Fichier, Sql).Rows.Cast(Of DataRow).Select(Function(Ligne) String.Join("|", Ligne.ItemArray.Select(Function(Valeur) Convert.ToString(Valeur, Globalization.CultureInfo.InvariantCulture)))).ToArray()
    End Function

    ''' <summary>Waits until the query gives Attendu (at most 30 s) and returns what it gives then.</summary>
    Private Function AttendreLignes(Sql As String, ParamArray Attendu As String()) As String()
        Dim Fin As Date = Now.AddSeconds(30)
        Do
            Dim Resultat As String() = Lignes(Sql)
            If Resultat.SequenceEqual(Attendu) OrElse Now > Fin Then Return Resultat
            Threading.Thread.Sleep(250)
        Loop
    End Function

    ''' <summary>Today's log Nom (SuiviAppTRS, SuiviJour) under the install's LOGS\yy\MM.</summary>
    Private Function Log(Nom As String) As String
        Dim Chemin As String = Path.Combine(Essai.Installation, "LOGS", Format(Now, "yy"), Format(Now, "MM"), Nom & Format(Now, If(Nom = "SuiviJour", "yyyyMMdd", "yyMM")) & ".Log")
        Return If(File.Exists(Chemin), File.ReadAllText(Chemin), "")
    End Function

    Private Function AttendreLog(Nom As String, Texte As String) As Boolean
        Return Attendre(Function() Log(Nom).Contains(Texte), 30)
    End Function

    <Fact>
    Public Sub Comptage_OuvreLaLigneDPRODPuisLaMetAJour()
        Demarrer()
        Envoyer("M01#CptPceConf#60#50|125" & Suite)
        Assert.Equal({"DPROD|1|0|125|125|0|0|AjEnr|"}, AttendreLignes(PointageM01, "DPROD|1|0|125|125|0|0|AjEnr|"))
        ' The open row is written again 10 s after its last write.
        Envoyer("M01#CptPceConf#60#50|130" & Suite)
        Envoyer("M01#CptPceNonConf#60#50|2" & Suite)
        Assert.Equal({"DPROD|1|0|130|130|2|2|AjEnr|"}, AttendreLignes(PointageM01, "DPROD|1|0|130|130|2|2|AjEnr|"))
    End Sub

    <Fact>
    Public Sub FinDeProduction_FermeDPRODOuvreUnArretEtBloqueLeBoitier()
        Demarrer()
        Envoyer("M01#CptPceConf#2#50|125" & Suite)
        ' After 2 s without message: DPROD closed, ARRETNR opened and, with the default shift hours, turned into ARRET.
        Dim Attendu As String() = {"DPROD|0|0|125|125|0|0|AjEnr|FnPr", "ARRETNR|0|125|125|0|0|0|FnPr|ArAr", "ARRET|1|125|125|0|0|0|AjEnr|"}
        Assert.Equal(Attendu, AttendreLignes(PointageM01, Attendu))
        ' Blocking: "1" three times to the box's port.
        Boitier.Client.ReceiveTimeout = 5000
        Dim Emetteur As New IPEndPoint(IPAddress.Any, 0)
        For Fois As Integer = 1 To 3
            Assert.Equal("1", Encoding.ASCII.GetString(Boitier.Receive(Emetteur)))
        Next
        Boitier.Client.ReceiveTimeout = 2000
        Assert.Throws(Of SocketException)(Function() Boitier.Receive(Emetteur))
        ' The tablets' stop marker lasts until the production starts again.
        Dim Marqueur As String = Path.Combine(Essai.Installation, "EchTab", "Machines", "M01", "ArretNR.Txt")
        Assert.True(File.Exists(Marqueur))
        Envoyer("M01#CptPceConf#60#50|130" & Suite)
        Attendu = {Attendu(0), Attendu(1), "ARRET|0|125|125|0|0|0|AjEnr|ErPr", "DPROD|1|125|130|5|0|0|AjEnr|"}
        Assert.Equal(Attendu, AttendreLignes(PointageM01, Attendu))
        Assert.False(File.Exists(Marqueur))
    End Sub

    <Fact>
    Public Sub RedemarrageDuBoitier_FermeLaLigneEtRepartDeZero()
        Demarrer()
        Envoyer("M01#CptPceConf#60#50|125" & Suite)
        Assert.Single(AttendreLignes(PointageM01, "DPROD|1|0|125|125|0|0|AjEnr|"))
        ' A lower counter: the row is closed, and the next count opens a row counted from 0 (10 s after the last write).
        Envoyer("M01#CptPceConf#60#50|3" & Suite)
        Assert.Equal({"DPROD|0|0|125|125|0|0|AjEnr|RdCtr"}, AttendreLignes(PointageM01, "DPROD|0|0|125|125|0|0|AjEnr|RdCtr"))
        Envoyer("M01#CptPceConf#60#50|4" & Suite)
        Dim Attendu As String() = {"DPROD|0|0|125|125|0|0|AjEnr|RdCtr", "DPROD|1|0|4|4|0|0|AjEnr|"}
        Assert.Equal(Attendu, AttendreLignes(PointageM01, Attendu))
        Assert.Contains("RedemCarte", Log("SuiviAppTRS"))
    End Sub

    <Fact>
    Public Sub SecondBoitier_PasPrisEnDemo_NoteUneFois()
        Demarrer()
        Envoyer("M01#CptPceConf#60#50|125" & Suite)
        Envoyer("M02#CptPceConf#60#50|40" & Suite)
        Envoyer("M02#CptPceConf#60#50|41" & Suite)
        Assert.Single(AttendreLignes(PointageM01, "DPROD|1|0|125|125|0|0|AjEnr|"))
        Assert.True(AttendreLog("SuiviAppTRS", "M02#CptPceConf#60#50|40"))
        Threading.Thread.Sleep(3000)
        Assert.Single(Log("SuiviAppTRS").Split({vbLf}, StringSplitOptions.None).Where(Function(Ligne) Ligne.Contains("M02") AndAlso Ligne.Contains("n'est pas pris en compte")))
        Assert.Empty(Lignes("SELECT * FROM Table_PointageTRS WHERE CodeMachine = 'M02'"))
    End Sub

    <Fact>
    Public Sub Capteur_AjouteUneValeurPuisLeComptageContinue()
        Demarrer()
        Envoyer("M01#CptPceConf#60#50|125" & Suite)
        Assert.Single(AttendreLignes(PointageM01, "DPROD|1|0|125|125|0|0|AjEnr|"))
        Envoyer("M01#CPT01#1234")
        ' Demo: one sensor, the first seen.
        Envoyer("M02#CPT01#5")
        Assert.Equal({"M01|1234"}, AttendreLignes("SELECT CodeMachine, ValCapt01 FROM Table_SuiviCpt01", "M01|1234"))
        Envoyer("M01#CptPceConf#60#50|130" & Suite)
        Assert.Equal({"DPROD|1|0|130|130|0|0|AjEnr|"}, AttendreLignes(PointageM01, "DPROD|1|0|130|130|0|0|AjEnr|"))
        Assert.Equal({"M01|1234"}, Lignes("SELECT CodeMachine, ValCapt01 FROM Table_SuiviCpt01"))
    End Sub

    <Fact>
    Public Sub CodeBarre_EcritUnFichierChgtOFQuiPoseLOF()
        Demarrer()
        ' 1234005: order 1234, operation 5; F is its mod-43 check character.
        Envoyer("M01#LecCB#1234005F#x")
        ' The ChgtOF<date><n>.Txt written is processed as a CHGTOF file: M01 takes the order, the file is archived under M01.
        Dim Archives As String = Path.Combine(Essai.Installation, "EchGP", "Archives", Format(Now, "yy"), Format(Now, "MM"), "M01")
        Assert.True(Attendre(Function() Directory.Exists(Archives) AndAlso Directory.GetFiles(Archives, "ChgtOF*").Any(), 30))
        Dim Archive As String = Assert.Single(Directory.GetFiles(Path.Combine(Essai.Installation, "EchGP"), "ChgtOF*", SearchOption.AllDirectories))
        Assert.Equal(Archives, Path.GetDirectoryName(Archive))
        Assert.Equal({"REEL|1234|5"}, Lignes("SELECT CodeTypeOF, NoOF, NoOP FROM Table_PointageTRS WHERE CodeMachine = 'M01' AND DateHeureFin IS NULL"))
        Assert.Contains("CodeMachine=M01" & vbCrLf & "CodeTypeOF=REEL" & vbCrLf & "NoOF=1234" & vbCrLf & "NoOP=5" & vbCrLf, File.ReadAllText(Archive))
        ' A code section starting with E: a ChCTRS file for the TRS code read (ENTRET; 7 is its mod-43 check character).
        Envoyer("M01#LecCB#ENTRET7#x")
        Assert.True(Attendre(Function() Directory.GetFiles(Archives, "ChCTRS*").Any(), 30))
        Assert.Contains("CodeMachine=M01" & vbCrLf & "CodeTRS=ENTRET" & vbCrLf, File.ReadAllText(Directory.GetFiles(Archives, "ChCTRS*").Single()))
    End Sub

    <Fact>
    Public Sub Filtre_MessagesRefusesNotesSansRienEnregistrer()
        Demarrer()
        ' A "-", a space, a length envelope that does not match, no known tag.
        Dim Refuses As String() = {"M-01#CptPceConf#60#50|125" & Suite, "M01 #CptPceConf#60#50|125" & Suite, "L9_M01#CptPceConf#60#50|125" & Suite, "M01#BT01|125" & Suite}
        For Each Texte As String In Refuses
            Envoyer(Texte)
        Next
        For Each Texte As String In Refuses
            Assert.True(AttendreLog("SuiviJour", "Message suivant ignoré : " & Texte), Texte)
        Next
        Threading.Thread.Sleep(2000)
        Assert.Empty(Lignes("SELECT * FROM Table_PointageTRS"))
    End Sub

    <Fact>
    Public Sub SuiviCommunications_ListeLesMessagesFiltres()
        Demarrer("Suivi communications|champ=FiltreMessage=M01#")
        Essai.Commande("Formulaire_SuiviTRS.ElementMenuSuiviCom_Click")
        Assert.True(Essai.AttendreJournal("Form_SuiviComFiltre|"))
        Envoyer("M02#CptPceConf#60#50|40" & Suite)
        Envoyer("M01#CptPceConf#60#50|125" & Suite)
        Threading.Thread.Sleep(1000)
        Essai.Commande("Form_SuiviComFiltre:lire=ListeDenierMessage")
        Assert.True(Essai.AttendreJournal("lire|ListeDenierMessage|"))
        Dim Liste As String = Essai.Lire("journal.txt").Split({"lire|ListeDenierMessage|"}, StringSplitOptions.None)(1).Split({vbLf}, StringSplitOptions.None)(0)
        Assert.StartsWith("M01#CptPceConf#60#50|125" & Suite & "," & Format(Now, "dd/MM/yyyy"), Liste)
        Assert.Contains(",127.0.0.1", Liste)
        Assert.DoesNotContain("M02", Liste)
    End Sub

    <Fact>
    Public Sub Redirection_RelaieChaqueMessageTelQuIlEstArrive()
        ' Two other PCs in the redirect list, played by sockets on 127.0.0.2 and 127.0.0.3 (more specific than the program's).
        Dim Relais As UdpClient() = {New UdpClient, New UdpClient}
        For Numero As Integer = 0 To 1
            Relais(Numero).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Relais(Numero).Client.Bind(New IPEndPoint(IPAddress.Parse("127.0.0." & (Numero + 2)), Pilotage.PortUDP))
            Relais(Numero).Client.ReceiveTimeout = 10000
        Next
        Dim Registre As List(Of String) = Essai.Installee()
        Registre.Add("AdresseIPRedirection=127.0.0.2;127.0.0.3")
        Essai.Demarrer({"Form_MessageInfo|clic=BtnOK"}, Registre)
        Assert.True(Essai.AttendreJournal("pret"))
        Dim Envoyes As String() = Enumerable.Range(1, 20).Select(Function(Compteur) "M01#CptPceConf#60#50|" & Compteur & Suite).ToArray()
        For Each Texte As String In Envoyes
            Envoyer(Texte)
        Next
        Dim Emetteur As New IPEndPoint(IPAddress.Any, 0)
        For Each Copie As UdpClient In Relais
            Assert.Equal(Envoyes.OrderBy(Function(Texte) Texte), Envoyes.Select(Function(Texte) Encoding.ASCII.GetString(Copie.Receive(Emetteur))).OrderBy(Function(Texte) Texte))
            Copie.Close()
        Next
    End Sub

    <Fact>
    Public Sub OutilsSysteme_AllumeEtEteintEnvoient1Puis6()
        ' The buttons send to port 8801, fixed in the code.
        Using Ecoute As New UdpClient(8801)
            Demarrer("Merci d'entrer l'adresse IP|texte=127.0.0.1")
            Essai.Commande("Formulaire_SuiviTRS.ElementMenuOutilSysteme_Click")
            Essai.Commande("Form_OutilSysteme.BtnAllume_Click")
            Ecoute.Client.ReceiveTimeout = 10000
            Dim Emetteur As New IPEndPoint(IPAddress.Any, 0)
            Assert.Equal("1", Encoding.ASCII.GetString(Ecoute.Receive(Emetteur)))
            Essai.Commande("Form_OutilSysteme.BtnEteint_Click")
            Assert.Equal("6", Encoding.ASCII.GetString(Ecoute.Receive(Emetteur)))
        End Using
    End Sub

    ''' <summary>
    ''' The day split: the program starts 20 s before midnight, or before the hour of HeureArret01, on a clock set by libfaketime.
    ''' The open row is closed one second before and continued from that time.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(6)>
    Public Sub ScissionDuJour_FermeLesLignesOuvertesEtLesContinue(Heure As Integer)
        Dim Coupure As Date = Today.AddDays(If(Heure = 0, 1, 0)).AddHours(Heure)
        Dim Registre As List(Of String) = Essai.Installee()
        Registre.Add("HeureArret01=" & Heure)
        ' libfaketime of this machine's architecture: in the multiarch folder of the C library this process runs on.
        Dim Multiarch As String = Path.GetDirectoryName(File.ReadAllLines("/proc/self/maps").First(Function(Ligne) Ligne.EndsWith("/libc.so.6")).Split(" "c).Last())
        Environment.SetEnvironmentVariable("LD_PRELOAD", Path.Combine(Multiarch, "faketime", "libfaketimeMT.so.1"))
        Environment.SetEnvironmentVariable("FAKETIME", Format(Coupure.AddSeconds(-20), "@yyyy-MM-dd HH:mm:ss"))
        Essai.Demarrer({"Form_MessageInfo|clic=BtnOK"}, Registre)
        Environment.SetEnvironmentVariable("LD_PRELOAD", Nothing)
        Environment.SetEnvironmentVariable("FAKETIME", Nothing)
        Assert.True(Essai.AttendreJournal("pret"))
        Envoyer("M01#CptPceConf#600#50|125" & Suite)
        ' The start shown is the continuation's; the first row's depends on the start-up time.
        Dim Heures As String = "SELECT CodeTRS, CASE CodeAjout WHEN 'ScJr' THEN datetime(round((DateHeureDebut - 25569) * 86400), 'unixepoch') END, datetime(round((DateHeureFin - 25569) * 86400), 'unixepoch'), CodeAjout, CodeMAJ FROM Table_PointageTRS ORDER BY CompteurInfo"
        Dim Attendu As String() = {"DPROD||" & Format(Coupure.AddSeconds(-1), "yyyy-MM-dd HH:mm:ss") & "|AjEnr|ScJr", "DPROD|" & Format(Coupure, "yyyy-MM-dd HH:mm:ss") & "||ScJr|"}
        Assert.Equal(Attendu, AttendreLignes(Heures, Attendu))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Journal As String = Essai.Quitter(30)
        Boitier.Close()
        ' No restart (a second start would journal "pret" again).
        Assert.Single(Journal.Split({vbLf}, StringSplitOptions.None).Where(Function(Ligne) Ligne.EndsWith("|pret")))
    End Sub
End Class
