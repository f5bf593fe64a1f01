' Opens the shared Access connection and loads three sets of rows: pointage rows with no end date,
' Table_SuiviCpt01 rows with no creation date, and the whole of Table_OFRecap. It also creates or
' deletes a per-machine ArretNR.Txt marker in the tablet exchange folder, and keeps one
' Table_OFRecap summary row per machine and work order. The module fields hold the state that
' calls share: CnAccess, TbTRSActu and TbSuiviCpt01 are set by
' EnregistreMessageUDPDansBDDOuvertureBDD, while RSTbOfRecap, ValCpt01 and ValCpt02 are set by the
' "IniDonnees" action of MAJTbOFRecapRoutine. The database must be opened first, because
' MAJTbOFRecapRoutineIniTab works on CnAccess, and "IniDonnees" must run before "MAJOF",
' "ClotureOF" or "AjouteOF", which index into RSTbOfRecap.Table. On an error, MAJTbOFRecapRoutine
' reloads the recap table once and retries; a second error sets PubRedemAppliTRSON.
Imports System.IO
Imports System.Net.Mail
Imports System.Reflection
Imports System.Web
Imports System.Web.UI

Imports MailKit.Net.Imap
Imports MailKit
Imports MailKit.Search
Imports MimeKit


Imports MailKit.Net.Pop3

