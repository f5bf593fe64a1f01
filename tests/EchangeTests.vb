Imports System.Data
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The GPAO exchange folder (EchGP), the tablet files (EchTab) and the ERP link, through the program as it runs:
''' files dropped into EchGP, a box played on UDP, the base and the written files read back.
''' </summary>
Public Class EchangeTests
    Implements IDisposable
    Private Shared ReadOnly Demarrage As String() = {"Form_MessageInfo|clic=BtnOK"}
    Private Shared ReadOnly PortBoitier As Integer = Pilotage.PortUDP - 100

    <Fact>
    Public Sub Demarrage_ArchiveSansLesTraiterLesFichiersPresents()
        Dim Essai As Pilotage = Lancer(Sub(E) Deposer(E, "CHGTOF01.TXT", "CODEMACHINE=M05", "CODETYPEOF=OF", "NOOF=7"))
        Assert.True(File.Exists(Archive(Essai, "CHGTOF01.TXT")))
        Assert.False(File.Exists(Chemin(Essai, "EchGP", "CHGTOF01.TXT")))
        Assert.Empty(Lignes(Essai, "SELECT CodeMachine FROM Table_PointageTRS WHERE CodeMachine = 'M05'"))
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub Observateur_TraiteUnFichierDesQuIlEstEcrit()
        Dim Essai As Pilotage = Lancer()
        ' After a pass the tick polls again only 10 ticks and a pause of 1 s later: what comes sooner is the watcher's.
        Deposer(Essai, "INCONNU1.TXT", "CODEMACHINE=M01")
        Assert.True(Attendre(Function() Not File.Exists(Chemin(Essai, "EchGP", "INCONNU1.TXT"))))
        Deposer(Essai, "INCONNU2.TXT", "CODEMACHINE=M01")
        Assert.True(Attendre(Function() Not File.Exists(Chemin(Essai, "EchGP", "INCONNU2.TXT")), 2.5))
        ' An unknown prefix: the file is renamed .ERR, so that it is not read again.
        Assert.True(File.Exists(Chemin(Essai, "EchGP", "INCONNU2.ERR")))
        ' A file that fails (a date that does not exist) stops no later pass: once it is taken away, the next file is processed.
        Dim Log As String = Chemin(Essai, "LOGS", Format(Now, "yy"), Format(Now, "MM"), "SuiviAppTRS" & Format(Now, "yyMM") & ".Log")
        Deposer(Essai, "DDRECJ01.TXT", "DATEDEB=31/02/2025")
        Assert.True(Attendre(Function() File.Exists(Log) AndAlso File.ReadAllText(Log).Contains("TraiteFichierEchangeGPAOTRS - Erreur")))
        File.Delete(Chemin(Essai, "EchGP", "DDRECJ01.TXT"))
        Deposer(Essai, "INCONNU3.TXT", "CODEMACHINE=M01")
        Assert.True(Attendre(Function() Not File.Exists(Chemin(Essai, "EchGP", "INCONNU3.TXT"))))
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub CHGTOF_PoseLOFSurLaMachineEtLaTablette()
        Dim Essai As Pilotage = Lancer()
        Deposer(Essai, "CHGTOF01.TXT", "CODEMACHINE=M02", "CODETYPEOF=OF", "NOOF=12345", "NOOP=10")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHGTOF01.TXT", "M02"))))
        ' The name's case does not matter, as on Windows.
        Deposer(Essai, "chgtof02.txt", "CODEMACHINE=M03", "CODETYPEOF=OF", "NOOF=555", "NOOP=20", "CODETRSREGLAGE=REGL")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "chgtof02.txt", "M03"))))
        ' Unknown machines are created; the first row of each carries the order, in production or in setup; each
        ' order has its open recap.
        Assert.Equal("DPROD|OF|12345|10", Lignes(Essai, "SELECT CodeTRS, CodeTypeOF, NoOF, NoOP FROM Table_PointageTRS WHERE CodeMachine = 'M02' ORDER BY CompteurInfo").First())
        Assert.Equal("REGL|OF|555|20|1", Lignes(Essai, "SELECT CodeTRS, CodeTypeOF, NoOF, NoOP, TypePointageEnCour FROM Table_PointageTRS WHERE CodeMachine = 'M03' ORDER BY CompteurInfo").First())
        Assert.Equal({"M02|12345|1", "M03|555|1"}, Lignes(Essai, "SELECT CodeMachine, NoOF, DateHFinOF IS NULL FROM Table_OFRecap ORDER BY CodeMachine"))
        ' Without ERP the tablet shows the order, INCONNU and the text of the XML for no connection.
        Dim Tablette As String = File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M02.Txt"))
        Assert.Contains("OF N°12345", Tablette)
        Assert.Contains("INCONNU" & vbCrLf & " Vous pouvez avoir une liaison", Tablette)
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub CHCTRS_ChangeLeCodeTRSEtSoldeLOF()
        Dim Essai As Pilotage = Lancer(Registre:={"ParamCodeTRSFinProd=SOLDE"})
        Deposer(Essai, "CHGTOF01.TXT", "CODEMACHINE=M02", "CODETYPEOF=OF", "NOOF=12345", "NOOP=10")
        ' Without a box M02 stops at once.
        Assert.True(Attendre(Function() Lignes(Essai, "SELECT CodeTRS FROM Table_PointageTRS WHERE CodeMachine = 'M02' AND DateHeureFin IS NULL").Contains("ARRET")))
        ' Its tablet shows the code's designation from the installed code list, accents kept (in HTML, ê is &#234;).
        Assert.True(Attendre(Function() File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M02.Txt")).Contains("ARRET" & vbCrLf & " : Arr&#234;t normal")))
        Deposer(Essai, "CHCTRS01.TXT", "CODEMACHINE=M02", "CODETRS=PANNE")
        Deposer(Essai, "CHCTRS02.TXT", "CODEMACHINE=M02")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHCTRS01.TXT", "M02"))))
        Assert.Equal({"PANNE|OF|12345"}, Lignes(Essai, "SELECT CodeTRS, CodeTypeOF, NoOF FROM Table_PointageTRS WHERE CodeMachine = 'M02' AND DateHeureFin IS NULL"))
        Dim RecapFini As String = "SELECT DateHFinOF IS NOT NULL FROM Table_OFRecap WHERE CodeMachine = 'M02' AND NoOF = 12345"
        Assert.Equal({"0"}, Lignes(Essai, RecapFini))
        ' A code of ParamCodeTRSFinProd closes the order's recap.
        Deposer(Essai, "CHCTRS03.TXT", "CODEMACHINE=M02", "CODETRS=SOLDE")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHCTRS03.TXT", "M02"))))
        Assert.Equal({"1"}, Lignes(Essai, RecapFini))
        ' Without CODETRS the file is left where it is.
        Assert.True(File.Exists(Chemin(Essai, "EchGP", "CHCTRS02.TXT")))
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub ANCTRS_PrendEnCompteLArretDeLaMachine()
        Dim Essai As Pilotage = Lancer()
        Using Boite As UdpClient = Boitier(Essai)
            ' The file named by NOMFICASUP, inside the tablet folder, is deleted.
            Dim ASupprimer As String = Chemin(Essai, "EchTab", "Machines", "M01", "Vu.Txt")
            Directory.CreateDirectory(Path.GetDirectoryName(ASupprimer))
            File.WriteAllText(ASupprimer, "")
            Deposer(Essai, "ANCTRS01.TXT", "CODEMACHINE=M01", "NOMFICASUP=Machines\M01\Vu.Txt")
            Assert.True(Attendre(Function() File.Exists(Archive(Essai, "ANCTRS01.TXT", "M01"))))
            Assert.False(File.Exists(ASupprimer))
            Assert.Equal({"DPROD|True|TNrP"}, Lignes(Essai, "SELECT CodeTRS, TravailNRPrisEnCompte, CodeMAJ FROM Table_PointageTRS WHERE CodeMachine = 'M01'"))
            Assert.Contains("DPROD|65280|1|", File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M01.Txt")))
        End Using
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub MAJBDD_RelitLesHorairesDesMachines()
        Dim Essai As Pilotage = Lancer()
        Using Boite As UdpClient = Boitier(Essai, 8)
            ' M01 knows no shift hours, so its stop would turn at once to a normal stop (ARRET); read again, one shift
            ' of the whole day keeps it an unexplained stop.
            Dim Heures As String() = Enumerable.Repeat("00:00:00", 7).Concat(Enumerable.Repeat("23:59:59", 7)).Concat(Enumerable.Repeat("00:00:00", 14)).ToArray()
            Base.Executer(Chemin(Essai, "Base TRS VELDANIA.Accdb"), "INSERT INTO Table_PointageTRSCodeMachine VALUES (1, 'M01', " & String.Join(", ", Heures.Select(Function(Heure) "?")) & ", NULL, 0, 0)", Heures)
            Deposer(Essai, "MAJBDD01.TXT", "")
            Assert.True(Attendre(Function() File.Exists(Archive(Essai, "MAJBDD01.TXT"))))
            Assert.True(Attendre(Function() Lignes(Essai, "SELECT CodeTRS FROM Table_PointageTRS WHERE DateHeureFin IS NULL").Contains("ARRETNR")))
            Thread.Sleep(3000)
            Assert.Equal({"DPROD", "ARRETNR"}, Lignes(Essai, "SELECT CodeTRS FROM Table_PointageTRS ORDER BY CompteurInfo"))
        End Using
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub DDRECJ_RefaitLeRecapDesDates()
        Dim Jour As Date = Today.AddDays(-3)
        ' The code table holds PANNE in its second column, its first one empty; CASSE is a new code.
        Dim Essai As Pilotage = Lancer(Sub(E)
                                           Dim Fichier As String = Chemin(E, "Base TRS VELDANIA.Accdb")
                                           Base.Executer(Fichier, "UPDATE Table_PointageTRSCodeTRS SET CodeTRS02 = 'PANNE'")
                                           For Each Ligne As Object() In {({1, "DPROD", 8, 2}), ({2, "PANNE", 10, 1}), ({3, "CASSE", 11, 0.5})}
                                               Base.Executer(Fichier, "INSERT INTO Table_PointageTRS (CompteurInfo, CodeOperation, CodeMachine, CodeTRS, CodeTRSClient, CompteurMachineDebut, CompteurMachine, DateHeureDebut, DateHeureFin, TpsEnHeureT, PeriodeJourT, DateHeureCreat, NoLancement, NoOP) VALUES (?, 'INJ', 'M01', ?, ?, 0, 0, ?, ?, ?, ?, ?, 0, 0)",
                                                             Ligne(0), Ligne(1), Ligne(1), Jour.AddHours(Ligne(2)).ToOADate(), Jour.AddHours(Ligne(2) + Ligne(3)).ToOADate(), Ligne(3), Format(Jour, "yyyy-MM-dd"), Jour.ToOADate())
                                           Next
                                       End Sub)
        Deposer(Essai, "DDRECJ01.TXT", "DATEDEB=" & Format(Jour, "dd/MM/yyyy"), "DATEFIN=" & Format(Jour, "dd/MM/yyyy"))
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "DDRECJ01.TXT"))))
        ' Each code keeps its column: CASSE takes the empty first one; the times go to the fields of the same number.
        Assert.Equal({"CASSE|PANNE"}, Lignes(Essai, "SELECT CodeTRS01, CodeTRS02 FROM Table_PointageTRSCodeTRS"))
        Assert.Equal({"M01|" & Format(Jour, "yyyy-MM-dd") & "|3.5|2|0.5|1"}, Lignes(Essai, "SELECT CodeMachine, PeriodeJourT, TpsJour, TpsTRSTravail, TpsTRS01, TpsTRS02 FROM Table_PointageTRSRecap"))
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub INDOOF_EcritLIndicateurDeLOF()
        Dim Essai As Pilotage = Lancer()
        Using Boite As UdpClient = Boitier(Essai)
            Deposer(Essai, "INDOOF01.TXT", "CODEMACHINE=M01", "CODETYPEOF=OF", "NOOF=12345", "NOOP=10")
            Dim Fichier As String = Chemin(Essai, "EchTab", "Machines", "M01", "REDOOF.Txt")
            Assert.True(Attendre(Function() File.Exists(Fichier)))
            Assert.Equal("CodeTypeOF|OF" & vbCrLf & "NoOF|12345" & vbCrLf & "NoOP|10" & vbCrLf & "CodeArticle|INCONNU" & vbCrLf & "Designation|Vous pouvez avoir une liaison avec votre ERP / Logiciel de gestion" & vbCrLf &
                         "CodeMachineGamme|M01" & vbCrLf & "NbPceEnMemeTps|1" & vbCrLf & "NbSecArretTRS|0", File.ReadAllText(Fichier).TrimEnd())
        End Using
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub MPARGP_RelitLesParametresDeLiaison()
        Dim Essai As Pilotage = Lancer()
        Dim Xml As String = Chemin(Essai, "EchTab", "ParamLiaisonGP.Xml")
        File.WriteAllText(Xml, File.ReadAllText(Xml).Replace("|OF N°|", "|Ordre N°|"))
        Deposer(Essai, "MPARGP01.TXT", "")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "MPARGP01.TXT"))))
        Deposer(Essai, "CHGTOF01.TXT", "CODEMACHINE=M02", "CODETYPEOF=OF", "NOOF=12345", "NOOP=10")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHGTOF01.TXT", "M02"))))
        Assert.Contains("Ordre N°12345", File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M02.Txt")))
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub DBLMAC_DebloqueLeBoitier()
        Dim Essai As Pilotage = Lancer()
        Using Boite As UdpClient = Boitier(Essai)
            Deposer(Essai, "DBLMAC01.TXT", "CODEMACHINE=M01")
            Assert.True(Recu(Boite, "6"))
        End Using
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub Tablettes_ConditionsMarqueursEtPagesToutesLes30s()
        Dim Page1 As String = Nothing, Page2 As String = Nothing
        Dim Essai As Pilotage = Lancer(Sub(E)
                                           Page1 = Chemin(E, "EchTab", "Page1.Html") : Page2 = Chemin(E, "EchTab", "Page2.Html")
                                           File.WriteAllText(Chemin(E, "EchTab", "ParamLiaisonGP.Xml"), "<ParamLiaisonGPouERP><VersionFic>20190308</VersionFic><ChaineConnexion>ADEFINIR</ChaineConnexion><FicHTMOuiNon>Oui</FicHTMOuiNon>" &
                                               "<LsHTMLAt><NbAt>2</NbAt><At01><FicMod>HTMLAtVELDANIA.txt</FicMod><NoTxtAffTab>1</NoTxtAffTab><CheminEtNomFicHTML>" & Page1 & "</CheminEtNomFicHTML><LsMac><NbMac>2</NbMac><Mac01>M01</Mac01><Mac02>M99</Mac02></LsMac></At01>" &
                                               "<At02><FicMod>HTMLAtVELDANIA.txt</FicMod><CheminEtNomFicHTML>" & Page2 & "</CheminEtNomFicHTML><LsMac><NbMac>1</NbMac><Mac01>M01</Mac01></LsMac></At02></LsHTMLAt>" &
                                               "<TexteAffTablette><NbLigne>4</NbLigne><Ligne01><Condition>Vide</Condition><Ligne>¤h1µ|(CodeMachine)|¤/h1µ|(CodeTRS)|(DesignCodeTRS)|{SautLigne}|(NoOF)</Ligne></Ligne01>" &
                                               "<Ligne02><Condition>String|(CodeTRS)|{EGAL}|DPROD@Long|(BlocageActif)|{EGAL}|1</Condition><Ligne>Produit, blocable</Ligne></Ligne02>" &
                                               "<Ligne03><Condition>String|(CodeTRS)|{DIFF}|DPROD</Condition><Ligne>A l'arret</Ligne></Ligne03>" &
                                               "<Ligne04><Condition>Long|(DernierTpsCycleReelEnMS)|{INFOUEGAL}|99999</Condition><Ligne>Cycle mesure</Ligne></Ligne04></TexteAffTablette>" &
                                               "<TexteAffTablette01><NbLigne>1</NbLigne><Ligne01><Condition></Condition><Ligne>Vue atelier |(CodeMachine)</Ligne></Ligne01></TexteAffTablette01>" &
                                               "<ParAdp><NbADP>1</NbADP><ParAdp01><TxtOFOP>Poste |(CodeMachine)</TxtOFOP></ParAdp01></ParAdp></ParamLiaisonGPouERP>")
                                       End Sub)
        Using Boite As UdpClient = Boitier(Essai, 300)
            ' Lines whose conditions all hold, placeholders followed by a line break, ¤ and µ for < and >; no cycle
            ' measured yet, so a condition on it fails; an empty (NoOF) prints nothing.
            Dim Texte As String = "<h1>M01" & vbCrLf & "</h1>DPROD" & vbCrLf & "Production" & vbCrLf & vbCrLf & "Produit, blocable"
            ' The display's file is written last in a pass, after the machine's own files.
            Dim Affichage As String = Chemin(Essai, "EchTab", "Machines", "AT01", "M01.Txt")
            Assert.True(Attendre(Function() File.Exists(Affichage) AndAlso File.ReadAllText(Affichage).Contains("Vue atelier M01")))
            Assert.Contains("<TexteAff>" & vbCrLf & Texte & vbCrLf & "</TexteAff>", File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M01.Txt")))
            Assert.Contains("<body>" & Texte & vbCrLf & "</body>", File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M01.Htm")))
            ' A display's file holds its own text only.
            Assert.DoesNotContain("Produit, blocable", File.ReadAllText(Affichage))
            ' The text of the ADP display the box declares is sent to it.
            Envoyer(Boite, "M01#BT01#0#0|ADP|0|1|0")
            Assert.True(Recu(Boite, "A11@Poste M01" & vbCrLf))
            ' The 30 s cycle: each page shows its display text of its machines, in order, between the template's parts.
            ' SuiviLic.Log is written after the pages, so once it shows M01 the cycle is done.
            Dim Suivi As String = Chemin(Essai, "EchTab", "SuiviLic.Log")
            File.Delete(Suivi) : File.Delete(Page1)
            Assert.True(Attendre(Function() File.Exists(Suivi) AndAlso File.ReadAllText(Suivi).Contains("|M01       |"), 35))
            Assert.EndsWith("<body><div>Vue atelier M01" & vbCrLf & "</div><div>M99</div></body></html>", File.ReadAllText(Page1))
            Assert.Contains("<body><div>" & Texte & "</div></body>", File.ReadAllText(Page2))
        End Using
        Quitter(Essai)
    End Sub

    <Fact>
    Public Sub ERP_ArticleEtCadenceDeLOFSurLaTablette()
        Dim Essai As Pilotage = Lancer(Sub(E)
                                           ' The ERP: Table_OF and Table_GammeOF as the sample query of the installed XML reads them.
                                           Dim Erp As String = Chemin(E, "erp.accdb")
                                           For Each Sql As String In {"CREATE TABLE Table_OF (CodeTypeOF TEXT(5) COLLATE NOCASE, NoOF INTEGER, CodeArticle TEXT(20) COLLATE NOCASE, Designation TEXT(50) COLLATE NOCASE)",
                                                                      "CREATE TABLE Table_GammeOF (CodeTypeOF TEXT(5) COLLATE NOCASE, NoOF INTEGER, NoOP SMALLINT, CodeMachine TEXT(10) COLLATE NOCASE, CodeOperation TEXT(20) COLLATE NOCASE, NbPiece INTEGER, TpsFab FLOAT)",
                                                                      "INSERT INTO Table_OF VALUES ('OF', 123, 'ART-1', 'Support acier')", "INSERT INTO Table_GammeOF VALUES ('OF', 123, 10, 'M02', 'PRESSE', 2, 0.0125)"}
                                               Base.Executer(Erp, Sql)
                                           Next
                                           Dim Xml As String = Chemin(E, "EchTab", "ParamLiaisonGP.Xml")
                                           File.WriteAllText(Xml, File.ReadAllText(Xml).Replace(">ADEFINIR<", ">Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Erp & ";Mode=Read<").Replace(">[TpsCyclePrevEnS]|", ">Long|[TpsCyclePrevEnS]|"))
                                       End Sub)
        Deposer(Essai, "CHGTOF01.TXT", "CODEMACHINE=M02", "CODETYPEOF=OF", "NOOF=123", "NOOP=10")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHGTOF01.TXT", "M02"))))
        Dim Tablette As String = File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M02.Txt"))
        Assert.Contains("ART-1" & vbCrLf & " Support acier", Tablette)
        ' The planned cycle, 0.0125 h, shows under its condition ([TpsCyclePrevEnS] above 0).
        Assert.Contains("Cadence prévue : 45,0000", Tablette)
        ' Without TexteSQLGamme the query is made from NomTableOuReq and the fields of the XML, here with the OP as a key.
        Dim Liaison As String = Chemin(Essai, "EchTab", "ParamLiaisonGP.Xml")
        File.WriteAllText(Liaison, Text.RegularExpressions.Regex.Replace(File.ReadAllText(Liaison), "<TexteSQLGamme>.*?</TexteSQLGamme>", "").Replace(">Table_GammeOF<", ">Table_Gamme<").Replace("</ClefPrimaire>", "<NoOP><Existe>Oui</Existe><Type>EntierLong</Type><NomChamp>NoOP</NomChamp></NoOP></ClefPrimaire>"))
        Deposer(Essai, "MPARGP01.TXT", "")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "MPARGP01.TXT"))))
        ' Table_Gamme is not in the ERP yet, so the query fails (with NBSECARRETTRS only the tablet write, which reads the XML
        ' again, looks the order up); an export that holds it then replaces the file: the failed query closed the old one.
        Deposer(Essai, "CHGTOF02.TXT", "CODEMACHINE=M03", "CODETYPEOF=OF", "NOOF=124", "NOOP=10", "NBSECARRETTRS=60")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHGTOF02.TXT", "M03"))))
        Dim Export As String = Chemin(Essai, "erp.accdb")
        File.Delete(Export)
        For Each Sql As String In {"CREATE TABLE Table_Gamme (CodeTypeOF TEXT(5) COLLATE NOCASE, NoOF INTEGER, NoOP SMALLINT, CodeMachine TEXT(10) COLLATE NOCASE, CodeArticle TEXT(20) COLLATE NOCASE, Designation TEXT(50) COLLATE NOCASE, NbPiece INTEGER, TpsArretCal INTEGER, TpsCycleEnS INTEGER)",
                                   "INSERT INTO Table_Gamme VALUES ('OF', 125, 10, 'M04', 'ART-2', 'Platine', 1, 300, 45)", "INSERT INTO Table_Gamme VALUES ('OF', 125, 20, 'M05', 'ART-2', 'Platine', 1, 300, 30)"}
            Base.Executer(Export, Sql)
        Next
        Deposer(Essai, "CHGTOF03.TXT", "CODEMACHINE=M04", "CODETYPEOF=OF", "NOOF=125", "NOOP=10")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHGTOF03.TXT", "M04"))))
        Tablette = File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M04.Txt"))
        Assert.Contains("ART-2" & vbCrLf & " Platine", Tablette)
        Assert.Contains("Cadence prévue : 45,0000", Tablette)
        ' The next OP of the same OF is asked of the ERP, though the OF's OP 10 is known.
        Deposer(Essai, "CHGTOF04.TXT", "CODEMACHINE=M05", "CODETYPEOF=OF", "NOOF=125", "NOOP=20")
        Assert.True(Attendre(Function() File.Exists(Archive(Essai, "CHGTOF04.TXT", "M05"))))
        Assert.Contains("Cadence prévue : 30,0000", File.ReadAllText(Chemin(Essai, "EchTab", "Machines", "M05.Txt")))
        Quitter(Essai)
    End Sub

    Private Lance As Pilotage

    ''' <summary>Stops what a failed test left running.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Lance?.Attendre(0)
    End Sub

    ''' <summary>Starts an installed program (Preparer acts on its files before) and waits until it listens.</summary>
    Private Function Lancer(Optional Preparer As Action(Of Pilotage) = Nothing, Optional Registre As String() = Nothing) As Pilotage
        Dim Essai As New Pilotage
        Lance = Essai
        Dim Reglages As List(Of String) = Essai.Installee()
        If Registre IsNot Nothing Then Reglages.AddRange(Registre)
        If Preparer IsNot Nothing Then Preparer(Essai)
        Essai.Demarrer(Demarrage, Reglages)
        Assert.True(Essai.AttendreJournal("pret"))
        Return Essai
    End Function

    ''' <summary>Quits the program and checks that it never restarted.</summary>
    Private Shared Sub Quitter(Essai As Pilotage)
        Assert.Single(Essai.Quitter().Split({vbLf}, StringSplitOptions.None).Where(Function(Ligne) Ligne.Contains("|Formulaire_SuiviTRS|")))
    End Sub

    Private Shared Function Chemin(Essai As Pilotage, ParamArray Parties As String()) As String
        Return Path.Combine({Essai.Installation}.Concat(Parties).ToArray())
    End Function

    Private Shared Sub Deposer(Essai As Pilotage, Nom As String, ParamArray Contenu As String())
        File.WriteAllLines(Chemin(Essai, "EchGP", Nom), Contenu)
    End Sub

    ''' <summary>Where a processed file goes: EchGP\Archives\yy\MM\, in the folder of its machine if it names one.</summary>
    Private Shared Function Archive(Essai As Pilotage, Nom As String, Optional Machine As String = "") As String
        Return Path.Combine(Chemin(Essai, "EchGP", "Archives", Format(Now, "yy"), Format(Now, "MM"), Machine), Nom)
    End Function

    Private Shared Function Lignes(Essai As Pilotage, Sql As String) As String()
        Return Requete(Chemin(Essai, "Base TRS VELDANIA.Accdb"), Sql).Rows.Cast(Of DataRow).Select(Function(Ligne) String.Join("|", Ligne.ItemArray.Select(Function(Valeur) Convert.ToString(Valeur, Globalization.CultureInfo.InvariantCulture)))).ToArray()
    End Function

    ''' <summary>A box for M01, listening on PortBoitier: one count message (stop after Secondes without another), and M01 has its row.</summary>
    Private Shared Function Boitier(Essai As Pilotage, Optional Secondes As Integer = 20) As UdpClient
        Dim Boite As New UdpClient(PortBoitier)
        Envoyer(Boite, "M01#CptPceConf#" & Secondes & "#50|125|" & PortBoitier & "|3|0")
        Assert.True(Attendre(Function() File.Exists(Chemin(Essai, "EchTab", "Machines", "M01.Txt"))))
        Return Boite
    End Function

    Private Shared Sub Envoyer(Boite As UdpClient, Message As String)
        Dim Octets As Byte() = Text.Encoding.ASCII.GetBytes(Message)
        Boite.Send(Octets, Octets.Length, "127.0.0.1", Pilotage.PortUDP)
    End Sub

    ''' <summary>Whether the box receives Message within 10 s.</summary>
    Private Shared Function Recu(Boite As UdpClient, Message As String) As Boolean
        Boite.Client.ReceiveTimeout = 10000
        Try
            Do
                Dim Origine As New IPEndPoint(IPAddress.Any, 0)
                If Text.Encoding.ASCII.GetString(Boite.Receive(Origine)) = Message Then Return True
            Loop
        Catch Ex As SocketException
            Return False
        End Try
    End Function
End Class
