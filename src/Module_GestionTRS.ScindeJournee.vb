' Splits open machine time records at a boundary: each chosen row gets an end time and a duration
' in hours, is passed to the order totals and saved, and a new open row then carries on its
' machine counter, order, operation, part counts and state code. The multi-row function first
' closes rows and copies their values into a PointageTRS array, and adds the continuations in a
' second loop only after the scan of existing rows is over. The single-machine routine does the
' same for the one row that the machine's CptPointDynamique points to, when that row started
' before today. Both use shared state: CptPointageMax for new CompteurInfo values,
' PubCptPointDynamiqueMax and the LsMachine entries, and PubNoJourPlanEnJour for today's planning
' slot, and both end by calling BDDAccessRafraichirLesIndex after adding rows.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module Module_GestionTRS


    ''' <summary>
    ''' This closes open time records at a day boundary (HeureScinde = 0) or an hour boundary (1
    ''' to 24). Each closed record is then continued by a new row with the same machine state, and
    ''' True is returned only on full success.
    ''' </summary>
    Function EnregistreMessageUDPDansBDDScindeJournee(ByRef TableTRS As GestionTableAccess, ByRef ConnexionBDD As OleDb.OleDbConnection, Optional ByVal HeureScinde As Byte = 0) As Boolean

        Dim LsTpsPointage() As PointageTRS
        Dim IpTableTRS As Integer, NbEnr As Short, PrendreLigneOn As Boolean
        Dim DateHeureDuPointage As Date
        Dim CodeDim As String

        ' Errors are trapped only when PubComInterceptionErrON is set. Otherwise a runtime error
        ' goes up to the caller instead of reaching GestionErreur.
        If PubComInterceptionErrON Then
            On Error GoTo GestionErreur
        End If

        PubNoJourPlanEnJour = 0
        ' NbEnr is incremented before each use, so slot 0 stays unused and slots 1 to Rows.Count
        ' hold the kept rows. The extra 10 slots are never reached.
        ReDim LsTpsPointage(TableTRS.Table.Rows.Count + 10)
        ' NbEnr is a Short, so it counts at most 32767 kept rows.
        NbEnr = 0
        For IpTableTRS = 0 To TableTRS.Table.Rows.Count - 1
            ' CodeDim holds the current phase label. GestionErreur writes it into the log, so it
            ' is updated before each step that may fail.
            CodeDim = "For IpTableTRS = 0 To TableTRS.Table.Rows.Count - 1"
            TableTRS.Enr = TableTRS.Table.Rows(IpTableTRS)

            If HeureScinde = 0 Then
                'On vérifie que le pointage a bien eu lieu AVANT aujourd'hui
                DateHeureDuPointage = TableTRS.Enr!DateHeureDebut.Date
                ' With HeureScinde = 0, rows started today already belong to the new day and
                ' are skipped. With any other value, every row is split whatever its date.
                If DateHeureDuPointage.Date = Now.Date Then
                    PrendreLigneOn = False
                Else
                    PrendreLigneOn = True
                End If
            Else
                PrendreLigneOn = True
            End If
            If PrendreLigneOn = True Then
                CodeDim = "If PrendreLigneOn = True Then"
                NbEnr = NbEnr + 1
                ' The row's values are copied here before its end fields are overwritten below.
                ' The second loop builds each continuation from this copy alone.
                LsTpsPointage(NbEnr).CompteurInfo = TableTRS.Enr!CompteurInfo
                LsTpsPointage(NbEnr).CodeOperation = TableTRS.Enr!CodeOperation
                LsTpsPointage(NbEnr).CodeMachine = TableTRS.Enr!CodeMachine
                ' The closed row's current machine counter is stored as the end counter, and the
                ' continuation starts from it.
                LsTpsPointage(NbEnr).CompteurMachineFin = TableTRS.Enr!CompteurMachine
                LsTpsPointage(NbEnr).CodeTRS = TableTRS.Enr!CodeTRS
                LsTpsPointage(NbEnr).CodeTRSClient = TableTRS.Enr!CodeTRSclient
                LsTpsPointage(NbEnr).TravailEnCourON = TableTRS.Enr!TravailEnCourON
                LsTpsPointage(NbEnr).TravailNRPrisEnCompte = TableTRS.Enr!TravailNRPrisEnCompte

                If TestVideL(TableTRS.Enr!NoOF) <> 0 Then
                    LsTpsPointage(NbEnr).CodeTypeOF = TableTRS.Enr!CodeTypeOF
                    LsTpsPointage(NbEnr).NoOF = TestVideL(TableTRS.Enr!NoOF)
                    If TestVideL(TableTRS.Enr!NoOP) <> 0 Then
                        LsTpsPointage(NbEnr).NoOP = TestVideL(TableTRS.Enr!NoOP)
                    Else
                        LsTpsPointage(NbEnr).NoOP = 0
                    End If
                End If

                LsTpsPointage(NbEnr).CptPceConfFin = TestVideL(TableTRS.Enr!CptPceConfFin)
                LsTpsPointage(NbEnr).CptPceNonConfFin = TestVideL(TableTRS.Enr!CptPceNonConfFin)
                ' A TypePointageEnCour of 1 is carried as ReglageEnCour. The continuation row then
                ' sets it again, as does LsMachine.
                If TestVideL(TableTRS.Enr!TypePointageEnCour) = 1 Then
                    LsTpsPointage(NbEnr).ReglageEnCour = True
                End If

                If HeureScinde = 0 Then
                    TableTRS.Enr!DateHeureFin = CDate(TableTRS.Enr!DateHeureDebut.Date + " " & CDate("23:59:59"))
                    ' If the start lies after 23:59:59 of its own day, for example with a
                    ' fractional second, the end is moved back up to the start. TpsEnHeureT is
                    ' then zero, not negative.
                    If TableTRS.Enr!DateHeureFin < TableTRS.Enr!DateHeureDebut Then
                        TableTRS.Enr!DateHeureFin = TableTRS.Enr!DateHeureDebut
                    End If
                Else
                    ' HeureScinde must be 1 to 24 here. The row closes at one second before
                    ' that hour on its own start day. For example, 6 gives 05:59:59, and 25 would
                    ' build an hour CDate cannot read.
                    TableTRS.Enr!DateHeureFin = CDate(TableTRS.Enr!DateHeureDebut.Date + " " & CDate(Format(CInt(HeureScinde) - 1, "00") & ":59:59"))
                End If
                LsTpsPointage(NbEnr).NbSecondeMachineSpecif = TestVideL(TableTRS.Enr!NbSecMacSpe)
                LsTpsPointage(NbEnr).NbSecondeMachineDef = TestVideL(TableTRS.Enr!NbSecMacDef)
                LsTpsPointage(NbEnr).NbPieceDemarrageSpecif = TestVideL(TableTRS.Enr!NbPceDemSpecif)
                LsTpsPointage(NbEnr).NbPieceEnMemeTps = TableTRS.Enr!NbPieceEnMemeTps

                LsTpsPointage(NbEnr).NoLancement = TestVideL(TableTRS.Enr!NoLancement)

                ' The value from RenvoiNbSeconde is divided by 3600. From 08:00:00 to 23:59:59
                ' that is 57599 / 3600, about 16.0 hours.
                TableTRS.Enr!TpsEnHeureT = RenvoiNbSeconde(TableTRS.Enr!DateHeureDebut, TableTRS.Enr!DateHeureFin) / 3600

                ' The "ScJr" tag marks rows closed by this split. Continuations get the same tag
                ' in CodeAjout, and the single-machine routine uses "ClSc" instead.
                TableTRS.Enr!CodeMAJ = "ScJr"

                Dim NoMachine As Short
                NoMachine = VerifieLsMachine(LsTpsPointage(NbEnr).CodeMachine, 3, 0, "", 0, 0, 0, 0)
                ' 10.1.0.8 : Deplacement de la ligne au dessus en dehors du test "PubComInterceptionErrON" car le numéro de ligne est erroné si une erreur précédente non interceptée a eu lieu
                CodeDim = "EnregistreMessageUDPDansBDDMAJDonneRoutine20"
                ' It reads TpsEnHeureT, set above, and adds the row to the order totals.
                EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, TableTRS.Enr)

                ' The closed row is written before the order recap update and before any
                ' continuation row exists.
                BDDAccessModifieEnregistrement(TableTRS, False)

                CodeDim = "If MAJTbOFRecapRoutine(NoMachine, 'MajOF', True) = False Then "
                ' A failed recap update is only logged. The loop goes on with the next row, and
                ' the function can still reach its True result.
                If (MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False) Then
                    EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDDScindeJournee - Problème dans la mise à jour du récap Of (MajOF)")
                End If
            End If
        Next IpTableTRS


        ' The day recap is built only for a day split, after every row has been closed. Both its
        ' start and end dates are yesterday's date.
        If HeureScinde = 0 Then
            CodeDim = "EnregistreMessageUDPDansBDDCreatEnrTablePointageRecap"
            EnregistreMessageUDPDansBDDCreatEnrTablePointageRecap(ConnexionBDD, DateAdd(DateInterval.Day, -1, Now.Date), DateAdd(DateInterval.Day, -1, Now.Date))
            'On a passé la date du jour, on doit créer une ligne dans le tablePointageRecap pour le jour (du premier pointage)
        End If

        'On créer les enregistements du lendemain
        For IpTableTRS = 1 To NbEnr
            CodeDim = "IpTableTRS = 1 To NbEnr"
            ' NewRow creates a detached row with the table's schema. It joins the table only
            ' through BDDAccessAjouteEnregistrement at the end of this iteration.
            TableTRS.Enr = TableTRS.Table.NewRow()

            ' CptPointageMax is shared with the single-machine routine. It is incremented before
            ' use, so each new row takes the next CompteurInfo.
            CptPointageMax = CptPointageMax + 1
            TableTRS.Enr!CompteurInfo = CptPointageMax
            Dim NoMachine As Short
            ' The returned NoMachine indexes LsMachine for the rest of this iteration, so this
            ' call must come before any LsMachine access.
            NoMachine = VerifieLsMachine(Dimen(LsTpsPointage(IpTableTRS).CodeMachine, True, False), 4, LsTpsPointage(IpTableTRS).CompteurMachineFin, LsTpsPointage(IpTableTRS).CodeTypeOF, LsTpsPointage(IpTableTRS).NoOF, LsTpsPointage(IpTableTRS).CptPceConfFin, LsTpsPointage(IpTableTRS).CptPceNonConfFin, LsTpsPointage(IpTableTRS).NoOP)
            ' PubNoJourPlanEnJour was reset to 0 at entry, so the search runs for the first
            ' continuation, using that machine's LsDispoMac. It runs again only while no slot
            ' dated today has been found, and the value stays 0 if none matches.
            If PubNoJourPlanEnJour = 0 Then
                For NoDispoMac As Integer = 1 To PubNbDispoMac
                    If LsMachine(NoMachine).LsDispoMac(NoDispoMac).DateJour.Date = Now.Date Then
                        PubNoJourPlanEnJour = NoDispoMac
                        Exit For
                    End If
                Next NoDispoMac
            End If

            PubCptPointDynamiqueMax = PubCptPointDynamiqueMax + 1
            LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
            TableTRS.Enr!CodeOperation = LsTpsPointage(IpTableTRS).CodeOperation
            TableTRS.Enr!CodeMachine = LsTpsPointage(IpTableTRS).CodeMachine
            If HeureScinde = 0 Then
                TableTRS.Enr!DateHeureDebut = Now.Date
            Else
                ' The continuation starts HeureScinde hours after today's midnight. For
                ' example, 6 gives 06:00:00 today, one second after the closed row's end only when
                ' that row started today.
                TableTRS.Enr!DateHeureDebut = DateAdd(DateInterval.Hour, HeureScinde, Now.Date)
            End If
            CodeDim = "LsMachine(NoMachine).DateHeureDebut = TableTRS.Enr!DateHeureDebut"
            LsMachine(NoMachine).DateHeureDebut = TableTRS.Enr!DateHeureDebut

            ' Start and current counters are both set to the closed row's end value. The new row
            ' therefore begins with zero counted progress, as do the part counts set to 0 below.
            TableTRS.Enr!CompteurMachineDebut = LsTpsPointage(IpTableTRS).CompteurMachineFin
            TableTRS.Enr!CompteurMachine = LsTpsPointage(IpTableTRS).CompteurMachineFin
            TableTRS.Enr!CodeTRS = LsTpsPointage(IpTableTRS).CodeTRS
            TableTRS.Enr!CodeTRSClient = LsTpsPointage(IpTableTRS).CodeTRSClient
            TableTRS.Enr!TravailEnCourON = LsTpsPointage(IpTableTRS).TravailEnCourON
            TableTRS.Enr!TravailNRPrisEnCompte = LsTpsPointage(IpTableTRS).TravailNRPrisEnCompte
            ' NoOF is tested as a number, so any nonzero order number copies the order and updates
            ' OfOPActu. With 0, OfOPActu keeps its earlier contents.
            If LsTpsPointage(IpTableTRS).NoOF Then
                TableTRS.Enr!CodeTypeOF = LsTpsPointage(IpTableTRS).CodeTypeOF
                TableTRS.Enr!NoOF = LsTpsPointage(IpTableTRS).NoOF
                TableTRS.Enr!NoOP = LsTpsPointage(IpTableTRS).NoOP
                LsMachine(NoMachine).OfOPActu.CodeTypeOF = LsTpsPointage(IpTableTRS).CodeTypeOF
                LsMachine(NoMachine).OfOPActu.NoOF = LsTpsPointage(IpTableTRS).NoOF
                LsMachine(NoMachine).OfOPActu.NoOP = LsTpsPointage(IpTableTRS).NoOP
            End If
            TableTRS.Enr!CptPceConfDeb = LsTpsPointage(IpTableTRS).CptPceConfFin
            TableTRS.Enr!CptPceConfFin = LsTpsPointage(IpTableTRS).CptPceConfFin
            TableTRS.Enr!NbPceConf = 0
            TableTRS.Enr!CptPceNonConfDeb = LsTpsPointage(IpTableTRS).CptPceNonConfFin
            TableTRS.Enr!CptPceNonConfFin = LsTpsPointage(IpTableTRS).CptPceNonConfFin
            TableTRS.Enr!NbPceNonConf = 0
            TableTRS.Enr!NbPceRegl = 0
            If LsTpsPointage(IpTableTRS).ReglageEnCour = True Then
                TableTRS.Enr!TypePointageEnCour = 1
                LsMachine(NoMachine).ReglageEnCour = True
            End If

            ' The machine's current state follows the carried CodeTRS. Any code other than the
            ' three listed becomes CodeTRSArret.
            Select Case LsTpsPointage(IpTableTRS).CodeTRS
                Case CodeTRSTravail
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail

                Case CodeTRSReglage
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage

                Case CodeTRSArretNormal
                    'Arret Normal 
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArretNormal
                Case Else
                    'Dans tous les autres cas CodeTRS = CodeTRSArret
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
            End Select
            LsMachine(NoMachine).CptPointDynamique = -1

            ' DateHeureCreat records the actual clock time, while DateHeureDebut holds the
            ' boundary time.
            TableTRS.Enr!DateHeureCreat = Now
            TableTRS.Enr!NbSecMacDef = LsTpsPointage(IpTableTRS).NbSecondeMachineDef
            LsMachine(NoMachine).NbSecondeMachineDef = LsTpsPointage(IpTableTRS).NbSecondeMachineDef
            TableTRS.Enr!NbSecMacSpe = LsTpsPointage(IpTableTRS).NbSecondeMachineSpecif
            LsMachine(NoMachine).NbSecondeMachineSpecif = LsTpsPointage(IpTableTRS).NbSecondeMachineSpecif
            TableTRS.Enr!NbPceDemSpecif = LsTpsPointage(IpTableTRS).NbPieceDemarrageSpecif
            LsMachine(NoMachine).NbPieceDemarrageSpecif = LsTpsPointage(IpTableTRS).NbPieceDemarrageSpecif

            ' The continuation is open, so its duration starts at zero until it is closed later.
            TableTRS.Enr!TpsEnHeureT = 0
            TableTRS.Enr!CodeAjout = "ScJr"


            CodeDim = "TableTRS.Enr!CodeAjout ="
            EnregistreMessageUDPDansBDDAjoutChpObli(TableTRS, NoMachine)

            BDDAccessAjouteEnregistrement(TableTRS, False)

        Next IpTableTRS
        ' After all adds, the value returned by the index refresh becomes the new
        ' PubCptPointDynamiqueMax.
        PubCptPointDynamiqueMax = BDDAccessRafraichirLesIndex(TableTRS)

        ' True is set only when the code reaches this point. A trapped error leaves the default
        ' False.
        EnregistreMessageUDPDansBDDScindeJournee = True
        Exit Function

GestionErreur:
        ' The log pairs the error text with the last CodeDim phase, and the function returns
        ' False.
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le Module EnregistreMessageUDPDansBDDScindeJournee - Phase " & CodeDim & " : " & Err.Description)
        Exit Function

    End Function

    ''' <summary>
    ''' For one machine, closes its current row at 23:59:59 of the row's start day when that day is
    ''' before today, then adds a continuation starting at today's midnight. A NoMachine of 0 does
    ''' nothing.
    ''' </summary>
    Sub EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(ByVal NoMachine As Short, ByRef TableTRS As GestionTableAccess)

        Dim TpsPointage As PointageTRS
        Dim DateHeureDuPointage As Date
        ' Static keeps the last date on which a planning slot was found, across calls. Its initial
        ' value is Date's default, which falls before the threshold in the test below, so the
        ' first detection resets PubNoJourPlanEnJour.
        Static DateDerniereDetection As Date

        If NoMachine = 0 Then
            Exit Sub
        End If

        ' CptPointDynamique is used directly as a row index into Table.Rows, so it must point at
        ' this machine's open row.
        TableTRS.Enr = TableTRS.Table.Rows(LsMachine(NoMachine).CptPointDynamique)

        'On test si l'enr est de la veille (ou plus ancien)
        DateHeureDuPointage = TableTRS.Enr!DateHeureDebut

        If DateHeureDuPointage.Date < Now.Date Then
            'Oui, on doit ajouter un nouvel enregistrement
            If DateDerniereDetection <= CDate("02/01/2010") Then
                PubNoJourPlanEnJour = 0
            Else
                ' The slot is reset only on a new calendar day after a detection. If the first
                ' machine finds slot 3 just after midnight, later machines that same day skip the
                ' search and keep 3.
                If Now.Date > DateDerniereDetection.Date Then
                    ' 13.0.54.6 : ajout de la condition pour plusieurs détection par JOUR en cas de non detection à MINUIT
                    PubNoJourPlanEnJour = 0
                End If
            End If
            If PubNoJourPlanEnJour = 0 Then
                For NoDispoMac As Integer = 1 To PubNbDispoMac
                    If LsMachine(NoMachine).LsDispoMac(NoDispoMac).DateJour.Date = Now.Date Then
                        PubNoJourPlanEnJour = NoDispoMac
                        '10.1.0.5 : ajout de cette condition pour afficher l'alerte relant so planning du JOUR présent que si ce sont les jours d'après qui ont cette erreur
                        DateDerniereDetection = Now.Date
                        Exit For
                    End If
                Next NoDispoMac
            End If

            '11.05.0.2 : Refait en modif globale


            TableTRS.Enr = TableTRS.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
            TpsPointage.CompteurInfo = TableTRS.Enr!CompteurInfo
            TpsPointage.CodeOperation = TableTRS.Enr!CodeOperation
            TpsPointage.CodeMachine = TableTRS.Enr!CodeMachine
            TpsPointage.CompteurMachineFin = TableTRS.Enr!CompteurMachine
            TpsPointage.CodeTRS = TableTRS.Enr!CodeTRS
            TpsPointage.CodeTRSClient = TableTRS.Enr!CodeTRSclient
            TpsPointage.TravailEnCourON = TableTRS.Enr!TravailEnCourON
            TpsPointage.TravailNRPrisEnCompte = TableTRS.Enr!TravailNRPrisEnCompte
            ' CodeTypeOF is cleared to an empty string, so a row without an order passes "" to
            ' VerifieLsMachine below.
            TpsPointage.CodeTypeOF = ""
            If TestVideL(TableTRS.Enr!NoOF) <> 0 Then
                TpsPointage.CodeTypeOF = TableTRS.Enr!CodeTypeOF
                TpsPointage.NoOF = TableTRS.Enr!NoOF
                If TestVideL(TableTRS.Enr!NoOP) <> 0 Then
                    TpsPointage.NoOP = TableTRS.Enr!NoOp
                Else
                    TpsPointage.NoOP = 0
                End If
            End If
            TpsPointage.CptPceConfFin = TestVideL(TableTRS.Enr!CptPceConfFin)
            TpsPointage.CptPceNonConfFin = TestVideL(TableTRS.Enr!CptPceNonConfFin)
            If TestVideL(TableTRS.Enr!TypePointageEnCour) = 1 Then
                TpsPointage.ReglageEnCour = True
            End If

            TpsPointage.NbSecondeMachineDef = TestVideL(TableTRS.Enr!NbSecMacDef)
            TpsPointage.NbSecondeMachineSpecif = TestVideL(TableTRS.Enr!NbSecMacSpe)
            TpsPointage.NbPieceDemarrageSpecif = TestVideL(TableTRS.Enr!NbPceDemSpecif)
            TpsPointage.NbPieceEnMemeTps = TableTRS.Enr!NbPieceEnMemeTps
            TpsPointage.NoLancement = TestVideL(TableTRS.Enr!NoLancement)

            ' The end is always 23:59:59 of the start day. The duration below covers only that
            ' day's remaining time.
            TableTRS.Enr!DateHeureFin = CDate(TableTRS.Enr!DateHeureDebut.Date + " " & CDate("23:59:59"))
            TableTRS.Enr!TpsEnHeureT = RenvoiNbSeconde(TableTRS.Enr!DateHeureDebut, TableTRS.Enr!DateHeureFin) / 3600
            TableTRS.Enr!CodeMAJ = "ClSc"
            EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, TableTRS.Enr)
            BDDAccessModifieEnregistrement(TableTRS, False)

            ' A recap failure is only logged, and the continuation is still created.
            If (MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False) Then
                EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin - Problème dans la mise à jour du récap OF (MajOF)")
            End If

            TableTRS.Enr = TableTRS.Table.NewRow()
            CptPointageMax = CptPointageMax + 1
            TableTRS.Enr!CompteurInfo = CptPointageMax
            ' NoMachine is reassigned from this call. All the LsMachine updates below use the
            ' returned index.
            NoMachine = VerifieLsMachine(Dimen(TpsPointage.CodeMachine, True, False), 4, TpsPointage.CompteurMachineFin, TpsPointage.CodeTypeOF, TpsPointage.NoOF, TpsPointage.CptPceConfFin, TpsPointage.CptPceNonConfFin, TpsPointage.NoOP)

            PubCptPointDynamiqueMax = PubCptPointDynamiqueMax + 1
            LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
            TableTRS.Enr!CodeOperation = TpsPointage.CodeOperation
            TableTRS.Enr!CodeMachine = TpsPointage.CodeMachine
            ' Unlike the multi-row function, this routine has no hour option. The continuation
            ' always starts at today's midnight.
            TableTRS.Enr!DateHeureDebut = Now.Date
            LsMachine(NoMachine).DateHeureDebut = TableTRS.Enr!DateHeureDebut
            TableTRS.Enr!CompteurMachineDebut = TpsPointage.CompteurMachineFin
            TableTRS.Enr!CompteurMachine = TpsPointage.CompteurMachineFin
            TableTRS.Enr!CodeTRS = TpsPointage.CodeTRS
            TableTRS.Enr!CodeTRSClient = TpsPointage.CodeTRSClient
            TableTRS.Enr!TravailEnCourON = TpsPointage.TravailEnCourON
            TableTRS.Enr!TravailNRPrisEnCompte = TpsPointage.TravailNRPrisEnCompte
            ' Any nonzero order number copies the order and updates OfOPActu. With 0, both stay as
            ' they were.
            If TpsPointage.NoOF Then
                TableTRS.Enr!CodeTypeOF = TpsPointage.CodeTypeOF
                TableTRS.Enr!NoOF = TpsPointage.NoOF
                TableTRS.Enr!NoOP = TpsPointage.NoOP
                LsMachine(NoMachine).OfOPActu.CodeTypeOF = TpsPointage.CodeTypeOF
                LsMachine(NoMachine).OfOPActu.NoOF = TpsPointage.NoOF
                LsMachine(NoMachine).OfOPActu.NoOP = TpsPointage.NoOP
            End If
            TableTRS.Enr!CptPceConfDeb = TpsPointage.CptPceConfFin
            TableTRS.Enr!CptPceConfFin = TpsPointage.CptPceConfFin
            TableTRS.Enr!NbPceConf = 0
            TableTRS.Enr!CptPceNonConfDeb = TpsPointage.CptPceNonConfFin
            TableTRS.Enr!CptPceNonConfFin = TpsPointage.CptPceNonConfFin
            TableTRS.Enr!NbPceNonConf = 0
            TableTRS.Enr!NbPceRegl = 0
            If TpsPointage.ReglageEnCour = True Then
                TableTRS.Enr!TypePointageEnCour = 1
                LsMachine(NoMachine).ReglageEnCour = True
            End If
            ' Any state code other than the three listed is recorded as CodeTRSArret.
            Select Case TpsPointage.CodeTRS
                Case CodeTRSTravail
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail

                Case CodeTRSReglage
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage

                Case CodeTRSArretNormal
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArretNormal

                Case Else
                    'Dans tous les autres cas CodeTRS = CodeTRSArret
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret

            End Select
            LsMachine(NoMachine).CptPointDynamique = -1

            TableTRS.Enr!DateHeureCreat = Now
            TableTRS.Enr!NbSecMacDef = TpsPointage.NbSecondeMachineDef
            LsMachine(NoMachine).NbSecondeMachineDef = TpsPointage.NbSecondeMachineDef
            TableTRS.Enr!NbSecMacSpe = TpsPointage.NbSecondeMachineSpecif
            LsMachine(NoMachine).NbSecondeMachineSpecif = TpsPointage.NbSecondeMachineSpecif
            TableTRS.Enr!NbPceDemSpecif = TpsPointage.NbPieceDemarrageSpecif
            LsMachine(NoMachine).NbPieceDemarrageSpecif = TpsPointage.NbPieceDemarrageSpecif
            ' The new row is open, so its duration starts at zero.
            TableTRS.Enr!TpsEnHeureT = 0
            TableTRS.Enr!CodeAjout = "ClSc"


            EnregistreMessageUDPDansBDDAjoutChpObli(TableTRS, NoMachine)

            BDDAccessAjouteEnregistrement(TableTRS, False)

            ' The refresh result replaces PubCptPointDynamiqueMax once the single new row has been
            ' added.
            PubCptPointDynamiqueMax = BDDAccessRafraichirLesIndex(TableTRS)
        End If

    End Sub
End Module