Partial Module Module_GestionTRS

    ''' <summary>
    ''' Connection opened once and handed back on every later call while BaseDeDonneeOuverteON is
    ''' True; MAJTbOFRecapRoutineIniTab also reads Table_OFRecap through it.
    ''' </summary>
    Private CnAccess As OleDb.OleDbConnection
    ''' <summary>
    ''' Holds the Table_PointageTRS rows whose DateHeureFin is Null, reloaded on each full open or
    ''' reload.
    ''' </summary>
    Private TbTRSActu As GestionTableAccess
    ''' <summary>
    ''' Holds the Table_SuiviCpt01 rows whose DateHCreatEnr is Null.
    ''' </summary>
    Private TbSuiviCpt01 As GestionTableAccess
    ''' <summary>
    ''' Whole Table_OFRecap as loaded by MAJTbOFRecapRoutineIniTab; each machine's CptDynTbOFRecap
    ''' is a row index into RSTbOfRecap.Table.
    ''' </summary>
    Private RSTbOfRecap As GestionTableAccess
    ''' <summary>
    ''' Last CptInfo handed out; it is incremented before each new recap row, so a new row gets the
    ''' current maximum plus one.
    ''' </summary>
    Private ValCpt01 As Integer
    ''' <summary>
    ''' Index of the last row of RSTbOfRecap.Table, -1 when empty; a new row's index is taken as
    ''' this value plus one, which matches the row only if each added row lands at the end of the
    ''' table.
    ''' </summary>
    Private ValCpt02 As Integer

    'Fonction qui va gérer l'état des variables en fonction de l'ouverture de la table du pointage et de Table_SuiviCpt01, les variables renvoyés sont utiles en cas de reconnexion, malheureusement en cas de reconnexion restera expérimental

    Public Function EnregistreMessageUDPDansBDDOuvertureBDD(ByRef ConnexionBDD As OleDb.OleDbConnection, ByRef TableTRSREF As GestionTableAccess, ByRef BrTbCpt01 As GestionTableAccess, Optional RechargerConnexionON As Boolean = False) As Boolean

        ' Opens the database on the first successful call and returns the connection and the two
        ' table holders through the ByRef arguments; later calls only hand back the cached
        ' objects. Any failure shows a message and returns False with BaseDeDonneeOuverteON left
        ' False, so the next call retries the full open.
        Dim CheminNomBDDCryptee As String ' Stocke l'emplacement de la BDD
        Dim ReqSql As String
        Dim CheminNomBDDConnexion As String ' Stocke l'emplacement de la BDD

        '* Initialiation de variables locales ****************************************************
        If BaseDeDonneeOuverteON = True Then
            ' On this early path RechargerConnexionON is not looked at, so a reload is only done
            ' on a call that also performs the first open.
            ConnexionBDD = CnAccess
            TableTRSREF = TbTRSActu
            BrTbCpt01 = TbSuiviCpt01
            Return True
        End If

        CheminNomBDDCryptee = PubCheminEtNomBaseDeDonneeTRS
        ' The returned value is checked as a folder below, and System.Mdw is appended to it to
        ' form the fourth argument of OuvreBaseDeDonneeAccess.
        CheminNomBDDConnexion = RenvoiDossierPourUnCheminFichierComplet(CheminNomBDDCryptee, "", "")

        'Recherche du nom de dossier de la base de données TRS System.Mdw
        If Not My.Computer.FileSystem.DirectoryExists(CheminNomBDDConnexion) Then
            MsgBox("Impossible de trouver le chemin " & CheminNomBDDConnexion, MsgBoxStyle.Critical, "ERREUR")
            Return False
        End If

        ' Ensures exactly one backslash before the file name: "D:\TRS" and "D:\TRS\" both give
        ' "D:\TRS\System.Mdw".
        If Microsoft.VisualBasic.Right(CheminNomBDDConnexion, 1) = "\" Then
            CheminNomBDDConnexion = CheminNomBDDConnexion & "System.Mdw"
        Else
            CheminNomBDDConnexion = CheminNomBDDConnexion & "\System.Mdw"
        End If

        ' Both references are cleared first, so after a failed open neither still holds an earlier
        ' connection object.
        ConnexionBDD = Nothing
        CnAccess = Nothing
        If OuvreBaseDeDonneeAccess(PubCheminEtNomBaseDeDonneeTRS, "UtilisateurBDD", "MOT_DE_PASSE_BDD", CheminNomBDDConnexion, CnAccess, False, "") = False Then
            MsgBox("Impossible d'ouvrir la base de données" & PubCheminEtNomBaseDeDonneeTRS, MsgBoxStyle.Critical, "ERREUR")
            Return False
        End If

        ' The caller's reference and the module field now name the same connection.
        ConnexionBDD = CnAccess

        '************ ouverture table de la BDD qui va recevoir les Temps d'arrêt Normaux

        TbTRSActu.NomTable = "Table_PointageTRS"
        ' Cleared so that OuvertureTableOuRequeteAccess fills fresh objects for the query below.
        TbTRSActu.Table = Nothing
        TbTRSActu.Adaptateur = Nothing
        TbTRSActu.DataSetRetour = Nothing

        ' The maximum counter is read only while CptPointageMax still holds -1; once it has a
        ' value, later opens leave it unchanged.
        If CptPointageMax = -1 Then

            ReqSql = "SELECT Max(Table_PointageTRS.CompteurInfo) AS MaxDeCompteurInfo FROM Table_PointageTRS;"

            ' On failure the connection just opened is closed before returning, so no half-opened
            ' state is kept.
            If OuvertureTableOuRequeteAccess(TbTRSActu.NomTable, ConnexionBDD, TbTRSActu.Table, TbTRSActu.Adaptateur, TbTRSActu.DataSetRetour, ReqSql) = False Then
                BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TbTRSActu.NomTable, MsgBoxStyle.Critical, "ERREUR")
                CnAccess.Close()
                Return False
            End If

            ' If no row comes back, the -1 marker is kept and the max query runs again on the next
            ' full open.
            If TbTRSActu.Table.Rows.Count = 0 Then
                CptPointageMax = -1
            Else
                TbTRSActu.Enr = TbTRSActu.Table.Rows(0)
                CptPointageMax = TestVideL(TbTRSActu.Enr("MaxDeCompteurInfo"))
            End If

            ' Only the DataTable of the max query is disposed; the next query assigns a new one
            ' into TbTRSActu.Table.
            TbTRSActu.Table.Dispose()
        End If

        ' Loads only the pointage rows still in progress, those with no DateHeureFin.
        ReqSql = "SELECT Table_PointageTRS.* FROM Table_PointageTRS WHERE (((Table_PointageTRS.DateHeureFin) Is Null));"

        If OuvertureTableOuRequeteAccess(TbTRSActu.NomTable, ConnexionBDD, TbTRSActu.Table, TbTRSActu.Adaptateur, TbTRSActu.DataSetRetour, ReqSql) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TbTRSActu.NomTable, MsgBoxStyle.Critical, "ERREUR")
            CnAccess.Close()
            Return False
        End If

        'Définition de la table qui gère la tablette opérateur 

        TbSuiviCpt01.NomTable = "Table_SuiviCpt01"
        TbSuiviCpt01.Table = Nothing
        TbSuiviCpt01.Adaptateur = Nothing
        TbSuiviCpt01.DataSetRetour = Nothing

        'Ouverture de la requete 
        ReqSql = "SELECT Table_SuiviCpt01.* FROM Table_SuiviCpt01 WHERE (((Table_SuiviCpt01.DateHCreatEnr) Is Null));"

        ' As for the pointage table, a failure closes CnAccess and leaves the open flag False.
        If OuvertureTableOuRequeteAccess(TbSuiviCpt01.NomTable, ConnexionBDD, TbSuiviCpt01.Table, TbSuiviCpt01.Adaptateur, TbSuiviCpt01.DataSetRetour, ReqSql) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TbSuiviCpt01.NomTable, MsgBoxStyle.Critical, "ERREUR")
            CnAccess.Close()
            Return False
        End If

        ' Set only after the connection and both queries have succeeded; from now on calls take
        ' the early return at the top.
        BaseDeDonneeOuverteON = True

        ' The reload opens a second connection, which takes the place of the first (closed) in
        ' CnAccess. Both tables are reopened on the new connection, but the Max(CompteurInfo)
        ' query is not repeated.
        If RechargerConnexionON = True Then

            '* Connexion automatique à la base de données *************************************************

            CheminNomBDDCryptee = PubCheminEtNomBaseDeDonneeTRS
            ' The reload rebuilds the System.Mdw path the same way, but without the folder
            ' existence check.
            CheminNomBDDConnexion = RenvoiDossierPourUnCheminFichierComplet(CheminNomBDDCryptee, "", "")

            If Microsoft.VisualBasic.Right(CheminNomBDDConnexion, 1) = "\" Then
                CheminNomBDDConnexion = CheminNomBDDConnexion & "System.Mdw"
            Else
                CheminNomBDDConnexion = CheminNomBDDConnexion & "\System.Mdw"
            End If


            ConnexionBDD = Nothing
            ' The new connection is opened into ConnexionBDD before anything is closed; if this
            ' fails, CnAccess keeps the first connection, still open, and BaseDeDonneeOuverteON
            ' stays True.
            If OuvreBaseDeDonneeAccess(PubCheminEtNomBaseDeDonneeTRS, "UtilisateurBDD", "MOT_DE_PASSE_BDD", CheminNomBDDConnexion, ConnexionBDD, False, "") = False Then
                MsgBox("Impossible d'ouvrir la base de données" & PubCheminEtNomBaseDeDonneeTRS, MsgBoxStyle.Critical, "ERREUR")
                Return False
            End If
            ' Only after the new open succeeds is the first connection closed and the field
            ' pointed at the new one.
            CnAccess.Close()
            CnAccess = ConnexionBDD

            '************ ouverture table de la BDD qui va recevoir les Temps d'arrêt Normaux

            TbTRSActu.NomTable = "Table_PointageTRS"
            TbTRSActu.Table = Nothing
            TbTRSActu.Adaptateur = Nothing
            TbTRSActu.DataSetRetour = Nothing

            ReqSql = "SELECT Table_PointageTRS.* FROM Table_PointageTRS WHERE (((Table_PointageTRS.DateHeureFin) Is Null));"

            ' Unlike the first open, a failure here returns False without closing the connection,
            ' and the open flag stays True.
            If OuvertureTableOuRequeteAccess(TbTRSActu.NomTable, ConnexionBDD, TbTRSActu.Table, TbTRSActu.Adaptateur, TbTRSActu.DataSetRetour, ReqSql) = False Then
                BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TbTRSActu.NomTable, MsgBoxStyle.Critical, "ERREUR")
                Return False
            End If

            'Définition de la table qui gère la tablette opérateur 

            TbSuiviCpt01.NomTable = "Table_SuiviCpt01"
            TbSuiviCpt01.Table = Nothing
            TbSuiviCpt01.Adaptateur = Nothing
            TbSuiviCpt01.DataSetRetour = Nothing

            'Ouverture de la requete 
            ReqSql = "SELECT Table_SuiviCpt01.* FROM Table_SuiviCpt01 WHERE (((Table_SuiviCpt01.DateHCreatEnr) Is Null));"

            If OuvertureTableOuRequeteAccess(TbSuiviCpt01.NomTable, ConnexionBDD, TbSuiviCpt01.Table, TbSuiviCpt01.Adaptateur, TbSuiviCpt01.DataSetRetour, ReqSql) = False Then
                BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TbSuiviCpt01.NomTable, MsgBoxStyle.Critical, "ERREUR")
                Return False
            End If
        End If

        ' The caller receives the module's holders, now filled with the open-record rows.
        TableTRSREF = TbTRSActu
        BrTbCpt01 = TbSuiviCpt01
        Return True

    End Function

    'Le module va réaliser la création du fichier ArretNR

    Public Sub GestionFicArretNR(NoMachine As Short, ActionAReal As String)

        ' Creates or deletes <exchange folder>\Machines\<CodeMachine>\ArretNR.Txt, creating the
        ' two folder levels as needed; the file marks a machine whose stop has begun and not yet
        ' ended.
        Dim DossierEchangeLie As String
        Dim CheminEtNomFich As String
        Dim FicPointage As StreamWriter


        ' When interception is off, an error here goes to the caller instead of being logged at
        ' L1.
        If PubComInterceptionErrON = True Then On Error GoTo L1


        'S'il n'y a pas de dossier d'échange Tablette TRS, on ne fait rien

        If String.IsNullOrEmpty(DossierEchangeTabletteTRS) = True Then
            ' An empty or unset exchange folder turns the feature off: no folder is created and no
            ' file is written.
            Exit Sub
        End If

        '* vérification présence dossier "Machines" ************************************

        If Microsoft.VisualBasic.Right(DossierEchangeTabletteTRS, 1) = "\" Then
            ' For example "C:\Ech" becomes "C:\Ech\Machines\", the trailing backslash letting the
            ' machine code be appended directly.
            DossierEchangeLie = DossierEchangeTabletteTRS & "Machines\"
        Else
            DossierEchangeLie = DossierEchangeTabletteTRS & "\Machines\"
        End If

        If Not My.Computer.FileSystem.DirectoryExists(DossierEchangeLie) Then
            My.Computer.FileSystem.CreateDirectory(DossierEchangeLie)
        End If

        '* vérification présence dossier pour la machine courante *************

        DossierEchangeLie = DossierEchangeLie & LsMachine(NoMachine).CodeMachine

        ' One sub-folder per machine code, created on first use.
        If Not My.Computer.FileSystem.DirectoryExists(DossierEchangeLie) Then
            My.Computer.FileSystem.CreateDirectory(DossierEchangeLie)
        End If

        ' For example "C:\Ech\Machines\M01\ArretNR.Txt".
        CheminEtNomFich = DossierEchangeLie & "\ArretNR.Txt"

        Select Case ActionAReal
            Case "DebutARRETNR"

                ' False means the file is overwritten, so it always holds a single line with the
                ' start time in the format dd/MM/yyyy HH:mm:ss.
                FicPointage = New StreamWriter(CheminEtNomFich, False)
                FicPointage.WriteLine(Format(Now, "dd/MM/yyyy HH:mm:ss"))
                FicPointage.Close()

            Case "FinARRETNR"

                ' Ending a stop with no marker file does nothing. The deletion is permanent and
                ' skips the recycle bin. File.Delete, as FileSystem.DeleteFile with a UI option
                ' does not take "\" as a separator off Windows.
                If My.Computer.FileSystem.FileExists(CheminEtNomFich) = True Then
                    System.IO.File.Delete(CheminEtNomFich)
                End If

            ' Any other action string is ignored without logging.
            Case Else

        End Select

        ' Keeps the normal path from falling into the error handler.
        Exit Sub

