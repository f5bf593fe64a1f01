Option Strict Off
Option Explicit On

Imports GESTION_TRS_VELDANIA_2016.Module_Commun
Imports GESTION_TRS_VELDANIA_2016.Module_Aide
Imports GESTION_TRS_VELDANIA_2016.Module_BDDAccessTRS

Partial Module Module_GestionTRS

    'Gestion des codes TRS

    'Code TRS du groupe de code 01

    'Indicateur de changement de lieu de code TRS dans le recap OF precedent

    'Indique si le code TRS doit etre gérer avant et pendant l'arret de la machine

    'Enregistre UDP DansBDD
    Public Sub EnregistreMessageUDPDansBDDAjoutChpObli(ByRef TableTRS As GestionTableAccess, ByVal NoMachine As Short)
        TableTRS.Enr("PeriodeJourT") = Format(TableTRS.Enr("DateHeureCreat"), "yyyy-MM-dd")
        ' The year part is the calendar year of DateHeureCreat, and the week part is
        ' DefiniNoSemaine padded to two digits, for example week 5 gives yyyy-05.
        TableTRS.Enr("PeriodeSemaineT") = Format(TableTRS.Enr("DateHeureCreat"), "yyyy") & "-" & Format(DefiniNoSemaine(TableTRS.Enr("DateHeureCreat")), "00")
        TableTRS.Enr("PeriodeMoisT") = Format(TableTRS.Enr("DateHeureCreat"), "yyyy-MM")

        ' These fields take the current order. They must be written before the block below, which
        ' overwrites NoLancement with the previous order when the code TRS location has changed.
        TableTRS.Enr("NoLancement") = LsMachine(NoMachine).OfOPActu.NoLancementOF
        TableTRS.Enr("NbPieceEnMemeTps") = LsMachine(NoMachine).NbPieceEnMemeTps
        TableTRS.Enr("NbPceDemSpecif") = LsMachine(NoMachine).NbPieceDemarrageSpecif
        TableTRS.Enr("PosRel10") = LsMachine(NoMachine).PosRel10

        'enregi les valeurs définie  et spécif et cycle de la premiere machine
        TableTRS.Enr("NbSecMacDef") = LsMachine(NoMachine).NbSecondeMachineDef
        TableTRS.Enr("NbSecMacSpe") = LsMachine(NoMachine).NbSecondeMachineSpecif

        'Si on gere le code TRS avant arret
        If GererCodeTRSAvtArret Then

            'on detecte le passage en arret
            Select Case UCase(TableTRS.Enr("CodeTRS"))
                Case UCase(CodeTRSArretNormal)
                    'si code TRS = AN (vidage papier), on utilise la valeur anterieur
                    TableTRS.Enr("CodeTRSAvtArret") = LsMachine(NoMachine).CodeTRSAvtArNor
                Case UCase(CodeTRSTravail)
                    'si code TRS = PROD, on ne met rien dans CodeTRSAvtArNor
                    LsMachine(NoMachine).CodeTRSAvtArNor = ""
                Case Else
                    'sion cela indique un arret machine (reglage,arret,autre TRS)
                    'on enregistre le code TRS avant arret dans la variable globale
                    LsMachine(NoMachine).CodeTRSAvtArNor = TableTRS.Enr("CodeTRS")
            End Select

        End If

        'Si l'option "ConsidereChgtLieTRSFinOF" est cochee, on verifie si c'est un changement qui doit etre considere comme une fin d'OF
        'Si à ce moment on recoit un lieu de code TRS PROD , on enregistre dans le récap OF précédent.
        If PubChgtCTrsLieOFRepOfPrec Then
            'si un type d'OF a été mémorisé lors du changement de lieu du code TRS
            If Not String.IsNullOrEmpty(LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs) Then
                'on detecte un changement de lieu de code TRS vers un code PROD
                Select Case UCase(TableTRS.Enr("CodeTRS"))
                    ' The machine's current order and recap counter are replaced by the values
                    ' saved when the location changed. Because of this, the counts of this PROD
                    ' event go to the previous order.
                    Case CodeTRSTravail
                        'On a reçu la première pièce dans cette machine
                        'Le PA actu devient le PA précédent
                        LsMachine(NoMachine).OfOPActu.CodeTypeOF = LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs
                        LsMachine(NoMachine).OfOPActu.NoOF = LsMachine(NoMachine).NoOFAvtChgtLieCTrs
                        LsMachine(NoMachine).OfOPActu.NoLancementOF = LsMachine(NoMachine).NoLancAvtChgtLieCTrs
                        LsMachine(NoMachine).OfOPActu.NoOP = LsMachine(NoMachine).NoOPAvtChgtLieCTrs

                        'Le cpt dynamique du recap est sauvegardé lors du changement de lieu du code TRS
                        'Ceci permettra de modifier les infos du PA précédent et non du PA actuel
                        LsMachine(NoMachine).CptDynTbOFRecap = LsMachine(NoMachine).CptDynRecChgtLieCTrs

                        'récup des infos de la pièce precédente
                        'code type OF
                        TableTRS.Enr("CodeTypeOF") = LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs
                        'NO OF
                        TableTRS.Enr("NoOF") = LsMachine(NoMachine).NoOFAvtChgtLieCTrs
                        'No Lancement
                        TableTRS.Enr("NoLancement") = LsMachine(NoMachine).NoLancAvtChgtLieCTrs
                        'N° operation
                        TableTRS.Enr("NoOP") = TestVideL(LsMachine(NoMachine).NoOPAvtChgtLieCTrs)

                        'On réinitialise les variables liées aux changement de lieu du code TRS
                        NoOFLieTRSRAZ(NoMachine)
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the code list and the daily recap for DateDeb to DateFin, both days included.
    ''' Returns False after showing a message when a table cannot be opened.
    ''' </summary>
    Public Function EnregistreMessageUDPDansBDDCreatEnrTablePointageRecap(ByRef ConnexionBDD As OleDb.OleDbConnection, ByVal DateDeb As Date, ByVal DateFin As Date) As Boolean

        Dim TabColHS(30) As String
        Dim IndiceColHS As Byte
        Dim TotalTpsTRSRec01 As Single

        ' The handler is only set when interception is on. Otherwise errors are raised to the
        ' caller.
        If PubComInterceptionErrON Then On Error GoTo ErrorHandler

        'ajoute les codes TRS principaux au début du tableau TabColHS
        'IndiceColHS est l'indice du dernier code TRS en cours du tableau TabColHS
        IndiceColHS += 1
        TabColHS(IndiceColHS) = CodeTRSArretNormal
        IndiceColHS += 1
        TabColHS(IndiceColHS) = CodeTRSTravail
        IndiceColHS += 1
        TabColHS(IndiceColHS) = CodeTRSArret
        IndiceColHS += 1
        TabColHS(IndiceColHS) = CodeTRSReglage


        'Ajoute les codes TRS de la table Table_PointageTRSCodeTRS
        '-------------------------------------------------------
        Dim TableTRSCodeTRS As GestionTableAccess

        TableTRSCodeTRS = New GestionTableAccess
        TableTRSCodeTRS.NomTable = "Table_PointageTRSCodeTRS"

        With TableTRSCodeTRS
            .Table = Nothing
            .Adaptateur = Nothing
            .DataSetRetour = Nothing
        End With

        If OuvertureTableOuRequeteAccess2016(ConnexionBDD, TableTRSCodeTRS, "") = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TableTRSCodeTRS.NomTable, MsgBoxStyle.Critical, "ERREUR")
            Return False
        End If

        'rempli la collection avec tous les codeTRS
        TableTRSCodeTRS.Enr = TableTRSCodeTRS.Table.Rows(0)

        'Ajoute 25 code TRS
        Dim NomColonneNouv As String
        ' A non-empty column CodeTRSnn goes to slot nn + 4; the slot of an empty column stays empty.
        For IndiceColCodeTRS As Integer = 1 To 25

            'renseigne le nom de la colonne nouvelle
            NomColonneNouv = "CodeTRS" & Format(IndiceColCodeTRS, "00")

            'si la valeur du code TRS de la colonne n'est pas vide
            If Not String.IsNullOrEmpty(TestVide2(TableTRSCodeTRS.Enr(NomColonneNouv))) Then
                'l'indice du tableau des code TRS suit le numéro de la colonne
                IndiceColHS = IndiceColCodeTRS + 4
                'rajoute le code TRS à la fin du tableau temporaire
                TabColHS(IndiceColHS) = TableTRSCodeTRS.Enr(NomColonneNouv)
            End If

        Next

        'Enregistre tous les code TRS de l'OP dans Table_PointageTRSCodeTRS
        'reparcours tous les enregistrement de la table Table_PointageTRS en supprimant les doublons et en les mettant ds la table Table_PointageTRSCodeTRS
        '---------
        Dim CptRet As Integer
        Dim TestCodeTRSNouv As Boolean
        Dim CodeTRSNouvTrouveON As Boolean
        Dim TablePointageTRS As GestionTableAccess
        TablePointageTRS = New GestionTableAccess

        TablePointageTRS.NomTable = "Table_PointageTRS"
        With TablePointageTRS
            .Table = Nothing
            .Adaptateur = Nothing
            .DataSetRetour = Nothing
        End With

        ' Access reads # dates as month/day/year, so the month comes first. Adding 1 to DateFin
        ' includes the whole of that last day. GROUP BY returns each code only once.
        Dim RequeteTexte As String = "SELECT Table_PointageTRS.CodeTRS " _
         & "FROM Table_PointageTRS " _
         & "WHERE(((Table_PointageTRS.DateHeureDebut) >= #" & Format(DateDeb, "MM/dd/yyyy") & "#) And ((Table_PointageTRS.DateHeureDebut) < (#" & Format(DateFin, "MM/dd/yyyy") & "#) + 1)) GROUP BY Table_PointageTRS.CodeTRS;"

        If OuvertureTableOuRequeteAccess2016(ConnexionBDD, TablePointageTRS, RequeteTexte) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TablePointageTRS.NomTable, MsgBoxStyle.Critical, "ERREUR")
            Return False
        End If

        If TablePointageTRS.Table.Rows.Count > 0 Then
            For IndiceCodeTRSLu = 0 To TablePointageTRS.Table.Rows.Count - 1
                TablePointageTRS.Enr = TablePointageTRS.Table.Rows(IndiceCodeTRSLu)

                'teste si le code TRS existe deja dans le tableau temporaire
                CptRet = IndiceColHS + 1
                TestCodeTRSNouv = True
                For IndiceColTabCodeTRS = 1 To IndiceColHS
                    'si la valeur du code TRS de la colonne est vide
                    If String.IsNullOrEmpty(TabColHS(IndiceColTabCodeTRS)) Then
                        'si la colonne est vide , stocke le premier numero de colonne vide rencontré
                        If IndiceColTabCodeTRS < CptRet Then CptRet = IndiceColTabCodeTRS
                    Else
                        'si le code TRS lu existe deja dans le tableau
                        If UCase(TablePointageTRS.Enr("CodeTrs")) = UCase(TabColHS(IndiceColTabCodeTRS)) Then
                            'si le code TRS du tableau temporaire existe egal au code TRS lu on ne le réenregistre pas
                            TestCodeTRSNouv = False
                            Exit For
                        End If
                    End If
                Next IndiceColTabCodeTRS

                'rajoute le code TRS ds le tableau temporaire s'il n'existe pas egal et qu'il reste encore de la place dans le tableau pour le mettre
                If TestCodeTRSNouv Then
                    CodeTRSNouvTrouveON = True
                    ' Slot numbers and column numbers are tied: slot n is stored as column
                    ' CodeTRS(n-4), so slot 5 is CodeTRS01 and slot 29 is CodeTRS25. The limit of
                    ' 30 keeps a new code within those 25 columns. A code that finds no free slot
                    ' is not added to the list.
                    If CptRet < 30 Then
                        'le premier numero incremental de colonne trouvé dans le tableau est plus petit que 30
                        'on a donc emplacement libre pr rajouter le code TRS dans le tableau temporaire
                        TabColHS(CptRet) = UCase(TablePointageTRS.Enr("CodeTrs"))
                        'rajoute le code TRS dans la table des codes TRS
                        NomColonneNouv = "CodeTRS" & Format(CptRet - 4, "00")
                        TableTRSCodeTRS.Enr(NomColonneNouv) = UCase(TablePointageTRS.Enr("CodeTrs"))
                        If CptRet > IndiceColHS Then IndiceColHS = CptRet
                    End If
                End If
            Next
        End If

        ' The code row is written back only if at least one new code was added.
        If CodeTRSNouvTrouveON Then BDDAccessModifieEnregistrement(TableTRSCodeTRS, False)

        'ferme la table
        TableTRSCodeTRS.Table.Dispose()


        'Enregistre Table_PointageTRSRecap
        '----------------------------------------

        TableTRSCodeTRS.NomTable = "Table_PointageTRSRecap"
        With TableTRSCodeTRS
            .Table = Nothing
            .Adaptateur = Nothing
            .DataSetRetour = Nothing
        End With

        'Recherche les enregistrement de la période en cours
        RequeteTexte = "SELECT Table_PointageTRSRecap.* FROM Table_PointageTRSRecap WHERE (((Table_PointageTRSRecap.DateJour)>=#" & Format(DateDeb, "MM/dd/yyyy") & "#) AND ((Table_PointageTRSRecap.DateJour)<(#" & Format(DateFin, "MM/dd/yyyy") & "#)+1));"

        If OuvertureTableOuRequeteAccess2016(ConnexionBDD, TableTRSCodeTRS, RequeteTexte) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TableTRSCodeTRS.NomTable, MsgBoxStyle.Critical, "ERREUR")
            Return False
        End If


        ' The existing recap rows of the period are deleted so that a rebuild does not create
        ' duplicates. The table is then reopened so NewRow further down still has the recap
        ' table's columns. When no rows exist, the table already opened is used as is.
        If TableTRSCodeTRS.Table.Rows.Count > 0 Then

            'on supprime ces enregistrements
            TableTRSCodeTRS.Table.Dispose()

            RequeteTexte = "DELETE Table_PointageTRSRecap.DateJour FROM Table_PointageTRSRecap WHERE (((Table_PointageTRSRecap.DateJour)>=#" & Format(DateDeb, "MM/dd/yyyy") & "# And (Table_PointageTRSRecap.DateJour)<(#" & Format(DateFin, "MM/dd/yyyy") & "#)+1));"
            BDDAccessExecuteRequeteAction(RequeteTexte, ConnexionBDD)

            TableTRSCodeTRS.NomTable = "Table_PointageTRSRecap"
            With TableTRSCodeTRS
                .Table = Nothing
                .Adaptateur = Nothing
                .DataSetRetour = Nothing
            End With

            RequeteTexte = "SELECT Table_PointageTRSRecap.* FROM Table_PointageTRSRecap WHERE (((Table_PointageTRSRecap.DateJour)>=#" & Format(DateDeb, "MM/dd/yyyy") & "#) AND ((Table_PointageTRSRecap.DateJour)<(#" & Format(DateFin, "MM/dd/yyyy") & "#)+1));"
            If OuvertureTableOuRequeteAccess2016(ConnexionBDD, TableTRSCodeTRS, RequeteTexte) = False Then
                BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TableTRSCodeTRS.NomTable, MsgBoxStyle.Critical, "ERREUR")
                Return False
            End If

        End If

        'remplit la table Table_PointageTRSRecap
        'ne peut pas faire avec la requete pivot car on a pas le PeriodeSemaineT et le PeriodeMoisT
        TablePointageTRS.NomTable = "Table_PointageTRS"
        With TablePointageTRS
            .Table = Nothing
            .Adaptateur = Nothing
            .DataSetRetour = Nothing
        End With

        ' The pivot gives one row per day and machine with one column per code TRS. Access date
        ' differences are in days, so multiplying by 24 gives hours, for example 0.25 day becomes
        ' 6 h. Int() removes the time so that all events starting on the same day are grouped
        ' together.
        RequeteTexte = "TRANSFORM Sum(IIf(IsNull([DateHeureFin]),(Now()-[DateHeureDebut])*24,[TpsEnHeureT])) AS TpsCal " _
        & "SELECT Table_PointageTRS.PeriodeJourT, Int([DateHeureDebut]) AS DateDeb, Table_PointageTRS.CodeMachine, Sum([TpsCal]) AS TotalDeTpsEnHeureT " _
        & "FROM Table_PointageTRS " _
        & "WHERE(((Table_PointageTRS.DateHeureDebut) >= #" & Format(DateDeb, "MM/dd/yyyy") & "# And (Table_PointageTRS.DateHeureDebut) < (#" & Format(DateFin, "MM/dd/yyyy") & "#) + 1) AND ((Table_PointageTRS.TpsEnHeureT)>0) AND ((Table_PointageTRS.DateHeureFin)>=[DateHeureFin])) GROUP BY Table_PointageTRS.PeriodeJourT, Int([DateHeureDebut]), Table_PointageTRS.CodeMachine PIVOT Table_PointageTRS.CodeTRS;"

        If OuvertureTableOuRequeteAccess(TablePointageTRS.NomTable, ConnexionBDD, TablePointageTRS.Table, TablePointageTRS.Adaptateur, TablePointageTRS.DataSetRetour, RequeteTexte) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TablePointageTRS.NomTable, MsgBoxStyle.Critical, "ERREUR")
            Return False
        End If

        'parcours tous les enregistrement de la table Table_PointageTRS en sommant les tps TRS pour chaque jour
        'lit chaque enregistrement différent de chaque code TRS  (PROD , TRAV , AutreTRS , etc)
        For IndiceCodeTRSLu = 0 To TablePointageTRS.Table.Rows.Count - 1

            TablePointageTRS.Enr = TablePointageTRS.Table.Rows(IndiceCodeTRSLu)

            'prepare l'enregistrement
            TableTRSCodeTRS.Enr = TableTRSCodeTRS.Table.NewRow

            'enregistre le champs commun à tous les codes TRS
            TableTRSCodeTRS.Enr("CodeMachine") = TablePointageTRS.Enr("CodeMachine")
            TableTRSCodeTRS.Enr("DateJour") = TablePointageTRS.Enr("DateDeb")
            TableTRSCodeTRS.Enr("PeriodeJourT") = Format(TablePointageTRS.Enr("DateDeb"), "yyyy-MM-dd")
            TableTRSCodeTRS.Enr("PeriodeSemaineT") = Format(TablePointageTRS.Enr("DateDeb"), "yyyy") & "-" & Format(DefiniNoSemaine(TablePointageTRS.Enr("DateDeb")), "00")
            TableTRSCodeTRS.Enr("PeriodeMoisT") = Format(TablePointageTRS.Enr("DateDeb"), "yyyy-MM")

            ' TpsJour is the total over every code of the day. It also counts codes that have no
            ' slot in TabColHS and therefore have no per-code field.
            TableTRSCodeTRS.Enr("TpsJour") = TestVide1(TablePointageTRS.Enr("TotalDeTpsEnHeureT"))

            'enregistre séparément les temps de chaque code TRS
            'na pas repris le code Proto , car il ne sert pas et pourrait poser des problème dans le logiciel UPI lors de lecture de valeurs vides ou nulles ou 0
            '-----------------------------------------------
            Dim CodeTRSTrouve As Boolean
            Dim IndiceCodeTRS As Byte
            Dim NomDuChampTempsTRS As String
            ' This total is reset for each day and machine because it adds up several code columns
            ' of one row.
            TotalTpsTRSRec01 = 0
            'lit et stocke chaque code TRS de chaque jour
            For IndiceColTRS = 0 To TablePointageTRS.Table.Columns.Count - 1

                'test si la colonne lue existe dans les noms de code TRS enregistrés
                CodeTRSTrouve = False
                For IndiceCodeTRS = 1 To IndiceColHS
                    If UCase(TabColHS(IndiceCodeTRS)) = UCase(TablePointageTRS.Table.Columns(IndiceColTRS).ColumnName) Then
                        CodeTRSTrouve = True
                        Exit For
                    End If
                Next

                'Si la colonne lue est un nom de code TRS, stocke le temps dans l'enregistrement
                If CodeTRSTrouve Then

                    'renseigne le nom du champs temps
                    Select Case IndiceCodeTRS
                        ' The slot index picks the recap field, so slots 1 to 4 must keep the
                        ' order set at the top of this function. Slots 5 to 29 map to TpsTRS01 to
                        ' TpsTRS25, for example slot 7 goes to TpsTRS03, the same numbering as the
                        ' CodeTRSnn columns.
                        Case 1
                            NomDuChampTempsTRS = "TpsTRSArretNormal"
                        Case 2
                            NomDuChampTempsTRS = "TpsTRSTravail"
                        Case 3
                            NomDuChampTempsTRS = "TpsTRSArret"
                        Case 4
                            NomDuChampTempsTRS = "TpsTRSReglage"
                        Case 5 To 29
                            NomDuChampTempsTRS = "TpsTRS" & Format(IndiceCodeTRS - 4, "00")
                        Case Else
                            NomDuChampTempsTRS = "TpsTRSAutre"
                    End Select

                    'regarde si les code TRS lue appartien à la liste de code TRS du premier regroupement des code TRS
                    If PubNbCodeTRSRec01 > 0 Then
                        ' PubLsCodeTRSRec01 is read from index 1 to PubNbCodeTRSRec01. A code
                        ' listed twice in the group is added twice.
                        For IndCodeTRSRegRec As Integer = 1 To PubNbCodeTRSRec01
                            If UCase(TabColHS(IndiceCodeTRS)) = UCase(PubLsCodeTRSRec01(IndCodeTRSRegRec)) Then
                                TotalTpsTRSRec01 += TestVide1(TablePointageTRS.Enr(IndiceColTRS))
                            End If
                        Next IndCodeTRSRegRec
                    End If

                    'TablePointageTRS.Enr(IndiceColTRS) est le temps du code TRS du jour
                    TableTRSCodeTRS.Enr(NomDuChampTempsTRS) = TestVide1(TablePointageTRS.Enr(IndiceColTRS))

                End If

            Next
            ' For example, if the group holds A and B with A = 1.5 h and B = 0.5 h for the day,
            ' the value is 2.0.
            TableTRSCodeTRS.Enr("TpsTRSRec01") = TotalTpsTRSRec01

            ' This log is written only when error interception is off.
            If PubComInterceptionErrON = False Then EnregistreLesLogPrg("SUIVIENR", "Ecrit la ligne Mac " & TablePointageTRS.Enr("CodeMachine") & " - Jour " & TablePointageTRS.Enr("DateDeb"))

            BDDAccessAjouteEnregistrement(TableTRSCodeTRS, False)

        Next

        'ferme la table
        TablePointageTRS.Table.Dispose()
        TableTRSCodeTRS.Table.Dispose()

        Return True

