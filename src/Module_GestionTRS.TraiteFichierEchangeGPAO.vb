Imports System.IO
Imports Microsoft.Win32

Partial Module Module_GestionTRS

    ''' <summary>
    ''' Reads the command files dropped in DossierEchangeInfoGPAFC and acts on each top-level .TXT
    ''' file. Each file is parsed as KEY=VALUE lines and then dispatched on the first six letters of
    ''' its name: change a machine's order, change its TRS code, record rework, refresh data or
    ''' summaries, answer an order-indicator request, reset the ERP link flag, or unblock a machine.
    ''' Per-machine state lives in the shared LsMachine array, and most actions end in
    ''' EnregistreMessageUDPDansBDD with an action name. The form timer and
    ''' ObservateurFichierEchangeGPAO are disabled for the whole pass and re-enabled at the end or
    ''' in the error handler. Handled files move to a dated Archives subfolder, unknown names are
    ''' renamed to .ERR, and files that are in use, empty or left unhandled stay in place for the
    ''' next call; with ArchiveLesFichiersPresentON, every .TXT file is archived unread.
    ''' </summary>
    Public Sub TraiteFichierEchangeGPAOTRS(Optional ByVal ArchiveLesFichiersPresentON As Boolean = False)
        ' When PubComInterceptionErrON is False, no handler is set, so an error goes straight to
        ' the caller and the cleanup at TraiteFichierEchangeGPAOTRS_Error does not run.
        If PubComInterceptionErrON Then
            On Error GoTo TraiteFichierEchangeGPAOTRS_Error
        End If
        Dim CheminComplet, NomFichier As String
        Dim ContenuFic As String
        Dim Coupure() As String
        Dim NbMacSauve As Short
        Dim IL As Integer
        Dim MacEnCour As Short
        Dim NoOFLu As Integer
        Dim CodeTypeOFLu, CodeMachineGammeLu As String
        Dim FicOK As Boolean
        Dim ExtensionFic As String
        Dim FicSuppr As String
        Dim FicTemp As System.IO.StreamReader = Nothing
        Dim DateDebTravail As Date
        Dim DateFinTravail As Date
        ' Static, so the limit read from the registry survives between calls. Once set it is never
        ' 0, so the registry block below runs only on the first call in the process.
        Static NbPiecesEnMemeTpsMax As Short
        Dim NbSecArretTRSFicMach As Short
        Dim CodeTRSReglageFicConf As String
        Dim CodeTRSReglageFichCodeTRSStr As String
        Dim FichierReDefOFConfigLigneLoc As String
        Dim FichierReDefOFConfigLigneStr As String
        Dim NbPieceDemarrageSpecifFicConf As Short
        Dim ErreurSurProdON As Boolean
        Dim NbPceEnMemeTps As Integer
        ' Never assigned in this method, so every ConnexionGPOuERPCreatFicTexteSuivi call below
        ' passes this structure with its default field values.
        Dim StParDefautVide As PubStParCFTS
        Dim Ch As String
        Dim NomFicAssoc As String
        Dim TypeDonneeGPouERP As TypeDonneeGPouERP
        Dim NemPasPasserEnReglage As Boolean
        Dim CodeTRSFinProdON As Boolean

        '=== Codes posés par des marbres
        Dim CptMARBRE As Long

        Dim NoOPLu As Integer
        Dim DossierArchive As String

        ' Static and only set inside the first-call registry block, so a later change to
        ' PassageAutoEnRegl is not seen by this process.
        Static PassageAutoEnReglOnOff As Boolean = False

        '/* Recupération en base de registre de :
        '   - NbPiecesEnMemeTpsMax = maxi du nb de pièces que l’VELDANIA peut sauvegarder en même temps
        '   - PassageAutoEnRegl
        If NbPiecesEnMemeTpsMax = 0 Then
            ' Any registry value that is empty, non-numeric, zero, negative or above 250 falls
            ' back to 100. For example, "40" gives 40, "300" gives 100, and "12abc" gives 12
            ' because Val reads the leading digits.
            Ch = TestVide2(Registry.GetValue(PubNomClefParamTRS, "NbPceEnMemTpsMax", ""))
            If Ch = "" Then
                NbPiecesEnMemeTpsMax = 100
            ElseIf Val(Ch) = 0 Then
                NbPiecesEnMemeTpsMax = 100
            ElseIf Val(Ch) < 0 Then
                NbPiecesEnMemeTpsMax = 100
            ElseIf Val(Ch) > 250 Then
                NbPiecesEnMemeTpsMax = 100
            Else
                NbPiecesEnMemeTpsMax = Val(Ch)
            End If

            '=== Recup en base de registre de PassageAutoEnRegl pour savoir s'il y a un passage automatique en réglage 
            '    si le réglage n'est pas engagé au moment d'un départ de production
            Ch = TestVide2(Registry.GetValue(PubNomClefParamTRS, "PassageAutoEnRegl", ""))
            ' Only the exact text "1" turns automatic setup on; any other value leaves it False.
            If Ch = "1" Then PassageAutoEnReglOnOff = True

        End If

        CodeTRSReglageFicConf = ""
        NomFicAssoc = ""

        ' A folder path of 20 characters or fewer, or one that does not exist, skips the whole
        ' pass, so the timer and watcher are never touched.
        If Len(DossierEchangeInfoGPAFC) > 20 Then
            If My.Computer.FileSystem.DirectoryExists(DossierEchangeInfoGPAFC) Then
                ' NbMacSauve keeps the machine count from before any lookup. When a lookup below
                ' raises NbMachine, the CHGTOF branch with the NbMacSauve < NbMachine test treats
                ' that machine as new and then catches NbMacSauve up.
                NbMacSauve = NbMachine
                PauseEnSeconde(1)

                ' The timer and watcher stay off until the loop ends or the error handler runs, so
                ' neither raises events while files are being read, moved or renamed.
                Formulaire_SuiviTRS.Minuterie.Enabled = False

                ObservateurFichierEchangeGPAO.EnableRaisingEvents = False

                ' The trailing backslash is added to the shared DossierEchangeInfoGPAFC itself, so
                ' later code and later calls see the folder with it.
                If Right(DossierEchangeInfoGPAFC, 1) <> "\" Then DossierEchangeInfoGPAFC = DossierEchangeInfoGPAFC & "\"

                'Modification le 12/11/2020
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(DossierEchangeInfoGPAFC,
                                                                            Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly).Where(Function(Fic) UCase(Right(Fic, 4)) = ".TXT")
                    ' Every value a file can set is reset here, so a key missing from this file
                    ' gets its default and not the previous file's value; the two dates become the
                    ' default Date value.
                    CodeMachineGammeLu = ""
                    CodeTRSReglageFichCodeTRSStr = ""
                    CodeTypeOFLu = ""
                    NoOFLu = 0
                    CheminComplet = foundFile
                    NomFichier = ""
                    ExtensionFic = ""
                    ErreurSurProdON = False
                    NbPceEnMemeTps = 0
                    CodeTRSReglageFicConf = "" 'Modif le 27/02/2017
                    NomFicAssoc = ""
                    NbPieceDemarrageSpecifFicConf = 0
                    NemPasPasserEnReglage = False
                    NbPceEnMemeTps = 0
                    NbSecArretTRSFicMach = 0
                    NoOPLu = 0
                    DateDebTravail = Nothing
                    DateFinTravail = Nothing

                    ' In archive mode the file is not read and not checked for size or use. FicOK
                    ' True sends it straight to the archive, and because CodeMachineGammeLu is
                    ' empty it lands in the month folder itself.
                    If ArchiveLesFichiersPresentON Then
                        '=== Récupère le chemin du fichier
                        RenvoiDossierPourUnCheminFichierComplet(CheminComplet, NomFichier, ExtensionFic)
                        FicOK = True

                    ElseIf My.Computer.FileSystem.GetFileInfo(foundFile).Length > 0 Then
                        ' Files of zero length never reach this point and stay in the folder with
                        ' no log line. Files reported in use are logged below and tried again on a
                        ' later call.
                        If Not VerifieSiFichierEnCourUtil(foundFile) Then

                            '=== Récupère le chemin du fichier
                            RenvoiDossierPourUnCheminFichierComplet(CheminComplet, NomFichier, ExtensionFic)
                            ' FicOK starts False for each file that is read. Only a handled case
                            ' sets it True, and only then is the file archived.
                            FicOK = False

                            ' Reading runs until ReadLine returns Nothing at end of file. Split of
                            ' that gives no second element, so the last pass through the loop adds
                            ' nothing.
                            FicTemp = New System.IO.StreamReader(foundFile)
                            Do
                                ContenuFic = FicTemp.ReadLine()

                                ' Only the text between the first and second = is taken as the
                                ' value: for "NOMFICASUP=a=b.txt", Coupure(1) is "a". Lines
                                ' without = are ignored.
                                Coupure = Split(ContenuFic, "=")
                                If UBound(Coupure) >= 1 Then

                                    ' Keys match without regard to case but are not trimmed, so
                                    ' "NoOF=5" is read while "NOOF =5" is ignored. A key given
                                    ' twice keeps its last value.
                                    Select Case UCase(Coupure(0))
                                        Case "CODEMACHINE"
                                            CodeMachineGammeLu = Coupure(1)

                                        Case "CODETYPEOF"
                                            CodeTypeOFLu = Coupure(1)

                                        Case "NOOF"
                                            ' Val reads leading digits and gives 0 for text such
                                            ' as "abc", which CHGTOF then treats as no order
                                            ' number.
                                            NoOFLu = Val(Coupure(1))

                                        Case "NOOP"
                                            NoOPLu = Val(Coupure(1))

                                        Case "CODETRS"
                                            CodeTRSReglageFichCodeTRSStr = Coupure(1)

                                        Case "CODETRSREGLAGE"
                                            CodeTRSReglageFicConf = Coupure(1)


                                        Case "NBSECARRETTRS"
                                            NbSecArretTRSFicMach = Val(Coupure(1))

                                        Case "DATEDEB"
                                            ' CDate raises an error on text it cannot read as a
                                            ' date. With interception on, the pass ends in the
                                            ' handler before this file is archived, so the file is
                                            ' read again on the next call.
                                            DateDebTravail = CDate(Coupure(1))

                                        Case "DATEFIN"
                                            DateFinTravail = CDate(Coupure(1))

                                        Case "NOMFICASUP"
                                            NomFicAssoc = Coupure(1)

                                        Case "NBPIECEDEMARRAGE"
                                            NbPieceDemarrageSpecifFicConf = Val(Coupure(1))

                                        Case "NEPASPASSERENREGL"
                                            ' Only the value "1" sets the no-setup flag; "0", any
                                            ' other text or an empty value leaves it False.
                                            If Coupure(1) = "1" Then
                                                NemPasPasserEnReglage = True
                                            End If

                                        Case "NBPIECEENMEMETEMPS"
                                            NbPceEnMemeTps = Val(Coupure(1))

                                    End Select

                                End If
                            Loop Until ContenuFic Is Nothing
                            FicTemp.Close()

                            ' Each file that is read is logged under its machine code, which is
                            ' empty when the file gives none, before any check on its content.
                            EnregistreLesLogSuiviJour(CodeMachineGammeLu, "FicEch", "Traitement fichier " & foundFile)

                            '==== Vérifie si plus de pièces en même temps 
                            If NbPceEnMemeTps > NbPiecesEnMemeTpsMax Then ErreurSurProdON = True

                            ' With the limit at 100, NBPIECEENMEMETEMPS=150 logs this error and
                            ' archives the file without running any case below. A value equal to
                            ' the limit, or 0 when the key is absent, goes on.
                            If ErreurSurProdON Then
                                EnregistreLesLogSuiviJour(CodeMachineGammeLu, "ERREUR", "Fichier " & foundFile & " impossible à traiter - " &
                                                      "Nb de pièces en même temps supérieur au maxi (" & Format(NbPiecesEnMemeTpsMax, "0") & ")")
                                FicOK = True

                            Else
                                '=== Lecture des infos dans le nom du fichier
                                Select Case UCase(Left(NomFichier, 6))
                                    ' Dispatch uses the first six characters of the file name in
                                    ' upper case, so "chgtof_M1.txt" and "CHGTOF.TXT" both land
                                    ' here. A CHGTOF file that lacks a machine code, an order type
                                    ' or a nonzero order number does nothing, but FicOK at the end
                                    ' of this case still archives it.
                                    Case "CHGTOF"
                                        If Not String.IsNullOrEmpty(CodeMachineGammeLu) And
                                                    Not String.IsNullOrEmpty(CodeTypeOFLu) And
                                                    NoOFLu <> 0 Then

                                            ' A lookup that adds the machine raises NbMachine. The
                                            ' duplicate test just below is then skipped, because
                                            ' NbMacSauve still holds the older count.
                                            MacEnCour = VerifieLsMachine(CodeMachineGammeLu, 3, 0, "", 0, 0, 0, 0)

                                            '=== si codeTRS changement d'OF ou de OP atteint
                                            If NbMacSauve >= NbMachine And
                                            LsMachine(MacEnCour).CptPointDynamique <> -1 Then
                                                ' The order type is compared without regard to case,
                                                ' and the order and operation numbers exactly. A
                                                ' machine running "a"/500/10 rejects a file with
                                                ' "A"/500/10 but accepts 500/20. This test applies
                                                ' only to a known machine whose CptPointDynamique is
                                                ' not -1.
                                                If UCase(LsMachine(MacEnCour).OfOPActu.CodeTypeOF) = UCase(CodeTypeOFLu) And LsMachine(MacEnCour).OfOPActu.NoOF = NoOFLu And LsMachine(MacEnCour).OfOPActu.NoOP = NoOPLu Then 'Modif le 26/02/2021  
                                                    '=== on est déjà en prod sur cet OF / OP
                                                    '    déjà traité donc on est en erreur
                                                    EnregistreLesLogSuiviJour(CodeMachineGammeLu, "ERREUR", "Fichier " & foundFile & " - Opération déjà lancée!")
                                                    ErreurSurProdON = True 'Modif le 26/02/2021  
                                                    FicOK = True
                                                End If
                                            End If

                                            '=== Si OK on traite le fichier CHGTOF
                                            If Not ErreurSurProdON Then 'on peut traiter le fichier

                                                If NbSecArretTRSFicMach = 0 Then
                                                    ' When the file gives no NBSECARRETTRS, the ERP
                                                    ' lookup is asked for it. Only a positive value
                                                    ' returned with DonneeOK replaces the 0.
                                                    TypeDonneeGPouERP = ConnexionGPouERPInterroge(CodeTypeOFLu, NoOFLu, CodeMachineGammeLu, NoOPLu)
                                                    If TypeDonneeGPouERP.DonneeOK Then
                                                        If TypeDonneeGPouERP.NbSecArretTRS > 0 Then
                                                            If NbSecArretTRSFicMach = 0 Then NbSecArretTRSFicMach = TypeDonneeGPouERP.NbSecArretTRS

                                                        End If
                                                    End If
                                                End If

                                                '=== De base NbPieceDemarrageSpecif = 0 sauf si un code permettant de partir en prod (ex : suivi de DON)
                                                If NbPieceDemarrageSpecifFicConf = 0 Then
                                                    '=== Pas de code initialisant la prod --> on part en prod avec la valeur par défaut
                                                    LsMachine(MacEnCour).NbPieceDemarrageSpecif = 0
                                                Else
                                                    ' A missing or zero NBPIECEDEMARRAGE stores 0; any
                                                    ' other file value is stored as read.
                                                    LsMachine(MacEnCour).NbPieceDemarrageSpecif = NbPieceDemarrageSpecifFicConf
                                                End If

                                                '=== Nb de pièces en même temps
                                                If NbPceEnMemeTps = 0 Then
                                                    ' The pieces-at-once count defaults to 1 when the
                                                    ' file gives 0 or no value, so this branch never
                                                    ' stores 0.
                                                    LsMachine(MacEnCour).NbPieceEnMemeTps = 1
                                                Else
                                                    LsMachine(MacEnCour).NbPieceEnMemeTps = NbPceEnMemeTps
                                                End If

                                                ' New machine: NbMacSauve catches up so that a
                                                ' second new machine in the same pass is detected
                                                ' against the new count. The code goes to the
                                                ' LsMachine slot at NbMachine and the order fields
                                                ' to MacEnCour.
                                                If NbMacSauve < NbMachine Then
                                                    NbMacSauve = NbMachine
                                                    LsMachine(NbMachine).CodeMachine = CodeMachineGammeLu
                                                    LsMachine(MacEnCour).OfOPActu.CodeTypeOF = CodeTypeOFLu
                                                    LsMachine(MacEnCour).OfOPActu.NoOF = NoOFLu
                                                    ' With no NOOP line, NoOPLu is 0, so the current
                                                    ' operation is stored as 0.
                                                    LsMachine(MacEnCour).OfOPActu.NoOP = TestVideL(NoOPLu)

                                                    '=== MODIF DU 08/05/2012
                                                    '=== Si le fichier de conf indique une configuration sans réglage alors on passe la machine
                                                    '    en mode production
                                                    If NemPasPasserEnReglage Then
                                                        '=== Machine en production
                                                        LsMachine(MacEnCour).ReglageEnCour = False

                                                    ElseIf PassageAutoEnReglOnOff Then
                                                        '=== NemPasPasserEnReglage = False et PassageAutoEnReglOnOff = True

                                                        LsMachine(MacEnCour).ReglageEnCour = True
                                                    Else
                                                        '=== NemPasPasserEnReglage = False et PassageAutoEnReglOnOff = False
                                                        '    passage en réglage seulement si l'on a un code TRS = CodeTRSReglage dans le fichier

                                                        If String.IsNullOrEmpty(CodeTRSReglageFicConf) Then
                                                            '=== Pas de code de reglage dans le fichier conf

                                                            LsMachine(MacEnCour).ReglageEnCour = False

                                                            ' This test ends the setup decision, which runs in
                                                            ' this order. NEPASPASSERENREGL=1 means production;
                                                            ' otherwise the registry's automatic setup means
                                                            ' setup; otherwise a CODETRSREGLAGE line means setup
                                                            ' starting now; otherwise setup happens only when
                                                            ' CODETRS equals CodeTRSReglage ignoring case. Any
                                                            ' other CODETRS leaves production as set just above.
                                                            If String.IsNullOrEmpty(CodeTRSReglageFichCodeTRSStr) Then
                                                                '=== OK passage en prod pas de code TRS dans le fichier
                                                                LsMachine(MacEnCour).ReglageEnCour = False

                                                            Else
                                                                '=== Y a un code TRS dans le fichier
                                                                '    vérifie si c'est bien un code TRS = CodeTRSReglage
                                                                If UCase(CodeTRSReglageFichCodeTRSStr) = UCase(CodeTRSReglage) Then

                                                                    '=== On passe en reglage!
                                                                    LsMachine(MacEnCour).ReglageEnCour = True

                                                                    '=== Heure de début de préparation prise en compte
                                                                    LsMachine(MacEnCour).DateHeureDebPieceReglage = Now
                                                                End If
                                                            End If
                                                        Else
                                                            '=== Y a un code de réglage dans le fichier de conf
                                                            LsMachine(MacEnCour).ReglageEnCour = True

                                                            '=== Heure de début de préparation prise en compte
                                                            LsMachine(MacEnCour).DateHeureDebPieceReglage = Now
                                                        End If
                                                    End If

                                                    ' The launch number is the current date as two-digit
                                                    ' year, month and day read as a number, so all
                                                    ' orders started on the same day share it.
                                                    LsMachine(MacEnCour).OfOPActu.NoLancementOF = CLng(Format(Now(), "yyMMdd")) 'Lig modif le 11/02/2020
                                                    ' EnrProd receives the file's stop seconds as an
                                                    ' argument. NbSecondeMachineSpecif is written only
                                                    ' after this call, and FinProdAEnrON is raised after
                                                    ' it too.
                                                    EnregistreMessageUDPDansBDD(MacEnCour, "EnrProd", False, NbSecArretTRSFicMach, Nothing, Nothing)

                                                    LsMachine(MacEnCour).FinProdAEnrON = True
                                                    LsMachine(MacEnCour).DateHeureDerniereInfo = Now

                                                    '=== Modif le 23/02/2023 -----------------------
                                                    If NbSecArretTRSFicMach = 0 Then
                                                        LsMachine(MacEnCour).NbSecondeMachineSpecif = 0
                                                    Else
                                                        LsMachine(MacEnCour).NbSecondeMachineSpecif = NbSecArretTRSFicMach
                                                    End If
                                                    '-----------------------------------

                                                Else                                                    'Machine déjà connue 
                                                    ' Known machine: the same setup decision as for a
                                                    ' new machine. The order then goes to OfOPActu or
                                                    ' OfOPAVen, depending on whether the machine has an
                                                    ' open row.
                                                    If NemPasPasserEnReglage Then
                                                        '=== Machine en production
                                                        LsMachine(MacEnCour).ReglageEnCour = False

                                                    ElseIf PassageAutoEnReglOnOff Then
                                                        '=== NemPasPasserEnReglage = False et PassageAutoEnReglOnOff = True

                                                        LsMachine(MacEnCour).ReglageEnCour = True
                                                    Else
                                                        '=== NemPasPasserEnReglage = False et PassageAutoEnReglOnOff = False
                                                        '    passage en réglage seulement si l'on a un code TRS = CodeTRSReglage dans le fichier

                                                        If String.IsNullOrEmpty(CodeTRSReglageFicConf) Then
                                                            '=== Pas de code de reglage dans le fichier conf

                                                            LsMachine(MacEnCour).ReglageEnCour = False

                                                            If String.IsNullOrEmpty(CodeTRSReglageFichCodeTRSStr) Then
                                                                '=== OK passage en prod pas de code TRS dans le fichier
                                                                LsMachine(MacEnCour).ReglageEnCour = False

                                                            Else
                                                                '=== Y a un code TRS dans le fichier
                                                                '    vérifie si c'est bien un code TRS = CodeTRSReglage
                                                                If UCase(CodeTRSReglageFichCodeTRSStr) = UCase(CodeTRSReglage) Then

                                                                    '=== On passe en reglage!
                                                                    LsMachine(MacEnCour).ReglageEnCour = True

                                                                    '=== Heure de début de préparation prise en compte
                                                                    LsMachine(MacEnCour).DateHeureDebPieceReglage = Now
                                                                End If
                                                            End If
                                                        Else
                                                            '=== Y a un code de réglage dans le fichier de conf
                                                            LsMachine(MacEnCour).ReglageEnCour = True

                                                            '=== Heure de début de préparation prise en compte
                                                            LsMachine(MacEnCour).DateHeureDebPieceReglage = Now
                                                        End If
                                                    End If

                                                    ' NoOFLieTRSRAZ runs before any order field changes,
                                                    ' for every known machine on this path.
                                                    NoOFLieTRSRAZ(MacEnCour) 'Modif le 07/02/2022
                                                    ' A CptPointDynamique of -1 means the machine has no
                                                    ' open row, so the order becomes current and EnrProd
                                                    ' is recorded with 0 stop seconds. Otherwise the
                                                    ' order is queued in OfOPAVen and FinProd is
                                                    ' recorded with True.
                                                    If LsMachine(MacEnCour).CptPointDynamique = -1 Then
                                                        '=== OF actu
                                                        LsMachine(MacEnCour).OfOPActu.CodeTypeOF = CodeTypeOFLu
                                                        LsMachine(MacEnCour).OfOPActu.NoOF = NoOFLu
                                                        LsMachine(MacEnCour).OfOPActu.NoLancementOF = CLng(Format(Now(), "yyMMdd")) 'Lig modif le 11/02/2020
                                                        LsMachine(MacEnCour).OfOPActu.NoOP = TestVideL(NoOPLu)
                                                        '=== Modif le 23/02/2023
                                                        If NbSecArretTRSFicMach = 0 Then
                                                            ' NbSecondeMachineSpecif is written both before and
                                                            ' after the EnrProd call, so the file's value, or 0,
                                                            ' is what remains once the call returns.
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = 0
                                                        Else
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = NbSecArretTRSFicMach
                                                        End If

                                                        EnregistreMessageUDPDansBDD(MacEnCour, "EnrProd", False, 0, Nothing, Nothing)
                                                        LsMachine(MacEnCour).FinProdAEnrON = True
                                                        LsMachine(MacEnCour).DateHeureDerniereInfo = Now
                                                        '=== Modif le 23/02/2023
                                                        If NbSecArretTRSFicMach = 0 Then
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = 0
                                                        Else
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = NbSecArretTRSFicMach
                                                        End If
                                                    Else
                                                        '=== OF à venir
                                                        LsMachine(MacEnCour).OfOPAVen.CodeTypeOF = CodeTypeOFLu
                                                        LsMachine(MacEnCour).OfOPAVen.NoOF = NoOFLu
                                                        LsMachine(MacEnCour).OfOPAVen.NoLancementOF = CLng(Format(Now(), "yyMMdd")) 'Lig modif le 11/02/2020
                                                        LsMachine(MacEnCour).OfOPAVen.NoOP = TestVideL(NoOPLu)

                                                        '=== Modif le 23/02/2023
                                                        If NbSecArretTRSFicMach = 0 Then
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = 0
                                                        Else
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = NbSecArretTRSFicMach
                                                        End If

                                                        ' FinProd is recorded after the queued order is
                                                        ' stored in OfOPAVen, while the machine's row is
                                                        ' still open.
                                                        EnregistreMessageUDPDansBDD(MacEnCour, "FinProd", True, 0, Nothing, Nothing)

                                                        LsMachine(MacEnCour).FinProdAEnrON = True
                                                        LsMachine(MacEnCour).DateHeureDerniereInfo = Now
                                                    End If
                                                End If


                                                ' These resets run for every CHGTOF file that passes
                                                ' the duplicate check, whether the machine is new or
                                                ' known. End counters become the previous-end
                                                ' baseline, and the per-order piece and time totals
                                                ' restart from 0.
                                                LsMachine(MacEnCour).NbPieceReglageDeSuite = 0

                                                LsMachine(MacEnCour).CptMacFinPrec = LsMachine(MacEnCour).CptMacFin
                                                LsMachine(MacEnCour).CptConfFinPrec = LsMachine(MacEnCour).CptConfFin
                                                LsMachine(MacEnCour).CptNCFinPrec = LsMachine(MacEnCour).CptNCFin

                                                '=== Raz du nb de conformes et non conformes si OF Change
                                                LsMachine(MacEnCour).NbPceConfCum = 0
                                                LsMachine(MacEnCour).NbPceNonConfCum = 0
                                                LsMachine(MacEnCour).NbPceReglCum = 0

                                                '=== Date et heure de début de production
                                                LsMachine(MacEnCour).DateHeureDebOF = Now

                                                '=== RAZ des compteurs de temps de la machine pour l'OF qui commence
                                                LsMachine(MacEnCour).TpsTotEnHSurOF = 0!
                                                LsMachine(MacEnCour).TpsDPRODEnHSurOF = 0!
                                                LsMachine(MacEnCour).TpsARRETEnHSurOF = 0!
                                                LsMachine(MacEnCour).TpsREGLEnHSurOF = 0!
                                                LsMachine(MacEnCour).TpsReg01EnHSurOF = 0!

                                                '=== MODIF LE 26/04/2018
                                                ConnexionGPOuERPCreatFicTexteSuivi(MacEnCour, False, StParDefautVide)

                                            End If 'Si pas erreur traitement du fichier

                                        End If
                                        ' Set whatever happened above, so a CHGTOF file that was
                                        ' rejected as a duplicate or lacked required fields is
                                        ' archived and not read again.
                                        FicOK = True

                                    Case "CHCTRS"
                                        ' CHCTRS needs both a machine code and a CODETRS line.
                                        ' Without them, or for an unknown machine, FicOK stays
                                        ' False and the file remains in the folder for the next
                                        ' call.
                                        If Not String.IsNullOrEmpty(CodeMachineGammeLu) And
                                    Not String.IsNullOrEmpty(CodeTRSReglageFichCodeTRSStr) Then
                                            MacEnCour = VerifieLsMachine(CodeMachineGammeLu, 3, 0, "", 0, 0, 0, 0)
                                            If MacEnCour > 0 Then
                                                '=== Si l'opération n'est pas celle en prod alors message d'erreur
                                                If PubBloqFicChgtCTRSPasCorOP = True Then
                                                    ErreurSurProdON = True
                                                    ' With the blocking option on, the file must name
                                                    ' the running order and operation: a machine on
                                                    ' order 500, operation 10 rejects NOOF=500 with
                                                    ' NOOP=20. The order type is not compared.
                                                    If LsMachine(MacEnCour).OfOPActu.NoOF = NoOFLu And LsMachine(MacEnCour).OfOPActu.NoOP = NoOPLu Then ErreurSurProdON = False
                                                Else
                                                    ErreurSurProdON = False
                                                End If

                                                ' Exit Select leaves the case with FicOK True, so a
                                                ' rejected file is archived. No code change, no
                                                ' deletion of the associated file and no follow-up
                                                ' text file take place.
                                                If ErreurSurProdON Then
                                                    EnregistreLesLogSuiviJour(CodeMachineGammeLu, "ERREUR", "Fichier " & foundFile & " - L'opération n'est pas en prod!")
                                                    FicOK = True
                                                    Exit Select
                                                End If

                                                ' CodeTRSMAP is cleared first, then set to the
                                                ' upper-case code only when that code matches an
                                                ' entry of LsCodeTRSMAP from index 1 to
                                                ' NbCodeTRSMAP, ignoring case.
                                                LsMachine(MacEnCour).CodeTRSNouveau = CodeTRSReglageFichCodeTRSStr
                                                LsMachine(MacEnCour).DernCdTRSFic = CodeTRSReglageFichCodeTRSStr
                                                LsMachine(MacEnCour).CodeTRSMAP = ""

                                                If NbCodeTRSMAP > 0 Then
                                                    For IL = 1 To NbCodeTRSMAP
                                                        If UCase(CodeTRSReglageFichCodeTRSStr) = UCase(LsCodeTRSMAP(IL)) Then
                                                            '=== Modif le 06/02/2020

                                                            LsMachine(MacEnCour).CodeTRSMAP = UCase(CodeTRSReglageFichCodeTRSStr)
                                                            Exit For
                                                        End If
                                                    Next
                                                End If

                                                ' A zero or missing NBPIECEENMEMETEMPS leaves the
                                                ' machine's current value as it is, unlike CHGTOF,
                                                ' which falls back to 1.
                                                If NbPceEnMemeTps > 0 Then LsMachine(MacEnCour).NbPieceEnMemeTps = NbPceEnMemeTps


                                                '=== MODIF DU 09/06/2012
                                                '    -----------------------
                                                '=== Si code TRS lu = code TRS fin prod alors solde de l'OF à venir

                                                CodeTRSFinProdON = False

                                                If PubParamCodeTRSFinProd <> "" Then
                                                    ' The list is separated by pipes, and wrapping both
                                                    ' sides in | forces whole-item matches. With a list
                                                    ' "FP|SOLDE", the code "fp" matches as "|FP|", while
                                                    ' "F" or "SOL" does not.
                                                    If InStr("|" & UCase(PubParamCodeTRSFinProd) & "|", "|" & UCase(CodeTRSReglageFichCodeTRSStr) & "|") > 0 Then CodeTRSFinProdON = True
                                                End If

                                                If Not CodeTRSFinProdON Then
                                                    ' ChangeCodeTRS is recorded before any switch to
                                                    ' setup below, so it sees the setup flag as it was.
                                                    EnregistreMessageUDPDansBDD(MacEnCour, "ChangeCodeTRS", False, 0, Nothing, Nothing)

                                                    '=== Controle et changement si besoin du réglage engagé
                                                    If NbSecArretTRSFicMach > 0 Then

                                                        ' The switch to setup needs a positive NBSECARRETTRS
                                                        ' in the file, a machine not already in setup, and
                                                        ' PubChgtCTrsArrReglON False. It then moves the end
                                                        ' counters into the previous-end fields as CHGTOF
                                                        ' does, but does not clear the per-order totals.
                                                        If Not LsMachine(MacEnCour).ReglageEnCour And Not PubChgtCTrsArrReglON Then
                                                            '=== Passage en reglage
                                                            LsMachine(MacEnCour).ReglageEnCour = True
                                                            LsMachine(MacEnCour).DateHeureDebPieceReglage = Now
                                                            LsMachine(MacEnCour).FinProdAEnrON = True
                                                            LsMachine(MacEnCour).DateHeureDerniereInfo = Now
                                                            '=== Modif le 23/02/2023
                                                            LsMachine(MacEnCour).NbSecondeMachineSpecif = NbSecArretTRSFicMach

                                                            LsMachine(MacEnCour).NbPieceReglageDeSuite = 0
                                                            LsMachine(MacEnCour).CptMacFinPrec = LsMachine(MacEnCour).CptMacFin
                                                            LsMachine(MacEnCour).CptConfFinPrec = LsMachine(MacEnCour).CptConfFin
                                                            LsMachine(MacEnCour).CptNCFinPrec = LsMachine(MacEnCour).CptNCFin
                                                            LsMachine(MacEnCour).CodeTRSEnCour = CodeTRSReglage
                                                        End If

                                                    End If ' => If NbSecArretTRSFicMach > 0 Then

                                                Else
                                                    '=== Code TRS Solde SPF
                                                    LsMachine(MacEnCour).OfOPAVen.CodeTypeOF = ""
                                                    ' End-of-production code: the queued order is
                                                    ' cleared before FinEtSoldeOP21 is recorded, so no
                                                    ' order is left waiting once that action runs.
                                                    LsMachine(MacEnCour).OfOPAVen.NoOF = 0
                                                    LsMachine(MacEnCour).OfOPAVen.NoLancementOF = 0
                                                    LsMachine(MacEnCour).OfOPAVen.NoOP = 0
                                                    EnregistreMessageUDPDansBDD(MacEnCour, "FinEtSoldeOP21", True, 0, Nothing, Nothing)

                                                End If 'Si Pas CodeTRSFinProdON

                                                ' Any CHCTRS file that reaches this point is
                                                ' archived, whichever branch ran.
                                                FicOK = True

                                                '=== MODIF LE 03/03/2020
                                                If Not String.IsNullOrEmpty(NomFicAssoc) Then
                                                    '=== Le fichier est associé à un autre fichier à supprimer

                                                    If Not String.IsNullOrEmpty(DossierEchangeTabletteTRS) Then
                                                        ' Only a separator is added here; the name from
                                                        ' NOMFICASUP is appended as written.
                                                        If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                                                            NomFicAssoc = DossierEchangeTabletteTRS & NomFicAssoc
                                                        Else
                                                            ' The deletion below needs the combined path to
                                                            ' resolve inside DossierEchangeTabletteTRS and the
                                                            ' file to exist. "sub\a.txt" qualifies, while
                                                            ' "..\a.txt" resolves outside the folder and is left
                                                            ' alone.
                                                            NomFicAssoc = DossierEchangeTabletteTRS & "\" & NomFicAssoc
                                                        End If

                                                        '=== Fichier associé présent à effacer
                                                        If CheminDansDossier(DossierEchangeTabletteTRS, NomFicAssoc) AndAlso My.Computer.FileSystem.FileExists(NomFicAssoc) Then
                                                            ' File.Delete, as FileSystem.DeleteFile with a UI option does not take "\" as a separator off Windows.
                                                            System.IO.File.Delete(NomFicAssoc)
                                                        End If

                                                    End If

                                                End If
                                                '    -----------------------


                                                '=== MODIF LE 08/08/2019
                                                '    -----------------------
                                                ConnexionGPOuERPCreatFicTexteSuivi(MacEnCour, False, StParDefautVide)
                                                '    -----------------------

                                            End If
                                        End If
                                    Case "ANCTRS"
                                        ' ANCTRS needs only a machine code. An unknown machine
                                        ' leaves FicOK False, so the file stays in the folder. The
                                        ' associated file is handled as for CHCTRS.
                                        If Not String.IsNullOrEmpty(CodeMachineGammeLu) Then
                                            MacEnCour = VerifieLsMachine(CodeMachineGammeLu, 3, 0, "", 0, 0, 0, 0)
                                            If MacEnCour > 0 Then
                                                ' The rework action is recorded before the
                                                ' associated file is deleted, so an error raised
                                                ' while recording leaves that file in place.
                                                EnregistreMessageUDPDansBDD(MacEnCour, "TravailNRPrisEnCompte", False, 0, Nothing, Nothing)
                                                FicOK = True
                                                If Not String.IsNullOrEmpty(NomFicAssoc) Then
                                                    '=== Le fichier est associé à un autre fichier à supprimer

                                                    If Not String.IsNullOrEmpty(DossierEchangeTabletteTRS) Then
                                                        If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                                                            NomFicAssoc = DossierEchangeTabletteTRS & NomFicAssoc
                                                        Else
                                                            NomFicAssoc = DossierEchangeTabletteTRS & "\" & NomFicAssoc
                                                        End If

                                                        '=== Fichier associé présent à effacer
                                                        If CheminDansDossier(DossierEchangeTabletteTRS, NomFicAssoc) AndAlso My.Computer.FileSystem.FileExists(NomFicAssoc) Then
                                                            ' File.Delete, as FileSystem.DeleteFile with a UI option does not take "\" as a separator off Windows.
                                                            System.IO.File.Delete(NomFicAssoc)
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If

                                    Case "MAJBDD"
                                        ' Called with machine number 0 and no dates; no key of the
                                        ' file is used.
                                        EnregistreMessageUDPDansBDD(0, "MiseAjourDonneeMacEtPlanMAJ", False, 0, Nothing, Nothing)
                                        FicOK = True

                                    Case "DDRECJ"
                                        ' DATEDEB and DATEFIN are passed as read. A file without
                                        ' them passes the default Date value set at the top of the
                                        ' loop.
                                        EnregistreMessageUDPDansBDD(0, "MiseAjourPointageTRSRecap", False, 0, DateDebTravail, DateFinTravail)
                                        FicOK = True

                                    Case "INDOOF" 'DEMANDE D'INDICATEUR OF
                                        ' INDOOF checks no key before the lookup. An unknown
                                        ' machine writes nothing, yet the file is still archived
                                        ' at the end of this case.
                                        MacEnCour = VerifieLsMachine(CodeMachineGammeLu, 3, 0, "", 0, 0, 0, 0)
                                        If MacEnCour > 0 Then
                                            ' DonneeOK is not tested here; the reply is built from
                                            ' the returned fields as they are.
                                            TypeDonneeGPouERP = ConnexionGPouERPInterroge(CodeTypeOFLu, NoOFLu, LsMachine(MacEnCour).CodeMachine, NoOPLu)

                                            If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                                                ' The reply goes to Machines\<machine
                                                ' code>\REDOOF.Txt under the tablet folder.
                                                ' StreamWriter does not create that machine folder,
                                                ' so it must already exist.
                                                FichierReDefOFConfigLigneLoc = DossierEchangeTabletteTRS & "Machines\" & LsMachine(MacEnCour).CodeMachine & "\REDOOF.Txt"
                                            Else
                                                FichierReDefOFConfigLigneLoc = DossierEchangeTabletteTRS & "\Machines\" & LsMachine(MacEnCour).CodeMachine & "\REDOOF.Txt"
                                            End If

                                            '=== MODIF LE 29/03/2020 -------------------------------------------------------------------------------
                                            '    -------------------------
                                            FichierReDefOFConfigLigneStr = "CodeTypeOF|" & TypeDonneeGPouERP.CodeTypeOF & vbCrLf
                                            ' Each line is Key|value, and numbers are formatted
                                            ' with "0", so 500 is written as "500" with no
                                            ' separators.
                                            FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "NoOF|" & Format(TypeDonneeGPouERP.NoOF, "0") & vbCrLf
                                            FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "NoOP|" & Format(TypeDonneeGPouERP.NoOP, "0") & vbCrLf
                                            FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "CodeArticle|" & TypeDonneeGPouERP.CodeArticle & vbCrLf
                                            FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "Designation|" & TypeDonneeGPouERP.Designation & vbCrLf
                                            ' With no ERP connection string, the machine code
                                            ' comes from the file's CODEMACHINE; otherwise it
                                            ' comes from the ERP answer.
                                            If String.IsNullOrEmpty(ParLiaisonGPERP.ChaineConnexion) Then

                                                FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "CodeMachineGamme|" & CodeMachineGammeLu & vbCrLf

                                            Else
                                                FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "CodeMachineGamme|" & TypeDonneeGPouERP.CodeMachineGamme & vbCrLf
                                            End If
                                            FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "NbPceEnMemeTps|" & Format(TypeDonneeGPouERP.NbPceEnMemeTps, "0") & vbCrLf
                                            FichierReDefOFConfigLigneStr = FichierReDefOFConfigLigneStr & "NbSecArretTRS|" & Format(TypeDonneeGPouERP.NbSecArretTRS, "0") & vbCrLf
                                            '    -------------------------
                                            '    -------------------------------------------------------------------------------------------------------

                                            Dim FSReDefOFConfigLigne As StreamWriter

                                            '=== Ecriture du fichier REDOOF, s'il reste dans le dossier des tablettes
                                            If CheminDansDossier(DossierEchangeTabletteTRS, FichierReDefOFConfigLigneLoc) Then
                                                ' False means the file is replaced, not appended to.
                                                ' WriteLine adds one more line break after the final
                                                ' vbCrLf, so the file ends with an empty line.
                                                FSReDefOFConfigLigne = New StreamWriter(FichierReDefOFConfigLigneLoc, False)
                                                FSReDefOFConfigLigne.WriteLine(FichierReDefOFConfigLigneStr)
                                                FSReDefOFConfigLigne.Close()
                                            End If

                                        End If
                                        FicOK = True

                                    Case "MPARGP" 'RECUPERATION DES PARAMETRES GPAO
                                        'Modif le 27/04/2018
                                        ParLiaisonGPERP.TParLiaisonOKON = False
                                        ' Only the flag is cleared here. The file's keys are not
                                        ' read and no machine is touched.
                                        FicOK = True

                                    Case "DBLMAC" 'DEBLOCAGE DE LA MACHINE
                                        ' CptMARBRE is never assigned in this method, so 0 is
                                        ' passed as the counter.
                                        MacEnCour = VerifieLsMachine(CodeMachineGammeLu, 3, CptMARBRE, "", 0, 0, 0, 0)
                                        If MacEnCour <> 0 Then
                                            If Not String.IsNullOrEmpty(LsMachine(MacEnCour).AdresseIP) Then
                                                ' Both an address and a relay number above 0 are
                                                ' needed. Otherwise nothing is sent, but the file is
                                                ' still archived.
                                                If LsMachine(MacEnCour).NoRelaisBlocage > 0 Then
                                                    '=== Déblocage de la machine
                                                    AjouteMessageUDPEnvoi(MacEnCour, "DEBLOCAGE")

                                                    '=== Machine n'est plus bloquée
                                                    LsMachine(MacEnCour).BloqEnCourON = False
                                                    ' The blocked state and its cycle count are cleared
                                                    ' as soon as AjouteMessageUDPEnvoi returns, without
                                                    ' waiting for any answer from the machine.
                                                    LsMachine(MacEnCour).NbCycleSurBloq = 0
                                                End If
                                            End If
                                        End If
                                        FicOK = True

                                    Case Else
                                        EnregistreLesLogPrg("PROBLEME", "La gestion de ce type de fichier n'est pas prévu : " & NomFichier)
                                        ' The new name keeps the file name without its extension.
                                        ' With NomFichier "XYZ123.txt" and ExtensionFic "txt", 10
                                        ' minus 4 leaves "XYZ123", giving "XYZ123.ERR". That name
                                        ' no longer ends in .TXT, so the filter skips it on later
                                        ' calls, and FicOK stays False, so it is not archived.
                                        FicSuppr = Left(NomFichier, Len(NomFichier) - (Len(ExtensionFic) + 1)) & ".ERR"
                                        '=== On renomme le fichier pour ne pas qu'il soit retraité à l'infini
                                        My.Computer.FileSystem.RenameFile(foundFile, FicSuppr)
                                End Select
                            End If ' If ErreurSurProdON Then

                        Else
                            ' The file is left untouched and is tried again on the next call.
                            EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.TraiteFichierEchangeGPAOTRS - Fichier suivant en cours d'utilisation : " & CheminComplet)
                        End If
                    End If

                    ' Only files whose case set FicOK arrive here. Renamed, in-use, empty and
                    ' unhandled files skip the archive step.
                    If FicOK Then
                        '=== MODIF DU 13/02/2014                                             
                        '    -----------------------
                        '=== On archive les fichiers TXT qui ont été traités
                        If Right(DossierEchangeInfoGPAFC, 1) = "\" Then
                            ' The archive path is Archives\<two-digit year>\<two-digit month>\
                            ' under the exchange folder, built from Now at the time of the move.
                            DossierArchive = DossierEchangeInfoGPAFC & "Archives\" & Format(Now(), "yy") & "\" &
                                Format(Now(), "MM") & "\"
                        Else
                            DossierArchive = DossierEchangeInfoGPAFC & "\Archives\" & Format(Now(), "yy") & "\" &
                                Format(Now(), "MM") & "\"
                        End If

                        '=== Sous-dossier de la machine seulement s'il reste dans le dossier du mois
                        If Not String.IsNullOrEmpty(CodeMachineGammeLu) AndAlso CheminDansDossier(DossierArchive, DossierArchive & CodeMachineGammeLu & "\") Then DossierArchive = DossierArchive & CodeMachineGammeLu & "\"
                        FicSuppr = DossierArchive & NomFichier
                        ' Overwrite is True, so a file of the same name already archived there is
                        ' replaced.
                        My.Computer.FileSystem.MoveFile(CheminComplet, FicSuppr, True)
                        ' Every path that set FicOK True passes through this line, so each
                        ' iteration starts with FicOK False.
                        FicOK = False

                        '=== FIN MODIF DU 13/02/2014
                    End If

                Next foundFile

                ' Re-enabled only after the loop. When a file raises an error, the handler below
                ' re-enables both instead.
                Formulaire_SuiviTRS.Minuterie.Enabled = True

                ObservateurFichierEchangeGPAO.EnableRaisingEvents = True

            End If

        End If

        Exit Sub

TraiteFichierEchangeGPAOTRS_Error:

        ' The handler ends the pass. Files after the failing one wait for the next call, and a
        ' file that was not yet moved is read again then.
        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.TraiteFichierEchangeGPAOTRS - Erreur suivante : " & Err.Description)

        ' Closes the reader in case the error came while a file was open, so its handle is
        ' released.
        If FicTemp IsNot Nothing Then FicTemp.Close()
        Formulaire_SuiviTRS.Minuterie.Enabled = True
        ObservateurFichierEchangeGPAO.EnableRaisingEvents = True

    End Sub

    ''' <summary>
    ''' Returns True only when Chemin resolves to a path strictly inside Dossier, after both are
    ''' made absolute and compared ignoring case. With Dossier "D:\Ech", "D:\Ech\M1\a.txt" gives
    ''' True, "D:\Ech\..\a.txt" resolves to "D:\a.txt" and gives False, and "D:\Ech" itself gives
    ''' False. Any path that GetFullPath rejects gives False through the Catch.
    ''' </summary>
    Private Function CheminDansDossier(ByVal Dossier As String, ByVal Chemin As String) As Boolean
        Try
            ' Relative paths are resolved against the process's current directory, so both
            ' arguments are compared as absolute paths.
            Dim Base As String = Path.GetFullPath(Dossier)
            ' The separator keeps a sibling with a longer name from matching: without it, "D:\Ech"
            ' would also accept "D:\Echange\a.txt".
            If Not Base.EndsWith(Path.DirectorySeparatorChar.ToString()) Then Base &= Path.DirectorySeparatorChar
            Return Path.GetFullPath(Chemin).StartsWith(Base, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

End Module