L1:
        ' The error is only logged, not raised again, so the caller cannot tell whether the file
        ' was written or deleted.
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module CreationFicArretNR avec la machine " & LsMachine(NoMachine).CodeMachine & " : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Opens Table_OFRecap into Tb on the base connection. Cpt01 receives the highest CptInfo, Cpt02 the index of the
    ''' last row; each machine's CptDynTbOFRecap points at its last row still open (DateHFinOF Null), or -1.
    ''' </summary>
    Public Function MAJTbOFRecapRoutineIniTab(ByRef Tb As GestionTableAccess, ByRef Cpt01 As Integer, ByRef Cpt02 As Integer) As Boolean
        Tb.NomTable = "Table_OFRecap"
        ' Works on CnAccess, so the database must already be open through
        ' EnregistreMessageUDPDansBDDOuvertureBDD.
        If Not OuvertureTableOuRequeteAccess2016(CnAccess, Tb, "") Then Return False
        ' On an empty table Compute returns DBNull, which goes through TestVideL before being
        ' stored.
        Cpt01 = TestVideL(Tb.Table.Compute("Max(CptInfo)", ""))
        ' An empty table gives -1, so the first new row gets index 0 once ValCpt02 is incremented.
        Cpt02 = Tb.Table.Rows.Count - 1
        ' Every row is scanned for every machine and the loop does not stop at a match, so the
        ' highest index wins: if rows 3 and 7 are both open for M01, CptDynTbOFRecap becomes 7.
        ' Machine codes are compared without regard to case.
        For NoMac As Integer = 1 To NbMachine
            LsMachine(NoMac).CptDynTbOFRecap = -1
            For NoLigne As Integer = 0 To Cpt02
                If UCase(Tb.Table.Rows(NoLigne)("CodeMachine")) = UCase(LsMachine(NoMac).CodeMachine) And IsDBNull(Tb.Table.Rows(NoLigne)("DateHFinOF")) Then LsMachine(NoMac).CptDynTbOFRecap = NoLigne
            Next
        Next
        Return True
    End Function

    'déplacé dans le module , pour manip de la table recap

    Public Function MAJTbOFRecapRoutine(BvNoMac As Integer, BvActAReal As String, BvClotureON As Boolean) As Boolean

        ' Runs one recap action chosen by BvActAReal, compared without regard to case. Phase
        ' records the current step so that the log line written at L1 shows where an error
        ' happened.
        Dim Phase As String
        Dim ChangementDeclarationOF As Boolean
        ' Local flag that limits the reload-and-retry in the handler to one attempt per call; a
        ' second error within the same call asks for an application restart.
        Dim TrtErreurOuvertureBDDON As Boolean

        ' Without interception an error goes straight to the caller, and neither the retry nor the
        ' restart request takes place.
        If PubComInterceptionErrON = True Then On Error GoTo L1

        Phase = "Deb Fonction" : ChangementDeclarationOF = False : TrtErreurOuvertureBDDON = False

        '* Préparation action enregistrement *****************************************************************************

        Select Case UCase(BvActAReal)

            '* réalise l'initialisation de la table quanq une connexion est rajoutée ou après avoir travaillé ne connexion à l'arrache pour voir si le problème est résolu *****

            Case UCase("IniDonnees")
                Phase = "IniDonnees"

                ' Reloads the table, both counters and every machine's pointer; this must be done
                ' before any other action, because the others index RSTbOfRecap.Table.
                If MAJTbOFRecapRoutineIniTab(RSTbOfRecap, ValCpt01, ValCpt02) = False Then
                    BoiteMessageVELDANIA("Problème dans l'initialisation des données", MsgBoxStyle.Critical, "ERREUR")
                    Return False
                End If

                '* Mise à jour OF Recap ********************************************************************

            Case UCase("MAJOF")

                Phase = "MAJOF If LsMachine(BvNoMac).OfOPActu.NoLancementOF > 0 Then"
                ' A machine whose NoLancementOF is zero or negative has no work order to follow,
                ' and nothing is done.
                If LsMachine(BvNoMac).OfOPActu.NoLancementOF > 0 Then
                    Phase = "MAJOF If LsMachine(BvNoMac).CptDynTbOFRecap >= 0 Then"
                    ' A value of 0 or more means the machine already has an open recap row, at
                    ' that index.
                    If LsMachine(BvNoMac).CptDynTbOFRecap >= 0 Then

                        Phase = "MAJOF StTbOfRecap.Enr = StTbOfRecap.Table.Rows(LsMachine(BvNoMac).CptDynTbOFRecap)"
                        RSTbOfRecap.Enr = RSTbOfRecap.Table.Rows(LsMachine(BvNoMac).CptDynTbOFRecap)

                        ' The open row counts as a different order when its type, OF number or
                        ' operation differs from the machine's current values; only the type
                        ' comparison ignores case. For example, the same OF moving from operation
                        ' 10 to 20 closes the row and starts a new one.
                        If UCase(LsMachine(BvNoMac).OfOPActu.CodeTypeOF) <> UCase(RSTbOfRecap.Enr!codetypeof) Then
                            ChangementDeclarationOF = True
                        Else
                            If LsMachine(BvNoMac).OfOPActu.NoOF <> RSTbOfRecap.Enr!NoOF Then
                                ChangementDeclarationOF = True
                            Else
                                If LsMachine(BvNoMac).OfOPActu.NoOP <> RSTbOfRecap.Enr!NoOP Then
                                    ChangementDeclarationOF = True
                                End If
                            End If
                        End If

                        If ChangementDeclarationOF = True Then

                            '* Pour tenir compte du fait que certains ne font pas les reset d'OF *******************************************************************

                            Phase = "AjouteOF si l'OF en cours ne correspond pas!"
                            ' The old row is closed at the current time, then the machine's totals
                            ' are reset so that the new row starts from zero.
                            RSTbOfRecap.Enr!DateHFinOF = Now
                            BDDAccessModifieEnregistrement(RSTbOfRecap, True)

                            LsMachine(BvNoMac).NbPceConfCum = 0
                            LsMachine(BvNoMac).NbPceNonConfCum = 0
                            LsMachine(BvNoMac).NbPceReglCum = 0

                            LsMachine(BvNoMac).TpsTotEnHSurOF = 0
                            LsMachine(BvNoMac).TpsDPRODEnHSurOF = 0
                            LsMachine(BvNoMac).TpsARRETEnHSurOF = 0
                            LsMachine(BvNoMac).TpsREGLEnHSurOF = 0
                            LsMachine(BvNoMac).TpsReg01EnHSurOF = 0

                            ' For example, with ValCpt01 = 57 and ValCpt02 = 41, the new row gets
                            ' CptInfo 58 and the machine pointer 42.
                            ValCpt01 += 1
                            ValCpt02 += 1
                            RSTbOfRecap.Enr = RSTbOfRecap.Table.NewRow

                            ' The pointer must be set before MAJTbOFRecapRoutineCalChamp runs,
                            ' because that routine fills nothing while the pointer is negative.
                            LsMachine(BvNoMac).CptDynTbOFRecap = ValCpt02
                            RSTbOfRecap.Enr!CptInfo = ValCpt01
                            RSTbOfRecap.Enr!CodeMachine = LsMachine(BvNoMac).CodeMachine
                            RSTbOfRecap.Enr!CodeTypeOF = LsMachine(BvNoMac).OfOPActu.CodeTypeOF
                            RSTbOfRecap.Enr!NoOF = LsMachine(BvNoMac).OfOPActu.NoOF
                            RSTbOfRecap.Enr!NoLancement = LsMachine(BvNoMac).OfOPActu.NoLancementOF
                            RSTbOfRecap.Enr!NoOP = TestVideL(LsMachine(BvNoMac).OfOPActu.NoOP)
                            RSTbOfRecap.Enr!DateHDebOF = LsMachine(BvNoMac).DateHeureDebut
                            RSTbOfRecap.Enr!DateCreatEnr = Now

                            ' False is passed so that the running period since DateHeureDebut is
                            ' counted on the new row.
                            MAJTbOFRecapRoutineCalChamp(BvNoMac, RSTbOfRecap.Enr, False)
                            BDDAccessAjouteEnregistrement(RSTbOfRecap, False)

                        Else

                            '* on tombe là si ouverture application avec reprise 
                            Phase = "MAJOF MAJTbOFRecapRoutineCalChamp(BvNoMac, StTbOfRecap.Enr, BvClotureON)"
                            ' Same order as the open row: its totals are recomputed in place, and
                            ' BvClotureON decides whether the running period is added.
                            MAJTbOFRecapRoutineCalChamp(BvNoMac, RSTbOfRecap.Enr, BvClotureON)
                            Phase = "MAJOF BDDAccessModifieEnregistrement(StTbOfRecap)"
                            BDDAccessModifieEnregistrement(RSTbOfRecap, True)
                        End If
                        Phase = "MAJOF Terminé"
                    Else

                        ' No open row exists for this machine, so one is created the same way as
                        ' after a change of order.
                        Phase = "AjouteOF si pas d'OF sur MAJOF"

                        LsMachine(BvNoMac).NbPceConfCum = 0
                        LsMachine(BvNoMac).NbPceNonConfCum = 0
                        LsMachine(BvNoMac).NbPceReglCum = 0

                        LsMachine(BvNoMac).TpsTotEnHSurOF = 0
                        LsMachine(BvNoMac).TpsDPRODEnHSurOF = 0
                        LsMachine(BvNoMac).TpsARRETEnHSurOF = 0
                        LsMachine(BvNoMac).TpsREGLEnHSurOF = 0
                        LsMachine(BvNoMac).TpsReg01EnHSurOF = 0

                        ValCpt01 += 1
                        ValCpt02 += 1
                        RSTbOfRecap.Enr = RSTbOfRecap.Table.NewRow

                        LsMachine(BvNoMac).CptDynTbOFRecap = ValCpt02
                        RSTbOfRecap.Enr!CptInfo = ValCpt01
                        RSTbOfRecap.Enr!CodeMachine = LsMachine(BvNoMac).CodeMachine
                        RSTbOfRecap.Enr!CodeTypeOF = LsMachine(BvNoMac).OfOPActu.CodeTypeOF
                        RSTbOfRecap.Enr!NoOF = LsMachine(BvNoMac).OfOPActu.NoOF
                        RSTbOfRecap.Enr!NoLancement = LsMachine(BvNoMac).OfOPActu.NoLancementOF
                        RSTbOfRecap.Enr!NoOP = TestVideL(LsMachine(BvNoMac).OfOPActu.NoOP)
                        RSTbOfRecap.Enr!DateHDebOF = LsMachine(BvNoMac).DateHeureDebut
                        RSTbOfRecap.Enr!DateCreatEnr = Now

                        MAJTbOFRecapRoutineCalChamp(BvNoMac, RSTbOfRecap.Enr, False)
                        BDDAccessAjouteEnregistrement(RSTbOfRecap, False)

                    End If
                Else

                    '* Aucun OF a suivre pour cette machine

                End If

                '* modification de l'OF recap ***********************************************************************

            Case UCase("ClotureOF")

                Phase = "ClotureOF"
                ' Closing requires both a current work order and an open row; otherwise nothing is
                ' changed.
                If LsMachine(BvNoMac).OfOPActu.NoLancementOF > 0 Then
                    If LsMachine(BvNoMac).CptDynTbOFRecap >= 0 Then
                        RSTbOfRecap.Enr = RSTbOfRecap.Table.Rows(LsMachine(BvNoMac).CptDynTbOFRecap)
                        MAJTbOFRecapRoutineCalChamp(BvNoMac, RSTbOfRecap.Enr, BvClotureON)
                        ' DateHDernAct is written after MAJTbOFRecapRoutineCalChamp, which had set
                        ' it to DateHeureDebut, so the closing time prevails.
                        RSTbOfRecap.Enr!DateHDernAct = Now
                        RSTbOfRecap.Enr!DateHFinOF = Now
                        BDDAccessModifieEnregistrement(RSTbOfRecap, False)

                        '* suppression du "pointeur" OFRecap*

                        LsMachine(BvNoMac).CptDynTbOFRecap = -1
                    End If

                Else

                    '* Aucun OF a suivre pour cette machine

                End If

            ' Unlike MAJOF, this always adds a row: it does not check NoLancementOF, does not
            ' close an existing open row and does not reset the machine's totals.
            Case UCase("AjouteOF")

                Phase = "AjouteOF"

                ValCpt01 += 1
                ValCpt02 += 1
                RSTbOfRecap.Enr = RSTbOfRecap.Table.NewRow

                LsMachine(BvNoMac).CptDynTbOFRecap = ValCpt02
                RSTbOfRecap.Enr!CptInfo = ValCpt01
                RSTbOfRecap.Enr!CodeMachine = LsMachine(BvNoMac).CodeMachine
                RSTbOfRecap.Enr!CodeTypeOF = LsMachine(BvNoMac).OfOPActu.CodeTypeOF
                RSTbOfRecap.Enr!NoOF = LsMachine(BvNoMac).OfOPActu.NoOF
                RSTbOfRecap.Enr!NoLancement = LsMachine(BvNoMac).OfOPActu.NoLancementOF
                RSTbOfRecap.Enr!NoOP = TestVideL(LsMachine(BvNoMac).OfOPActu.NoOP)
                RSTbOfRecap.Enr!DateHDebOF = LsMachine(BvNoMac).DateHeureDebut
                RSTbOfRecap.Enr!DateCreatEnr = Now

                ' With BvClotureON True the new row gets no running time and no counter
                ' differences, only the machine's totals.
                MAJTbOFRecapRoutineCalChamp(BvNoMac, RSTbOfRecap.Enr, BvClotureON)
                BDDAccessAjouteEnregistrement(RSTbOfRecap, False)

            Case Else
                ' An unknown action is only logged, and the function still returns True.
                EnregistreLesLogPrg("PROBLEME", "Module MAJTbOFRecapRoutine - Action pas prévue : " & BvActAReal)
        End Select

        ' Keeps the normal path from entering the handler.
        Return True