ErrorHandler:
        ' This path returns False, like the paths where a table cannot be opened.
        EnregistreMessageUDPDansBDDCreatEnrTablePointageRecap = False

        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.EnregistreMessageUDPDansBDDCreatEnrTablePointageRecap - Erreur suivante " & Err.Description)
        Exit Function

    End Function


    ''' <summary>
    ''' Adds the counts and times of a finished record to the current order's totals. This is done
    ''' only when that order has a launch number above 0.
    ''' </summary>
    Public Sub EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine As Integer, ByRef TabTRSEnr As DataRow)
        Dim CodeErr As String

        If PubComInterceptionErrON Then On Error GoTo ErrorHandler

        'modifie l'enregistrement en cours lorsqu'il se termine en mettant
        'à jour tous les compteurs Machine et OF

        'Ajoute la partie des OF terminé
        '-------------------------------------
        Dim NbPieceEnMemeTpsMachine As Decimal
        Dim QteConf As Decimal
        Dim QteNonConf As Decimal
        Dim QteRegl As Decimal

        ' CodeErr records the step reached so the error log can show it.
        CodeErr = "If LsMachine(NoMachine).OfOPActu.NoLancementOF > 0 "
        If LsMachine(NoMachine).OfOPActu.NoLancementOF > 0 Then

            'modifie les champs si l'OF en cours existe
            '------------------------------------------------------

            'Selon l'oF actuel en cours donne la valeur de NbPieceEnMemeTpsMachine
            If TestVideL(LsMachine(NoMachine).NbPieceEnMemeTps) = 0 Then NbPieceEnMemeTpsMachine = 1 Else NbPieceEnMemeTpsMachine = LsMachine(NoMachine).NbPieceEnMemeTps

            'NbPceConf
            '---------------

            QteConf = TestVideL(TabTRSEnr("NbPceConf"))
            ' Quantities are per cycle, so 10 good cycles with 4 pieces at a time add 40.
            LsMachine(NoMachine).NbPceConfCum += QteConf * NbPieceEnMemeTpsMachine

            'NbPceNonConf
            '---------------
            QteNonConf = TestVideL(TabTRSEnr("NbPceNonConf"))
            LsMachine(NoMachine).NbPceNonConfCum += QteNonConf * NbPieceEnMemeTpsMachine

            'NbPceRegl
            '---------------
            QteRegl = TestVideL(TabTRSEnr("NbPceRegl"))
            LsMachine(NoMachine).NbPceReglCum += QteRegl * NbPieceEnMemeTpsMachine

            'TpsEnHSur0F
            '---------------
            LsMachine(NoMachine).TpsTotEnHSurOF += TestVide1(TabTRSEnr("TpsEnHeureT"))

            CodeErr = "Select Case UCase(TabTRSEnr!CodeTRS)"
            Select Case UCase(TabTRSEnr!CodeTRS)
                Case UCase(CodeTRSTravail)
                    LsMachine(NoMachine).TpsDPRODEnHSurOF += TestVide1(TabTRSEnr("TpsEnHeureT"))
                ' The ARRET total takes CodeTRSArretNormal. CodeTRSArret and other codes go to
                ' Case Else.
                Case UCase(CodeTRSArretNormal)
                    LsMachine(NoMachine).TpsARRETEnHSurOF += TestVide1(TabTRSEnr("TpsEnHeureT"))
                Case UCase(CodeTRSReglage)
                    LsMachine(NoMachine).TpsREGLEnHSurOF += TestVide1(TabTRSEnr("TpsEnHeureT"))
                Case Else

                    'ajoute si c'est egalement un code TRS du premier regroupement de code TRS
                    If PubNbCodeTRSRec01 > 0 Then
                        For i As Integer = 1 To PubNbCodeTRSRec01
                            If UCase(PubLsCodeTRSRec01(i)) = UCase(TabTRSEnr!CodeTRS) Then
                                LsMachine(NoMachine).TpsReg01EnHSurOF += TestVide1(TabTRSEnr("TpsEnHeureT"))
                            End If
                        Next
                    End If

            End Select

        End If

        Exit Sub

ErrorHandler:
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le Module EnregistreMessageUDPDansBDDMAJDonneRoutine20 - Phase " & CodeErr & " : " & Err.Description)

    End Sub

    '****************************************************************
    'Ouvre une seule fois la table Table_PointageTRSCodeMachine et la ferme à la fermeture de l'application
    '------------------------------------------------------------
    Private Sub EnregistreMessageUDPDansBDDMiseAjourDonneeMacOld(ByRef ConnexionBDD As OleDb.OleDbConnection, ByVal NoMachine As Short, ByVal DemarrageApplicationON As Boolean)

        ' Static keeps the table and the flag between calls. InitTableOnOff tells whether the
        ' table is open.
        Static TableMachine As GestionTableAccess
        Static InitTableOnOff As Boolean

        'gere le cas ou fermeture d'application puis pas de ligne de pointage suivant --> ferme la table temporaire
        If NoMachine = 0 AndAlso DemarrageApplicationON = False Then
            If TableMachine.Table IsNot Nothing Then TableMachine.Table.Dispose()
            TableMachine = Nothing
            InitTableOnOff = False
            Exit Sub
        End If

        If InitTableOnOff = False Then

            TableMachine = New GestionTableAccess
            TableMachine.NomTable = "Table_PointageTRSCodeMachine"

            If OuvertureTableOuRequeteAccess2016(ConnexionBDD, TableMachine, "") = False Then
                MsgBox("Impossible d'ouvrir la table " & TableMachine.NomTable, MsgBoxStyle.Critical, "ERREUR")
            End If

            ' The flag is set even when opening failed, so later calls do not try again until a
            ' close call clears it.
            InitTableOnOff = True

        End If

    End Sub

    ''' <summary>
    ''' Keeps the order left when a TRS code linked to another order takes over the machine, in LsMachine and in the
    ''' registry key ParamTRS\CodeMachine\NoOFAvtNoOFLieCTrs that OuvreLesTableTRS reads back.
    ''' </summary>
    Public Sub NoOFLieTRSEnregistreNoOFAvant(ByVal NoMachine As Integer, ByVal CodeTypeOF As String, ByVal NoOF As Integer, ByVal NoLancement As Integer, ByVal NoOP As Integer)
        LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs = CodeTypeOF
        LsMachine(NoMachine).NoOFAvtChgtLieCTrs = NoOF
        LsMachine(NoMachine).NoLancAvtChgtLieCTrs = NoLancement
        LsMachine(NoMachine).NoOPAvtChgtLieCTrs = NoOP
        LsMachine(NoMachine).CptDynRecChgtLieCTrs = LsMachine(NoMachine).CptDynTbOFRecap
        NoOFLieTRSEcritRegistre(NoMachine)
    End Sub

    ''' <summary>
    ''' Clears the order kept by NoOFLieTRSEnregistreNoOFAvant.
    ''' </summary>
    Public Sub NoOFLieTRSRAZ(ByVal NoMachine As Integer)
        LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs = ""
        LsMachine(NoMachine).NoOFAvtChgtLieCTrs = 0
        LsMachine(NoMachine).NoLancAvtChgtLieCTrs = 0
        LsMachine(NoMachine).NoOPAvtChgtLieCTrs = 0
        LsMachine(NoMachine).CptDynRecChgtLieCTrs = -1
        NoOFLieTRSEcritRegistre(NoMachine)
    End Sub

    Private Sub NoOFLieTRSEcritRegistre(ByVal NoMachine As Integer)
        Dim Clef As String = PubNomClefParamTRS & "\" & LsMachine(NoMachine).CodeMachine & "\NoOFAvtNoOFLieCTrs"
        My.Computer.Registry.SetValue(Clef, "CodeTypeOF", LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs)
        My.Computer.Registry.SetValue(Clef, "NoOF", CStr(LsMachine(NoMachine).NoOFAvtChgtLieCTrs))
        My.Computer.Registry.SetValue(Clef, "NoLancement", CStr(LsMachine(NoMachine).NoLancAvtChgtLieCTrs))
        My.Computer.Registry.SetValue(Clef, "NoOP", CStr(LsMachine(NoMachine).NoOPAvtChgtLieCTrs))
        My.Computer.Registry.SetValue(Clef, "CptDynTbOFRecap", CStr(LsMachine(NoMachine).CptDynRecChgtLieCTrs))
    End Sub

End Module