L1:
        ' The log line includes the phase and the error number, giving the step that failed.
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module MAJTbOFRecapRoutine action " & BvActAReal & ", phase " & Phase & " avec la machine n° " & Format(BvNoMac, "0") & " : " & LsMachine(BvNoMac).CodeMachine & " : " & Format(Err.Number, "0") & " " & Err.Description)

        Select Case TrtErreurOuvertureBDDON
            Case False

                ' Marked before the reload, so an error raised after the Resume takes the restart
                ' branch instead of looping.
                TrtErreurOuvertureBDDON = True

                '* on rappare tout *****************************************************************************
                If MAJTbOFRecapRoutineIniTab(RSTbOfRecap, ValCpt01, ValCpt02) = False Then
                    EnregistreLesLogPrg("ERREUR", "Dans le module MAJTbOFRecapRoutine, Problème avec MAJTbOFRecapRoutineIniTab - On demande un redémmarrage de l'application")
                    ' The restart is only requested through the flag; the function then returns
                    ' False.
                    PubRedemAppliTRSON = True
                Else
                    ' Resume runs again the statement that raised the error, this time on the
                    ' reloaded table and counters.
                    Resume
                End If
            Case Else
                EnregistreLesLogPrg("ERREUR", "Dans le module MAJTbOFRecapRoutine, plus d'une erreur - On demande un redémmarrage de l'application")
                PubRedemAppliTRSON = True
        End Select

        Return False

    End Function


    '* Ajout des nouvelles valeurs aux enregistrements ******************************************************************************************

    Private Sub MAJTbOFRecapRoutineCalChamp(BvNoMac As Integer, ByRef TbRecapEnr As DataRow, BvClotureON As Boolean)

        '* Alimentation des champs ******************************************************************************************************************

        If PubComInterceptionErrON = True Then On Error GoTo L0

        ' Fills the totals of a recap row from the machine's totals plus the period running since
        ' DateHeureDebut. With BvClotureON True the running period and the counter differences
        ' count as zero, so only the stored totals are written.
        Dim Phase As String = "Deb Sub"

        ' When the machine has no open row, the DataRow passed in is left untouched.
        If LsMachine(BvNoMac).CptDynTbOFRecap >= 0 Then

            Phase = "NbPieceEnMemeTps"
            ' A zero parts-per-cycle value is treated as 1 for the calculation. For example, a
            ' counter going from 120 to 150 with 4 parts per cycle gives NbTotPceConf =
            ' NbPceConfCum + 30 * 4.
            Dim NbPceMultiPart As Integer = If(LsMachine(BvNoMac).NbPieceEnMemeTps = 0, 1, LsMachine(BvNoMac).NbPieceEnMemeTps)


            Phase = "If BvClotureON = True Then"
            ' Hours held as a Single: for example 5400 seconds gives 1.5.
            Dim TpsEnCourEnHeure As Single
            If BvClotureON = True Then
                TpsEnCourEnHeure = 0
            Else
                Phase = "TempsEnCour & DateHeureDeb : " & Format((LsMachine(BvNoMac).DateHeureDebut), "dd/MM/yy HH:mm:ss")
                ' Seconds from DateHeureDebut to now, as returned by RenvoiNbSeconde, divided by
                ' 3600.
                TpsEnCourEnHeure = RenvoiNbSeconde((LsMachine(BvNoMac).DateHeureDebut), Now) / 3600
            End If

            Dim differencePiece As Integer
            If BvClotureON = True Then
                differencePiece = 0
            Else
                Phase = "If LsMachine(BvNoMac).CptConfFin > LsMachine(BvNoMac).CptConfDeb Then"
                ' A difference is counted only when the end counter is above the start counter;
                ' equal values or a counter reset give 0, never a negative number.
                If LsMachine(BvNoMac).CptConfFin > LsMachine(BvNoMac).CptConfDeb Then
                    differencePiece = LsMachine(BvNoMac).CptConfFin - LsMachine(BvNoMac).CptConfDeb
                Else
                    differencePiece = 0
                End If
            End If

            Phase = "TbRecapEnr!NbTotPceConf ="
            TbRecapEnr!NbTotPceConf = LsMachine(BvNoMac).NbPceConfCum + differencePiece * NbPceMultiPart

            If BvClotureON = True Then
                differencePiece = 0
            Else
                Phase = "If LsMachine(BvNoMac).CptNCFin > LsMachine(BvNoMac).CptNCDeb Then"
                ' Non-conforming parts follow the same rule: no negative difference.
                If LsMachine(BvNoMac).CptNCFin > LsMachine(BvNoMac).CptNCDeb Then
                    differencePiece = LsMachine(BvNoMac).CptNCFin - LsMachine(BvNoMac).CptNCDeb
                Else
                    differencePiece = 0
                End If
            End If

            Phase = "TbRecapEnr!NbTotPceNConf"
            TbRecapEnr!NbTotPceNConf = LsMachine(BvNoMac).NbPceNonConfCum + differencePiece * NbPceMultiPart

            If BvClotureON = True Then
                differencePiece = 0
            Else
                Phase = "If LsMachine(BvNoMac).ReglageEnCour = True Then"
                ' Parts from the machine counter count as setup parts only while a setup is in
                ' progress.
                If LsMachine(BvNoMac).ReglageEnCour = True Then
                    If LsMachine(BvNoMac).CptMacFin > LsMachine(BvNoMac).CptMacDeb Then
                        differencePiece = LsMachine(BvNoMac).CptMacFin - LsMachine(BvNoMac).CptMacDeb
                    Else
                        differencePiece = 0
                    End If
                Else
                    differencePiece = 0
                End If
            End If

            Phase = "TbRecapEnr!NbTotPceRegl ="
            TbRecapEnr!NbTotPceRegl = LsMachine(BvNoMac).NbPceReglCum + differencePiece * NbPceMultiPart

            TbRecapEnr!CodeTRSActu = LsMachine(BvNoMac).CodeTRSClient

            ' The total time always includes the running period, while each category total below
            ' adds it only when the current code matches. For example, with 2.0 h stored and 0.5 h
            ' running on the work code, TotTps and TotTpsDPROD each gain 0.5, and TotTpsARRET and
            ' TotTpsREGL stay at their stored values.
            TbRecapEnr!TotTps = LsMachine(BvNoMac).TpsTotEnHSurOF + TpsEnCourEnHeure

            ' Codes are compared without regard to case; a current code matching none of the three
            ' adds the running time only to TotTps.
            If UCase(LsMachine(BvNoMac).CodeTRSEnCour) = UCase(CodeTRSTravail) Then
                TbRecapEnr!TotTpsDPROD = LsMachine(BvNoMac).TpsDPRODEnHSurOF + TpsEnCourEnHeure
            Else
                TbRecapEnr!TotTpsDPROD = LsMachine(BvNoMac).TpsDPRODEnHSurOF
            End If

            If UCase(LsMachine(BvNoMac).CodeTRSEnCour) = UCase(CodeTRSArretNormal) Then
                TbRecapEnr!TotTpsARRET = LsMachine(BvNoMac).TpsARRETEnHSurOF + TpsEnCourEnHeure
            Else
                TbRecapEnr!TotTpsARRET = LsMachine(BvNoMac).TpsARRETEnHSurOF
            End If

            If UCase(LsMachine(BvNoMac).CodeTRSEnCour) = UCase(CodeTRSReglage) Then
                TbRecapEnr!TotTpsREGL = LsMachine(BvNoMac).TpsREGLEnHSurOF + TpsEnCourEnHeure
            Else
                TbRecapEnr!TotTpsREGL = LsMachine(BvNoMac).TpsREGLEnHSurOF
            End If


            ' Unlike the three totals above, Reg01 is selected by searching CodeTRSClient, not
            ' CodeTRSEnCour, in PubLsCodeTRSRec01 at indices 1 to PubNbCodeTRSRec01.
            Dim CodeTRSRec01ON As Boolean = False
            Phase = "If PubNbCodeTRSRec01 > 0 Then"
            If PubNbCodeTRSRec01 > 0 Then
                For Cpt As Integer = 1 To PubNbCodeTRSRec01
                    If UCase(PubLsCodeTRSRec01(Cpt)) = UCase(LsMachine(BvNoMac).CodeTRSClient) Then
                        CodeTRSRec01ON = True
                        Exit For
                    End If
                Next
            End If
            If CodeTRSRec01ON = True Then
                TbRecapEnr!TotTpsReg01 = LsMachine(BvNoMac).TpsReg01EnHSurOF + TpsEnCourEnHeure
            Else
                TbRecapEnr!TotTpsReg01 = LsMachine(BvNoMac).TpsReg01EnHSurOF
            End If

            ' This is the start of the current period, not the present time; ClotureOF writes over
            ' it afterwards.
            TbRecapEnr!DateHDernAct = LsMachine(BvNoMac).DateHeureDebut

            ' A value that TestVideL turns into 0 is stored as 0; any other value is stored as it
            ' is, unlike NbPceMultiPart, which replaces 0 with 1.
            If TestVideL(LsMachine(BvNoMac).NbPieceEnMemeTps) = 0 Then
                TbRecapEnr!NbPceMemTpsActu = 0
            Else
                TbRecapEnr!NbPceMemTpsActu = LsMachine(BvNoMac).NbPieceEnMemeTps
            End If

            '* Memorise le code à sort la plus souvent dans le fichier

            TbRecapEnr!DernCdTRSFic = LsMachine(BvNoMac).DernCdTRSFic
        End If

        ' Keeps the normal path from entering the handler.
        Exit Sub

L0:
        ' Fields are assigned one at a time, so after an error the row may be only partly updated;
        ' the caller still saves it.
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module MAJTbOFRecapRoutineCalChamp phase " & Phase & " avec la machine n° " & Format(BvNoMac, "0") & " : " & LsMachine(BvNoMac).CodeMachine & " : " & Err.Description)
    End Sub

End Module
