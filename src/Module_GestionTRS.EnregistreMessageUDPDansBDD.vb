Option Strict Off
Option Explicit On

Partial Module Module_GestionTRS

    ''' <summary>
    ''' One Table_PointageTRS row as the machine state code reads it.
    ''' </summary>
    Public Structure PointageTRS
        Public CompteurInfo As Long
        Public CodeOperation As String
        Public CodeMachine As String
        ''' <summary>
        ''' Loaded from the CompteurMachine column, the machine counter at the end of the row being
        ''' closed. EnrPosRel10 writes it to both CompteurMachineDebut and CompteurMachine of the
        ''' copy and also passes it to VerifieLsMachine.
        ''' </summary>
        Public CompteurMachineFin As Integer
        Public CodeTRS As String
        Public CodeTRSClient As String
        Public TravailEnCourON As Boolean
        Public TravailNRPrisEnCompte As Boolean
        Public CodeTypeOF As String
        ''' <summary>
        ''' Stays 0 when TestVideL of the row's NoOF is 0, because MessageP is a fresh local
        ''' structure. The copy only gets order columns when this field is nonzero.
        ''' </summary>
        Public NoOF As Integer
        Public NoOP As Integer
        ''' <summary>
        ''' End counter of conforming pieces. The copy uses it as both start and end, and
        ''' CptPceNonConfFin is handled the same way.
        ''' </summary>
        Public CptPceConfFin As Integer
        Public CptPceNonConfFin As Integer
        ''' <summary>
        ''' Set only when the row's TypePointageEnCour, read through TestVideL, equals 1. It then
        ''' puts 1 in the copy's TypePointageEnCour and sets the machine's ReglageEnCour.
        ''' </summary>
        Public ReglageEnCour As Boolean
        Public NbSecondeMachineDef As Short
        Public NbSecondeMachineSpecif As Integer
        Public NbPieceDemarrageSpecif As Integer
        ''' <summary>
        ''' A Byte holds 0 to 255. This field is read straight from the column, while most of its
        ''' neighbours pass through TestVideL first.
        ''' </summary>
        Public NbPieceEnMemeTps As Byte
        Public NoLancement As Integer
    End Structure

    ''' <summary>
    ''' NoMachine indexes LsMachine and is 0 for actions that concern no single machine, and
    ''' TypeAction picks the branch. BvNveauTravON marks a switch to a new order in FinProd and
    ''' FinEtSoldeOP21 and decides whether the opening block updates the recap. ParamAction feeds
    ''' ScindeJournee and EnrPosRel10, and Date01 and Date02 are only passed on by
    ''' MiseAjourPointageTRSRecap. The result is False only when the base cannot be opened or the
    ''' day split fails. Every other path, unknown action names included, returns True.
    ''' </summary>
    Public Function EnregistreMessageUDPDansBDD(ByVal NoMachine As Short, ByVal TypeAction As String, Optional ByVal BvNveauTravON As Boolean = False, Optional ByVal ParamAction As Short = 0, Optional ByVal Date01 As Date = Nothing, Optional ByVal Date02 As Date = Nothing) As Boolean

        '---------------------------------------------------------------------------------------
        ' Procedure : EnregistreMessageUDPDansBDD
        ' Context   : GestionFichierDll
        ' DateTime  : 02/02/2011 09:46
        ' Purpose   : Enregistre les données dans la base de données.
        '---------------------------------------------------------------------------------------

        Dim MessageP As PointageTRS

        ' The machine-free actions pass 0. The trace therefore reads
        ' LsMachine(NoMachine).CptConfFin only for a nonzero machine number.
        If NoMachine = 0 Then
            Call SuiviAppliVELDANIARoutine22("EnregistreMessageUDPDansBDD", "NoMac:" & Format(NoMachine, "0") & "-" & TypeAction)
        Else
            Call SuiviAppliVELDANIARoutine22("EnregistreMessageUDPDansBDD", "NoMac:" & Format(NoMachine, "0") & "-" & TypeAction & "-CptConfFin:" & Format(LsMachine(NoMachine).CptConfFin, "0"))
        End If
        ' The extra program log is written only when PubComInterceptionErrON is False and the
        ' machine code equals the fixed code tested below. It changes nothing that is recorded.
        If PubComInterceptionErrON = False Then
            If NoMachine <> 0 Then
                If LsMachine(NoMachine).CodeMachine = "200512-02" Then
                    Call EnregistreLesLogPrg("Suivi", "EnregistreMessageUDPDansBDD - Machine " & LsMachine(NoMachine).CodeMachine & " Action : " & TypeAction)
                End If
            End If
        End If

        ' Holds the machine code read before any row changes. Every row this function appends for
        ' the machine in the later sections takes its CodeMachine column from here.
        Dim CodeMachineAMAJ As String
        ' True means a new row must be opened for the machine. It is set when no row is open or
        ' when an action has just closed the row, and is then kept only for the action names
        ' listed further down.
        Dim MessageCoupFinON As Boolean

        ' These three are filled when the target TRS code is linked to an order in LsCodeTRS.
        ' NoOFAvecNRPrisEnCompte stays 0 when no linked order is found, and each later switch of
        ' the current order tests that value.
        Dim CdeTypeOFAvecNRPrisEnCompte As String = ""
        Dim NoOFAvecNRPrisEnCompte As Integer = 0
        Dim NoOPAvecNRPrisEnCompte As Integer = 0
        ' Now is formatted as General Date and, under Option Strict Off, converted back to a Date,
        ' which keeps whole seconds. The one timestamp then serves as both the end of a closed row
        ' and the start of the row opened after it in the same call.
        Dim DateHCour As Date = Format(Now, "General Date")
        Dim MessageUDP As MessageUDP
        Dim LsChampMessageUDP() As String
        ' Queue.Synchronized wraps the same PileMessageUDPCpt queue in a thread-safe wrapper.
        ' EnrMessCapt01 can then dequeue while another thread enqueues.
        Dim PileMessageUDPCptSynchro As System.Collections.Queue = Queue.Synchronized(PileMessageUDPCpt)

        ' Held False while this call works and set back to True at FinEnregistre, the label that
        ' every GoTo in this function targets.
        ExecuterMinuteriePrinON = False


        '*************************************************************************************
        'Ouverture de la base de données
        '*************************************************************************************
        If IsNothing(PubConnexionBDD) Then
            ' The base is opened only when no connection object exists. On failure nothing else
            ' runs and the function returns False. FermetureBDD sets the connection to Nothing, so
            ' the next call comes back through here.
            If Not EnregistreMessageUDPDansBDDOuvertureBDD(PubConnexionBDD, PubBDDTable, PubBDDTableRecap, True) Then
                EnregistreMessageUDPDansBDD = False
                GoTo FinEnregistre
            End If
        End If

        Select Case TypeAction
            Case "EnrMessCapt01" '--------------------------------------------------------------------------------------------
                ' Takes the oldest queued capture message. Queue.Dequeue raises an exception on an
                ' empty queue, so each EnrMessCapt01 call needs one message enqueued beforehand.
                MessageUDP = PileMessageUDPCptSynchro.Dequeue
                ' Fields are separated by #: field 0 is the machine code and field 2 the sensor
                ' value, and field 1 is not read. A message with fewer than three fields raises an
                ' index error at field 2.
                LsChampMessageUDP = Split(MessageUDP.Message, "#")
                PubBDDTableRecap.Enr = PubBDDTableRecap.Table.NewRow
                PubBDDTableRecap.Enr("CodeMachine") = LsChampMessageUDP(0)
                ' The row takes the time stored with the message when it was queued, not
                ' DateHCour, so a capture keeps its own timestamp even if it is written later.
                PubBDDTableRecap.Enr("DateHCreatEnr") = MessageUDP.DateHeureMessage
                ' Val reads the leading number and ignores the rest, so 12.5A gives 12.5 and a
                ' field with no leading digits gives 0.
                PubBDDTableRecap.Enr("ValCapt01") = Val(LsChampMessageUDP(2))
                ' The capture goes to the recap table only. The pointage table and the machine
                ' state are not touched by this action.
                Call BDDAccessAjouteEnregistrement(PubBDDTableRecap, False)
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            Case "OuvertureConnexionBDD" '-----------------------------------------------------------------------------------
                ' The base was opened above if it was closed, so this action has nothing left to
                ' do.
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            Case "FermetureBDD" '--------------------------------------------------------------------------------------------
                ' A second FermetureBDD reopens the base above and closes it again.
                If BaseDeDonneeOuverteON Then
                    ' Closing runs only while BaseDeDonneeOuverteON is True. The pointage table is
                    ' disposed first, then the connection is closed and disposed.
                    PubBDDTable.Table.Dispose()
                    PubConnexionBDD.Close()
                    PubConnexionBDD.Dispose()
                    ' Resetting the connection to Nothing is what sends the next call through the
                    ' opening step at the top.
                    PubConnexionBDD = Nothing

                    BaseDeDonneeOuverteON = False
                End If
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            Case "TravailNRPrisEnCompte" '--------------------------------------------------------------------------------------------
                ' Marks the machine's open row as accounted but leaves it open: no end time is
                ' set, only the running duration up to Now. With no open row the action does
                ' nothing and still returns True.
                If LsMachine(NoMachine).CptPointDynamique <> -1 Then
                    PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                    PubBDDTable.Enr("TravailNRPrisEnCompte") = True

                    LsMachine(NoMachine).TravailNRPrisEnCompte = True

                    ' Running duration from DateHeureDebut to Now, in hours: a result of 5400 from
                    ' RenvoiNbSeconde gives 1.5.
                    PubBDDTable.Enr("TpsEnHeureT") = RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), Now) / 3600
                    PubBDDTable.Enr("CodeMAJ") = "TNrP"
                    Call BDDAccessModifieEnregistrement(PubBDDTable, False)

                    ' MajOF is called after the row is saved. A failure is only logged, and the
                    ' action still returns True.
                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                    ' DEBLOCAGE is queued only for a machine with an IP address and a blocking
                    ' relay number above 0. The local block flag and the cycle count are cleared
                    ' at the same time.
                    If LsMachine(NoMachine).AdresseIP <> "" Then
                        If LsMachine(NoMachine).NoRelaisBlocage > 0 Then
                            Call AjouteMessageUDPEnvoi(NoMachine, "DEBLOCAGE")
                            LsMachine(NoMachine).BloqEnCourON = False
                            LsMachine(NoMachine).NbCycleSurBloq = 0
                        End If
                    End If

                    Call ConnexionGPOuERPCreatFicTexteSuivi(NoMachine, False, Nothing)
                End If
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            ' Applies CodeTRSNouveau to a machine that has an open row. During work the code may
            ' only be parked for later. Otherwise the stop row is requalified in place or closed
            ' and replaced, and the machine is then released.
            Case "ChangeCodeTRS" '--------------------------------------------------------------------------------------------
                '----------------------------------------------------------------------------------------------------------------
                If LsMachine(NoMachine).CptPointDynamique <> -1 Then
                    NoOFAvecNRPrisEnCompte = 0
                    ' LsCodeTRS is scanned from 1 to NbCodeTRS with case ignored, and the first
                    ' matching code ends the scan. A linked order is taken only when both
                    ' CdeTypeOFLie and NoOFLie are set, so a match with either one empty leaves
                    ' NoOFAvecNRPrisEnCompte at 0.
                    For Cpt01 As Integer = 1 To NbCodeTRS
                        If UCase(LsCodeTRS(Cpt01).CodeTRS) = UCase(LsMachine(NoMachine).CodeTRSNouveau) Then
                            If LsCodeTRS(Cpt01).CdeTypeOFLie = "" Then Exit For
                            If LsCodeTRS(Cpt01).NoOFLie = 0 Then Exit For
                            CdeTypeOFAvecNRPrisEnCompte = LsCodeTRS(Cpt01).CdeTypeOFLie
                            NoOFAvecNRPrisEnCompte = LsCodeTRS(Cpt01).NoOFLie
                            NoOPAvecNRPrisEnCompte = LsCodeTRS(Cpt01).NoOPLie
                            Exit For
                        End If
                    Next

                    ' While the machine is working its row is not touched. With PreRensCodeArretON
                    ' on and no setting in progress, the code waits in CodeTRSArretNRAVenir until
                    ' the FinProd path applies it. Otherwise the request has no effect here and
                    ' CodeTRSNouveau is kept.
                    If LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail Then
                        If PreRensCodeArretON Then
                            If LsMachine(NoMachine).ReglageEnCour = False Then
                                LsMachine(NoMachine).CodeTRSArretNRAVenir = LsMachine(NoMachine).CodeTRSNouveau
                                LsMachine(NoMachine).CodeTRSNouveau = ""
                            End If
                        End If
                    Else
                        ' A row still under the generic stop code is requalified in place. The new
                        ' code, or CodeTRSMAP when set, replaces the codes on the same row, and
                        ' the row stays open.
                        If LsMachine(NoMachine).CodeTRSClient = CodeTRSArret Then
                            PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                            ' When CodeTRSMAP is set it overrides the requested code in the row,
                            ' while the machine state below still takes CodeTRSNouveau.
                            If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                                PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                                PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                            Else
                                PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSNouveau
                                PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSNouveau
                            End If
                            LsMachine(NoMachine).CodeTRSEnCour = LsMachine(NoMachine).CodeTRSNouveau
                            LsMachine(NoMachine).CodeTRSClient = LsMachine(NoMachine).CodeTRSNouveau

                            ' The code now in the row is kept in CodeTRSAvtArNor.
                            ' EnregistreARRETNRSuiteARRET later restores it on the next row and
                            ' clears it.
                            LsMachine(NoMachine).CodeTRSAvtArNor = PubBDDTable.Enr("CodeTRS")
                            PubBDDTable.Enr("TravailNRPrisEnCompte") = True
                            LsMachine(NoMachine).TravailNRPrisEnCompte = True

                            PubBDDTable.Enr("TpsEnHeureT") = RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), Now) / 3600
                            PubBDDTable.Enr("CodeMAJ") = "CCTR"
                            ' With PubChgtCTrsArrReglON set, a code change ends any setting: the
                            ' row's TypePointageEnCour goes to 0 and ReglageEnCour is cleared.
                            If PubChgtCTrsArrReglON = True Then
                                PubBDDTable.Enr("TypePointageEnCour") = 0
                                LsMachine(NoMachine).ReglageEnCour = False
                            End If
                            ' When the new code is linked to an order, the recap is updated before
                            ' the switch so that it works on the old order.
                            ' NoOFLieTRSEnregistreNoOFAvant then receives the old order before
                            ' OfOPActu is overwritten with the linked one and launch number 0. The
                            ' row's order columns follow.
                            If NoOFAvecNRPrisEnCompte <> 0 Then
                                If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                                NoOFLieTRSEnregistreNoOFAvant(NoMachine, LsMachine(NoMachine).OfOPActu.CodeTypeOF, LsMachine(NoMachine).OfOPActu.NoOF, LsMachine(NoMachine).OfOPActu.NoLancementOF, LsMachine(NoMachine).OfOPActu.NoOP)
                                LsMachine(NoMachine).OfOPActu.CodeTypeOF = CdeTypeOFAvecNRPrisEnCompte
                                LsMachine(NoMachine).OfOPActu.NoOF = NoOFAvecNRPrisEnCompte
                                LsMachine(NoMachine).OfOPActu.NoLancementOF = 0
                                LsMachine(NoMachine).OfOPActu.NoOP = NoOPAvecNRPrisEnCompte

                                PubBDDTable.Enr("CodeTypeOF") = CdeTypeOFAvecNRPrisEnCompte
                                PubBDDTable.Enr("NoOF") = NoOFAvecNRPrisEnCompte
                                PubBDDTable.Enr("NoLancement") = 0
                                PubBDDTable.Enr("NoOp") = TestVideL(NoOPAvecNRPrisEnCompte)

                                Call BDDAccessModifieEnregistrement(PubBDDTable, False)
                            Else
                                ' Without a linked order the row is saved first, and MajOF then
                                ' runs with False instead of True.
                                Call BDDAccessModifieEnregistrement(PubBDDTable, False)
                                If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")
                            End If

                        Else
                            ' A row already qualified with a specific code is closed at DateHCour
                            ' with both piece counts at zero, and a new row is opened below for
                            ' the new code.
                            Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                            PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                            PubBDDTable.Enr("DateHeureFin") = DateHCour
                            PubBDDTable.Enr("NbPceConf") = 0
                            PubBDDTable.Enr("NbPceNonConf") = 0
                            PubBDDTable.Enr("TpsEnHeureT") =
                            RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                            PubBDDTable.Enr("CodeMAJ") = "CCTRA"
                            ' MAJDonneRoutine20 receives the row after its end fields are set and
                            ' before it is saved. The other closing paths in this function keep
                            ' the same order.
                            Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)

                            ' This is the same linked-order switch as in the requalify branch, but
                            ' the closed row's order columns are not changed. The new row below
                            ' takes the switched OfOPActu.
                            If NoOFAvecNRPrisEnCompte <> 0 Then
                                If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                                NoOFLieTRSEnregistreNoOFAvant(NoMachine, LsMachine(NoMachine).OfOPActu.CodeTypeOF, LsMachine(NoMachine).OfOPActu.NoOF, LsMachine(NoMachine).OfOPActu.NoLancementOF, LsMachine(NoMachine).OfOPActu.NoOP)
                                LsMachine(NoMachine).OfOPActu.CodeTypeOF = CdeTypeOFAvecNRPrisEnCompte
                                LsMachine(NoMachine).OfOPActu.NoOF = NoOFAvecNRPrisEnCompte
                                LsMachine(NoMachine).OfOPActu.NoLancementOF = 0
                                LsMachine(NoMachine).OfOPActu.NoOP = NoOPAvecNRPrisEnCompte

                                Call BDDAccessModifieEnregistrement(PubBDDTable, False)
                            Else
                                Call BDDAccessModifieEnregistrement(PubBDDTable, False)
                                If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                            End If

                            ' The machine is detached from the closed row before the new row is
                            ' built, then pointed at the new one a few lines below.
                            LsMachine(NoMachine).CptPointDynamique = -1
                            LsMachine(NoMachine).CodeTRSEnCour = ""
                            LsMachine(NoMachine).CompteurAEnrON = False

                            PubBDDTable.Enr = PubBDDTable.Table.NewRow
                            ' CptPointageMax numbers the row in CompteurInfo.
                            ' PubCptPointDynamiqueMax is taken as the index the new row will
                            ' occupy in PubBDDTable.Table.Rows, and AcceptChanges is later called
                            ' on that same index.
                            CptPointageMax += 1
                            PubCptPointDynamiqueMax += 1
                            PubBDDTable.Enr("CompteurInfo") = CptPointageMax
                            LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
                            PubBDDTable.Enr("CodeOperation") = "INJ"
                            PubBDDTable.Enr("CodeMachine") = LsMachine(NoMachine).CodeMachine
                            PubBDDTable.Enr("DateHeureDebut") = DateHCour
                            LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")
                            If PubChgtCTrsArrReglON = True Then
                                PubBDDTable.Enr("TypePointageEnCour") = 0
                                LsMachine(NoMachine).ReglageEnCour = False
                            ElseIf LsMachine(NoMachine).ReglageEnCour = True Then
                                PubBDDTable.Enr("TypePointageEnCour") = 1
                            End If
                            If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                                PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                                PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                            Else
                                PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSNouveau
                                PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSNouveau
                            End If
                            LsMachine(NoMachine).CodeTRSEnCour = LsMachine(NoMachine).CodeTRSNouveau
                            LsMachine(NoMachine).CodeTRSClient = LsMachine(NoMachine).CodeTRSNouveau
                            PubBDDTable.Enr("TravailEnCourON") = False
                            PubBDDTable.Enr("TravailNRPrisEnCompte") = True
                            LsMachine(NoMachine).TravailNRPrisEnCompte = True

                            ' The new row copies the machine's current start and end counters. Its
                            ' piece counts are whatever has built up since CptConfDeb and
                            ' CptNCDeb, not forced to zero.
                            PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                            PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                            ' Marks the machine as having worked on the current plan day,
                            ' PubNoJourPlanEnJour.
                            LsMachine(NoMachine).LsDispoMac(PubNoJourPlanEnJour).TravailON = True

                            PubBDDTable.Enr("CodeTypeOF") = LsMachine(NoMachine).OfOPActu.CodeTypeOF
                            PubBDDTable.Enr("NoOF") = LsMachine(NoMachine).OfOPActu.NoOF
                            PubBDDTable.Enr("NoLancement") = LsMachine(NoMachine).OfOPActu.NoLancementOF
                            PubBDDTable.Enr("NoOP") = TestVideL(LsMachine(NoMachine).OfOPActu.NoOP)
                            PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                            PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                            PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                            PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin
                            '------------------------------------------------------------------------------------------------------------------------
                            ' NbPceRegl
                            '------------------------------------------------------------------------------------------------------------------------
                            If LsMachine(NoMachine).ReglageEnCour = True Then
                                ' NbPceRegl is set only during a setting and adds both deltas.
                                ' ConfDeb 100, ConfFin 120, NonConfDeb 5 and NonConfFin 8 give 20
                                ' + 3 = 23.
                                PubBDDTable.Enr("NbPceRegl") =
                                    (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                                    (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                            End If
                            '------------------------------------------------------------------------------------------------------------------------
                            ' NbPceConf
                            '------------------------------------------------------------------------------------------------------------------------
                            PubBDDTable.Enr("NbPceConf") = PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")
                            '------------------------------------------------------------------------------------------------------------------------
                            ' NbPceNonConf
                            '------------------------------------------------------------------------------------------------------------------------
                            PubBDDTable.Enr("NbPceNonConf") = PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb")

                            ' DateHeureCreat takes Now at insertion, while DateHeureDebut uses
                            ' DateHCour taken at the start of the call.
                            PubBDDTable.Enr("DateHeureCreat") = Now

                            ' A new row starts with a duration of 0. The duration is filled in
                            ' later, when the row is updated or closed.
                            PubBDDTable.Enr("TpsEnHeureT") = 0

                            PubBDDTable.Enr("CodeAjout") = "CCTRA"
                            ' AjoutChpObli runs after every explicit column is set and just before
                            ' the row is added.
                            Call EnregistreMessageUDPDansBDDAjoutChpObli(PubBDDTable, NoMachine)
                            Call BDDAccessAjouteEnregistrement(PubBDDTable, True)

                            If LsMachine(NoMachine).CptPointDynamique = -1 Then Call BDDAccessRafraichirLesIndex(PubBDDTable)
                            ' AcceptChanges on the new row's index marks that DataRow as unchanged
                            ' right after the add.
                            PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique).AcceptChanges()

                            If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")
                        End If

                        ' DEBLOCAGE is sent here whether the row was requalified or replaced,
                        ' under the same IP and relay conditions as in TravailNRPrisEnCompte.
                        If LsMachine(NoMachine).AdresseIP <> "" Then
                            If LsMachine(NoMachine).NoRelaisBlocage > 0 Then
                                Call AjouteMessageUDPEnvoi(NoMachine, "DEBLOCAGE")
                                LsMachine(NoMachine).BloqEnCourON = False
                                LsMachine(NoMachine).NbCycleSurBloq = 0
                            End If
                        End If

                        ' Whichever branch ran, the machine ends in the generic stop state with
                        ' CodeTRSNouveau cleared, even though CodeTRSEnCour was set to the new
                        ' code above.
                        LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                        LsMachine(NoMachine).CodeTRSNouveau = ""

                        Call ConnexionGPOuERPCreatFicTexteSuivi(NoMachine, False, Nothing)
                    End If
                End If
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            ' This action closes the open row at DateHCour and opens a copy of it. The copy has
            ' the same codes and order, and its start counters equal the old end counters, so its
            ' piece counts start at 0. ParamAction is stored as PosRel10.
            Case "EnrPosRel10" '--------------------------------------------------------------------------------------------
                ' Nothing happens for a machine without an open row, and the action still returns
                ' True.
                If LsMachine(NoMachine).CptPointDynamique <> -1 Then
                    Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                    PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                    PubBDDTable.Enr("DateHeureFin") = DateHCour
                    PubBDDTable.Enr("TpsEnHeureT") =
                        RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                    PubBDDTable.Enr("CodeMAJ") = "PoR10"

                    ' The closed row takes the machine's live counters before its piece counts are
                    ' computed, so NbPceConf = CptConfFin - CptConfDeb, e.g. 250 - 200 = 50.
                    PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                    PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                    PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                    PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                    PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                    PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin
                    '------------------------------------------------------------------------------------------------------------------------
                    ' NbPceRegl
                    '------------------------------------------------------------------------------------------------------------------------
                    If LsMachine(NoMachine).ReglageEnCour = True Then
                        PubBDDTable.Enr("NbPceRegl") =
                            (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                            (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                    End If
                    '------------------------------------------------------------------------------------------------------------------------
                    ' NbPceConf
                    '------------------------------------------------------------------------------------------------------------------------
                    PubBDDTable.Enr("NbPceConf") = PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")
                    '------------------------------------------------------------------------------------------------------------------------
                    ' NbPceNonConf
                    '------------------------------------------------------------------------------------------------------------------------
                    PubBDDTable.Enr("NbPceNonConf") = PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb")

                    ' The row is read into MessageP after its final values are set, so the copy
                    ' starts from the closed row's codes and end counters. This must happen before
                    ' the save and before PubBDDTable.Enr is replaced by the new row.
                    MessageP.CompteurInfo = PubBDDTable.Enr("CompteurInfo")
                    MessageP.CodeOperation = PubBDDTable.Enr("CodeOperation")
                    MessageP.CodeMachine = PubBDDTable.Enr("CodeMachine")
                    MessageP.CompteurMachineFin = PubBDDTable.Enr("CompteurMachine")
                    MessageP.CodeTRS = PubBDDTable.Enr("CodeTRS")
                    MessageP.CodeTRSClient = PubBDDTable.Enr("CodeTRSclient")
                    MessageP.TravailEnCourON = PubBDDTable.Enr("TravailEnCourON")
                    MessageP.TravailNRPrisEnCompte = PubBDDTable.Enr("TravailNRPrisEnCompte")
                    MessageP.CodeTypeOF = ""
                    ' TestVideL of NoOF decides whether the order is copied. When it is 0,
                    ' MessageP keeps CodeTypeOF empty and NoOF 0, and the copy's order columns
                    ' stay unset.
                    If TestVideL(PubBDDTable.Enr("NoOF")) Then
                        MessageP.CodeTypeOF = PubBDDTable.Enr("CodeTypeOF")
                        MessageP.NoOF = PubBDDTable.Enr("NoOF")
                        If TestVideL(PubBDDTable.Enr("NoOP")) Then
                            MessageP.NoOP = PubBDDTable.Enr("NoOP")
                        Else
                            MessageP.NoOP = 0
                        End If
                    End If
                    MessageP.CptPceConfFin = TestVideL(PubBDDTable.Enr("CptPceConfFin"))
                    MessageP.CptPceNonConfFin = TestVideL(PubBDDTable.Enr("CptPceNonConfFin"))
                    ' Only a TypePointageEnCour of 1 marks a setting. Any other value, including
                    ' an empty one read through TestVideL, leaves ReglageEnCour False.
                    If TestVideL(PubBDDTable.Enr("TypePointageEnCour")) = 1 Then MessageP.ReglageEnCour = True
                    MessageP.NbSecondeMachineDef = TestVideL(PubBDDTable.Enr("NbSecMacDef"))
                    MessageP.NbSecondeMachineSpecif = TestVideL(PubBDDTable.Enr("NbSecMacSpe"))
                    MessageP.NbPieceDemarrageSpecif = TestVideL(PubBDDTable.Enr("NbPceDemSpecif"))
                    MessageP.NbPieceEnMemeTps = PubBDDTable.Enr("NbPieceEnMemeTps")
                    MessageP.NoLancement = TestVideL(PubBDDTable.Enr("NoLancement"))

                    Call BDDAccessModifieEnregistrement(PubBDDTable, True)

                    PubBDDTable.Enr = PubBDDTable.Table.NewRow
                    CptPointageMax += 1
                    PubBDDTable.Enr("CompteurInfo") = CptPointageMax

                    ' NoMachine is replaced by what VerifieLsMachine returns for the row's machine
                    ' code, and every later line of this case uses that index.
                    NoMachine = VerifieLsMachine(Dimen(MessageP.CodeMachine, True, False), 4, MessageP.CompteurMachineFin, MessageP.CodeTypeOF, MessageP.NoOF, MessageP.CptPceConfFin, MessageP.CptPceNonConfFin, MessageP.NoOP)

                    PubCptPointDynamiqueMax += 1
                    LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
                    PubBDDTable.Enr("CodeOperation") = MessageP.CodeOperation
                    PubBDDTable.Enr("CodeMachine") = MessageP.CodeMachine
                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                    LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")

                    PubBDDTable.Enr("CompteurMachineDebut") = MessageP.CompteurMachineFin
                    PubBDDTable.Enr("CompteurMachine") = MessageP.CompteurMachineFin
                    PubBDDTable.Enr("CodeTRS") = MessageP.CodeTRS
                    PubBDDTable.Enr("CodeTRSClient") = MessageP.CodeTRSClient
                    PubBDDTable.Enr("TravailEnCourON") = MessageP.TravailEnCourON
                    PubBDDTable.Enr("TravailNRPrisEnCompte") = MessageP.TravailNRPrisEnCompte
                    ' Order columns are copied only for a nonzero NoOF, and OfOPActu is updated to
                    ' match. NoLancement is not set on the copy.
                    If MessageP.NoOF <> 0 Then
                        PubBDDTable.Enr("CodeTypeOF") = MessageP.CodeTypeOF
                        PubBDDTable.Enr("NoOF") = MessageP.NoOF
                        PubBDDTable.Enr("NoOP") = TestVideL(MessageP.NoOP)

                        LsMachine(NoMachine).OfOPActu.CodeTypeOF = MessageP.CodeTypeOF
                        LsMachine(NoMachine).OfOPActu.NoOF = MessageP.NoOF
                        LsMachine(NoMachine).OfOPActu.NoOP = MessageP.NoOP
                    End If
                    PubBDDTable.Enr("CptPceConfDeb") = MessageP.CptPceConfFin
                    PubBDDTable.Enr("CptPceConfFin") = MessageP.CptPceConfFin
                    PubBDDTable.Enr("NbPceConf") = 0
                    PubBDDTable.Enr("CptPceNonConfDeb") = MessageP.CptPceNonConfFin
                    PubBDDTable.Enr("CptPceNonConfFin") = MessageP.CptPceNonConfFin
                    PubBDDTable.Enr("NbPceNonConf") = 0
                    PubBDDTable.Enr("NbPceRegl") = 0
                    ' A setting in progress is carried over. Without one, TypePointageEnCour is
                    ' left unset and the machine's ReglageEnCour is not changed.
                    If MessageP.ReglageEnCour = True Then
                        PubBDDTable.Enr("TypePointageEnCour") = 1
                        LsMachine(NoMachine).ReglageEnCour = True
                    End If
                    PubBDDTable.Enr("CodeTRS") = MessageP.CodeTRS
                    PubBDDTable.Enr("CodeTRSClient") = MessageP.CodeTRSClient

                    ' The machine state follows the copied code. The three standard codes map to
                    ' themselves, and any other code, such as a specific stop code, maps to
                    ' CodeTRSArret.
                    Select Case MessageP.CodeTRS
                        Case CodeTRSTravail : LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail
                        Case CodeTRSReglage : LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage
                        Case CodeTRSArretNormal : LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArretNormal
                        Case Else : LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                    End Select

                    PubBDDTable.Enr("DateHeureCreat") = Now
                    LsMachine(NoMachine).NbSecondeMachineDef = MessageP.NbSecondeMachineDef
                    LsMachine(NoMachine).NbSecondeMachineSpecif = MessageP.NbSecondeMachineSpecif
                    PubBDDTable.Enr("NbPceDemSpecif") = MessageP.NbPieceDemarrageSpecif
                    LsMachine(NoMachine).NbPieceDemarrageSpecif = MessageP.NbPieceDemarrageSpecif

                    PubBDDTable.Enr("TpsEnHeureT") = 0
                    PubBDDTable.Enr("CodeAjout") = "PoR10"

                    LsMachine(NoMachine).PosRel10 = ParamAction
                    Call EnregistreMessageUDPDansBDDAjoutChpObli(PubBDDTable, NoMachine)

                    Call BDDAccessAjouteEnregistrement(PubBDDTable, False)

                    ' The machine's index is set to -1, and PubCptPointDynamiqueMax is replaced by
                    ' the value BDDAccessRafraichirLesIndex returns rather than the incremented
                    ' one above.
                    LsMachine(NoMachine).CptPointDynamique = -1
                    PubCptPointDynamiqueMax = BDDAccessRafraichirLesIndex(PubBDDTable)

                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                End If
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            ' The split covers every machine's open row; the action ends here, as the machine
            ' section below is for one machine and NoMachine is 0.
            Case "ScindeJournee" '--------------------------------------------------------------------------------------------
                ' Both branches pass ParamAction, since it is 0 in the first. A False result from
                ' ScindeJournee is one of the two ways this function returns False.
                If ParamAction = 0 Then
                    If EnregistreMessageUDPDansBDDScindeJournee(PubBDDTable, PubConnexionBDD, 0) = False Then
                        EnregistreMessageUDPDansBDD = False
                        GoTo FinEnregistre
                    End If
                Else
                    If EnregistreMessageUDPDansBDDScindeJournee(PubBDDTable, PubConnexionBDD, ParamAction) = False Then
                        EnregistreMessageUDPDansBDD = False
                        GoTo FinEnregistre
                    End If
                End If
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            Case "RecalculeIndex" '--------------------------------------------------------------------------------------------
                ' Sets PubCptPointDynamiqueMax to the value BDDAccessRafraichirLesIndex returns
                ' for the pointage table. No machine is involved.
                PubCptPointDynamiqueMax = BDDAccessRafraichirLesIndex(PubBDDTable)
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            Case "MiseAjourDonneeMacEtPlan" '--------------------------------------------------------------------------------------------
                ' MiseAjourDonneeMacEtPlan gets the given machine here, while the MAJ variant
                ' below passes 0 in its place.
                Call EnregistreMessageUDPDansBDDMiseAjourDonneeMacEtPlan(PubConnexionBDD, NoMachine)
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            Case "MiseAjourDonneeMacEtPlanMAJ" '--------------------------------------------------------------------------------------------
                Call EnregistreMessageUDPDansBDDMiseAjourDonneeMacEtPlan(PubConnexionBDD, 0)
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

            ' This case has no body and no jump, so it continues into the machine section below.
            ' No later case matches this action, so at most the open row of NoMachine is fetched
            ' and split.
            Case "OuverturePointageTRSRecapOLD" '--------------------------------------------------------------------------------------------

            Case "MiseAjourPointageTRSRecap" '--------------------------------------------------------------------------------------------
                ' Date01 and Date02 are used by this action only. When the caller omits them,
                ' their default of Nothing is passed on.
                Call EnregistreMessageUDPDansBDDCreatEnrTablePointageRecap(PubConnexionBDD, Date01, Date02)
                EnregistreMessageUDPDansBDD = True
                GoTo FinEnregistre

        End Select

        '--------------------------------------------------------------------------------------------
        CodeMachineAMAJ = LsMachine(NoMachine).CodeMachine
        ' No open row means the action must open one, so MessageCoupFinON starts True. The actions
        ' below can also set it after closing a row.
        MessageCoupFinON = False
        If LsMachine(NoMachine).CptPointDynamique = -1 Then
            MessageCoupFinON = True
        End If

        If MessageCoupFinON = False Then
            Select Case TypeAction

                ' EnrProd during a stop closes the stop row and lets the opening block start a
                ' work or setting row. In any other state MessageCoupFinON stays False, and the
                ' open row is updated further down.
                Case "EnrProd" '--------------------------------------------------------------------------------------------
                    'Modif le 02/02/2011
                    Select Case LsMachine(NoMachine).CodeTRSEnCour
                        Case CodeTRSArret, CodeTRSArretNormal
                            Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                            PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)

                            PubBDDTable.Enr("DateHeureFin") = DateHCour
                            PubBDDTable.Enr("NbPceConf") = 0
                            PubBDDTable.Enr("NbPceNonConf") = 0
                            PubBDDTable.Enr("TpsEnHeureT") = RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                            PubBDDTable.Enr("CodeMAJ") = "ErPr"
                            Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)

                            Call BDDAccessModifieEnregistrement(PubBDDTable, False)

                            If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                            LsMachine(NoMachine).CptPointDynamique = -1
                            LsMachine(NoMachine).CodeTRSEnCour = ""
                            LsMachine(NoMachine).CompteurAEnrON = False
                            MessageCoupFinON = True

                            ' CodeTRSClient is set to work here, and the opening block below sets
                            ' both codes again from ReglageEnCour.
                            LsMachine(NoMachine).CodeTRSClient = CodeTRSTravail
                    End Select

                ' FinProdDem during a stop does nothing. During work it closes the row and leaves
                ' MessageCoupFinON False, and with CptPointDynamique at -1 the later sections skip
                ' it, so no new row is opened.
                Case "FinProdDem" '--------------------------------------------------------------------------------------------
                    Select Case LsMachine(NoMachine).CodeTRSEnCour
                        Case CodeTRSArret, CodeTRSArretNormal

                        Case CodeTRSTravail
                            Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                            PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)

                            PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                            PubBDDTable.Enr("DateHeureFin") = DateHCour
                            PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                            PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                            PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                            PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin
                            If LsMachine(NoMachine).ReglageEnCour = True Then
                                PubBDDTable.Enr("NbPceRegl") =
                                (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                                (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                            End If
                            PubBDDTable.Enr("NbPceConf") =
                                TestVideL(PubBDDTable.Enr("CptPceConfFin")) - TestVideL(PubBDDTable.Enr("CptPceConfDeb"))
                            PubBDDTable.Enr("NbPceNonConf") =
                                TestVideL(PubBDDTable.Enr("CptPceNonConfFin")) - TestVideL(PubBDDTable.Enr("CptPceNonConfDeb"))

                            PubBDDTable.Enr("TpsEnHeureT") =
                                RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                            PubBDDTable.Enr("CodeMAJ") = "RdCtr"
                            Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)

                            Call BDDAccessModifieEnregistrement(PubBDDTable, True)
                            If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                            ' DateHeureDernierEnr is stamped only on this path in this function.
                            LsMachine(NoMachine).DateHeureDernierEnr = Now
                            LsMachine(NoMachine).CptPointDynamique = -1
                            LsMachine(NoMachine).CodeTRSEnCour = ""
                            LsMachine(NoMachine).CompteurAEnrON = False
                    End Select

                ' FinReglage closes the setting row and opens a work row itself, so
                ' MessageCoupFinON stays False and the opening block does not run for it. When no
                ' row was open, only the opening block runs instead.
                Case "FinReglage" '--------------------------------------------------------------------------------------------
                    Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                    PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)

                    PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                    PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                    PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                    PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                    PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                    PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin
                    ' Unlike the other closing paths, NbPceRegl is set here without testing
                    ' ReglageEnCour. For example, 30 conforming and 2 non-conforming pieces give
                    ' 32.
                    PubBDDTable.Enr("NbPceRegl") =
                        (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                        (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                    PubBDDTable.Enr("NbPceConf") =
                        PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")
                    PubBDDTable.Enr("NbPceNonConf") =
                        PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb")
                    PubBDDTable.Enr("DateHeureFin") = DateHCour
                    LsMachine(NoMachine).LsDispoMac(PubNoJourPlanEnJour).TravailON = True

                    PubBDDTable.Enr("TpsEnHeureT") =
                        RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                    PubBDDTable.Enr("CodeMAJ") = "FRegl"
                    Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)

                    Call BDDAccessModifieEnregistrement(PubBDDTable, True)
                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                    ' The setting flag is cleared only after the closed row has been saved with
                    ' its setting counts and the recap updated.
                    LsMachine(NoMachine).NbPieceReglageDeSuite = 0
                    LsMachine(NoMachine).ReglageEnCour = False

                    PubBDDTable.Enr = PubBDDTable.Table.NewRow
                    CptPointageMax += 1
                    PubCptPointDynamiqueMax += 1
                    PubBDDTable.Enr("CompteurInfo") = CptPointageMax
                    LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
                    PubBDDTable.Enr("CodeOperation") = "INJ"
                    PubBDDTable.Enr("CodeMachine") = CodeMachineAMAJ
                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                    LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")

                    ' Start counters move up to the end counters in the machine state as well as
                    ' in the row, so the work row begins with 0 pieces: a CptConfFin of 320 makes
                    ' both start and end 320.
                    LsMachine(NoMachine).CptMacDeb = LsMachine(NoMachine).CptMacFin
                    PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                    PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                    If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                        PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                        PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                    Else
                        PubBDDTable.Enr("CodeTRS") = CodeTRSTravail
                        PubBDDTable.Enr("CodeTRSClient") = CodeTRSTravail
                    End If
                    LsMachine(NoMachine).CodeTRSClient = CodeTRSTravail
                    PubBDDTable.Enr("TravailEnCourON") = True
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail

                    ' Order columns are only written when the current order has a type or a
                    ' number, and NoOP falls back to 0.
                    If TestVide2(LsMachine(NoMachine).OfOPActu.CodeTypeOF) <> "" Then
                        PubBDDTable.Enr("CodeTypeOF") = LsMachine(NoMachine).OfOPActu.CodeTypeOF
                    End If
                    If TestVideL(LsMachine(NoMachine).OfOPActu.NoOF) <> 0 Then
                        PubBDDTable.Enr("NoOF") = LsMachine(NoMachine).OfOPActu.NoOF
                    End If
                    If TestVideL(LsMachine(NoMachine).OfOPActu.NoOP) <> 0 Then
                        PubBDDTable.Enr("NoOP") = LsMachine(NoMachine).OfOPActu.NoOP
                    Else
                        PubBDDTable.Enr("NoOP") = 0
                    End If

                    LsMachine(NoMachine).CptConfDeb = LsMachine(NoMachine).CptConfFin
                    PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                    PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                    LsMachine(NoMachine).CptNCDeb = LsMachine(NoMachine).CptNCFin
                    PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                    PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin

                    PubBDDTable.Enr("NbPceConf") = PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")
                    PubBDDTable.Enr("NbPceNonConf") = PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb")

                    LsMachine(NoMachine).CompteurAEnrON = False
                    PubBDDTable.Enr("DateHeureCreat") = Now

                    ' Period columns come from DateHeureDebut: the day as yyyy-MM-dd, the month as
                    ' yyyy-MM, and the week as the year, a dash and DefiniNoSemaine padded to two
                    ' digits, so week 7 ends in -07.
                    PubBDDTable.Enr("PeriodeJourT") = Format(PubBDDTable.Enr("DateHeureDebut"), "yyyy-MM-dd")
                    PubBDDTable.Enr("PeriodeSemaineT") = Format(PubBDDTable.Enr("DateHeureDebut"), "yyyy") & "-" & Format(DefiniNoSemaine(PubBDDTable.Enr("DateHeureDebut")), "00")
                    PubBDDTable.Enr("PeriodeMoisT") = Format(PubBDDTable.Enr("DateHeureDebut"), "yyyy-MM")

                    PubBDDTable.Enr("TpsEnHeureT") = 0
                    PubBDDTable.Enr("CodeAjout") = "FRegl"
                    Call EnregistreMessageUDPDansBDDAjoutChpObli(PubBDDTable, NoMachine)

                    Call BDDAccessAjouteEnregistrement(PubBDDTable, True)
                    PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique).AcceptChanges()

                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                ' Both transitions close the current row at DateHCour with zero piece counts and
                ' set MessageCoupFinON. The opening block then gives each action its own codes for
                ' the next row.
                Case "EnregistreARRETNRSuiteARRET", "EnregistreARRETSuiteARRETNR" '--------------------------------------------------------------------------------------------
                    Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                    PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                    PubBDDTable.Enr("DateHeureFin") = DateHCour
                    PubBDDTable.Enr("NbPceConf") = 0
                    PubBDDTable.Enr("NbPceNonConf") = 0
                    PubBDDTable.Enr("TpsEnHeureT") =
                        RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                    PubBDDTable.Enr("CodeMAJ") = "ArAr"
                    Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)

                    Call BDDAccessModifieEnregistrement(PubBDDTable, True)
                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")


                    LsMachine(NoMachine).CptPointDynamique = -1
                    LsMachine(NoMachine).CodeTRSEnCour = ""
                    LsMachine(NoMachine).CompteurAEnrON = False
                    MessageCoupFinON = True

                ' Same closing steps as the stop transitions above. The opening block then starts
                ' either a normal stop row or a setting row, depending on the action.
                Case "EnregistreARRETSuiteReglage", "EnregistreReglageSuiteARRET" '--------------------------------------------------------------------------------------------
                    Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                    PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                    PubBDDTable.Enr("DateHeureFin") = DateHCour
                    PubBDDTable.Enr("NbPceConf") = 0
                    PubBDDTable.Enr("NbPceNonConf") = 0
                    PubBDDTable.Enr("TpsEnHeureT") =
                        RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600
                    PubBDDTable.Enr("CodeMAJ") = "ArRg"
                    Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)

                    Call BDDAccessModifieEnregistrement(PubBDDTable, True)
                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                    LsMachine(NoMachine).CptPointDynamique = -1
                    LsMachine(NoMachine).CodeTRSEnCour = ""
                    LsMachine(NoMachine).CompteurAEnrON = False
                    MessageCoupFinON = True
            End Select
        End If

        ' The flag is kept only for the actions the opening block knows how to code. Any other
        ' action arriving with no open row, such as FinProdDem, FinEtSoldeOP21 or an unknown name,
        ' records nothing.
        If MessageCoupFinON = True Then
            MessageCoupFinON = False
            Select Case TypeAction
                Case "EnrProd", "FinProd", "FinReglage", "EnregistreARRETNRSuiteARRET", "EnregistreARRETSuiteARRETNR", "EnregistreARRETSuiteReglage", "EnregistreReglageSuiteARRET"
                    MessageCoupFinON = True
            End Select
        End If
        ' Opening block: the new row starts at DateHCour. Its codes depend on the action, while
        ' counters, order and piece counts are taken from the machine state after the action
        ' branch.
        If MessageCoupFinON = True Then

            '------------------------------------------------------------------------
            ' Ajout d'une ligne dans la table P_Pointage
            '------------------------------------------------------------------------
            PubBDDTable.Enr = PubBDDTable.Table.NewRow
            CptPointageMax += 1
            PubCptPointDynamiqueMax += 1
            PubBDDTable.Enr("CompteurInfo") = CptPointageMax
            LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
            PubBDDTable.Enr("CodeOperation") = "INJ"
            PubBDDTable.Enr("CodeMachine") = CodeMachineAMAJ
            PubBDDTable.Enr("DateHeureDebut") = DateHCour
            LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")
            ' TypePointageEnCour is 1 for a setting and otherwise left unset on the new row.
            If LsMachine(NoMachine).ReglageEnCour = True Then
                PubBDDTable.Enr("TypePointageEnCour") = 1
            End If
            Select Case TypeAction
                Case "EnrProd", "FinReglage"
                    ' After EnrProd or FinReglage the new row is a setting row while ReglageEnCour
                    ' is on and a work row otherwise. In each case CodeTRSMAP, when set, overrides
                    ' the code written to the row.
                    If LsMachine(NoMachine).ReglageEnCour = True Then
                        If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                            PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                            PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                        Else
                            PubBDDTable.Enr("CodeTRS") = CodeTRSReglage
                            PubBDDTable.Enr("CodeTRSClient") = CodeTRSReglage
                        End If
                        LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage
                        LsMachine(NoMachine).CodeTRSClient = CodeTRSReglage
                    Else
                        If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                            PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                            PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                        Else
                            PubBDDTable.Enr("CodeTRS") = CodeTRSTravail
                            PubBDDTable.Enr("CodeTRSClient") = CodeTRSTravail
                        End If
                        LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail
                        LsMachine(NoMachine).CodeTRSClient = CodeTRSTravail
                    End If
                    PubBDDTable.Enr("TravailEnCourON") = True

                Case "FinProd"
                    NoOFAvecNRPrisEnCompte = 0
                    ' Without a new order, a pending NR stop code left by ChangeCodeTRS becomes
                    ' the row's code and its linked order is looked up. The machine state stays
                    ' generic stop, while CodeTRSClient keeps the specific code.
                    If BvNveauTravON = False Then
                        If TestVide2(LsMachine(NoMachine).CodeTRSArretNRAVenir) <> "" Then
                            ' This is the same lookup as in ChangeCodeTRS, keyed here on
                            ' CodeTRSArretNRAVenir, with the first match ending the scan.
                            For Cpt01 As Integer = 1 To NbCodeTRS
                                If UCase(LsCodeTRS(Cpt01).CodeTRS) = UCase(LsMachine(NoMachine).CodeTRSArretNRAVenir) Then
                                    If LsCodeTRS(Cpt01).CdeTypeOFLie = "" Then Exit For
                                    If LsCodeTRS(Cpt01).NoOFLie = 0 Then Exit For
                                    CdeTypeOFAvecNRPrisEnCompte = LsCodeTRS(Cpt01).CdeTypeOFLie
                                    NoOFAvecNRPrisEnCompte = LsCodeTRS(Cpt01).NoOFLie
                                    NoOPAvecNRPrisEnCompte = LsCodeTRS(Cpt01).NoOPLie
                                    Exit For
                                End If
                            Next

                            PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSArretNRAVenir
                            PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSArretNRAVenir
                            LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                            LsMachine(NoMachine).CodeTRSClient = LsMachine(NoMachine).CodeTRSArretNRAVenir
                            LsMachine(NoMachine).CodeTRSArretNRAVenir = ""
                        Else
                            PubBDDTable.Enr("CodeTRS") = CodeTRSArret
                            PubBDDTable.Enr("CodeTRSClient") = CodeTRSArret
                            LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                            LsMachine(NoMachine).CodeTRSClient = CodeTRSArret
                        End If
                    Else
                        If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                            PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                            PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                        Else
                            PubBDDTable.Enr("CodeTRS") = CodeTRSArret
                            PubBDDTable.Enr("CodeTRSClient") = CodeTRSArret
                        End If
                        LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                        LsMachine(NoMachine).CodeTRSClient = CodeTRSArret
                    End If
                    PubBDDTable.Enr("TravailEnCourON") = False
                    ' Ending production clears TravailNRPrisEnCompte on the machine, whichever
                    ' stop code was chosen.
                    LsMachine(NoMachine).TravailNRPrisEnCompte = False

                Case "EnregistreARRETNRSuiteARRET"
                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                    LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")
                    If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                        PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                        PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                    Else
                        ' CodeTRSAvtArNor, saved by ChangeCodeTRS, is restored on the new row and
                        ' then cleared. The machine counts as accounted again through
                        ' TravailNRPrisEnCompte.
                        If LsMachine(NoMachine).CodeTRSAvtArNor <> "" Then
                            PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSAvtArNor
                            PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSAvtArNor
                            LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                            LsMachine(NoMachine).CodeTRSClient = LsMachine(NoMachine).CodeTRSAvtArNor
                            LsMachine(NoMachine).TravailNRPrisEnCompte = True
                            LsMachine(NoMachine).CodeTRSAvtArNor = ""

                        Else
                            PubBDDTable.Enr("CodeTRS") = CodeTRSArret
                            PubBDDTable.Enr("CodeTRSClient") = CodeTRSArret
                            LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                            LsMachine(NoMachine).CodeTRSClient = CodeTRSArret
                            PubBDDTable.Enr("TravailEnCourON") = False
                        End If
                    End If
                    PubBDDTable.Enr("TravailEnCourON") = False

                Case "EnregistreARRETSuiteARRETNR"
                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                    LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")
                    ' After an NR stop the machine returns to the normal stop code. CodeTRSMAP is
                    ' not consulted for this action.
                    PubBDDTable.Enr("CodeTRS") = CodeTRSArretNormal
                    PubBDDTable.Enr("CodeTRSClient") = CodeTRSArretNormal
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArretNormal
                    LsMachine(NoMachine).CodeTRSClient = CodeTRSArretNormal
                    PubBDDTable.Enr("TravailEnCourON") = False

                Case "EnregistreARRETSuiteReglage"
                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                    LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")
                    PubBDDTable.Enr("CodeTRS") = CodeTRSArretNormal
                    PubBDDTable.Enr("CodeTRSClient") = CodeTRSArretNormal
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArretNormal
                    LsMachine(NoMachine).CodeTRSClient = CodeTRSArretNormal
                    PubBDDTable.Enr("TravailEnCourON") = False

                    ' Start counters and the Prec counters all take the current end values, so the
                    ' stop row written below starts with 0 pieces.
                    LsMachine(NoMachine).CptMacDeb = LsMachine(NoMachine).CptMacFin
                    LsMachine(NoMachine).CptMacFinPrec = LsMachine(NoMachine).CptMacFin
                    LsMachine(NoMachine).CptConfDeb = LsMachine(NoMachine).CptConfFin
                    LsMachine(NoMachine).CptConfFinPrec = LsMachine(NoMachine).CptConfFin
                    LsMachine(NoMachine).CptNCDeb = LsMachine(NoMachine).CptNCFin
                    LsMachine(NoMachine).CptNCFinPrec = LsMachine(NoMachine).CptNCFin

                Case "EnregistreReglageSuiteARRET"
                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                    LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")
                    If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                        PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                        PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                    Else
                        PubBDDTable.Enr("CodeTRS") = CodeTRSReglage
                        PubBDDTable.Enr("CodeTRSClient") = CodeTRSReglage
                    End If
                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage
                    LsMachine(NoMachine).CodeTRSClient = CodeTRSReglage
                    PubBDDTable.Enr("TravailEnCourON") = False
            End Select
            ' Counters are written after the action branch, so the reset done for
            ' EnregistreARRETSuiteReglage shows in the row.
            PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
            PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
            LsMachine(NoMachine).LsDispoMac(PubNoJourPlanEnJour).TravailON = True

            ' With a linked order found in the FinProd branch, MajOF runs on the old order, the
            ' old order is saved through NoOFLieTRSEnregistreNoOFAvant, and OfOPActu then
            ' switches. The order columns written below therefore carry the linked order.
            If NoOFAvecNRPrisEnCompte <> 0 Then
                If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                NoOFLieTRSEnregistreNoOFAvant(NoMachine, LsMachine(NoMachine).OfOPActu.CodeTypeOF, LsMachine(NoMachine).OfOPActu.NoOF, LsMachine(NoMachine).OfOPActu.NoLancementOF, LsMachine(NoMachine).OfOPActu.NoOP)
                LsMachine(NoMachine).OfOPActu.CodeTypeOF = CdeTypeOFAvecNRPrisEnCompte
                LsMachine(NoMachine).OfOPActu.NoOF = NoOFAvecNRPrisEnCompte
                LsMachine(NoMachine).OfOPActu.NoLancementOF = 0
                LsMachine(NoMachine).OfOPActu.NoOP = NoOPAvecNRPrisEnCompte

            Else
                ' Without a linked order, the recap is updated only when BvNveauTravON is False.
                If BvNveauTravON = False Then
                    If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")
                End If
            End If
            PubBDDTable.Enr("CodeTypeOF") = LsMachine(NoMachine).OfOPActu.CodeTypeOF
            PubBDDTable.Enr("NoOF") = LsMachine(NoMachine).OfOPActu.NoOF
            PubBDDTable.Enr("NoLancement") = LsMachine(NoMachine).OfOPActu.NoLancementOF
            PubBDDTable.Enr("NoOP") = TestVideL(LsMachine(NoMachine).OfOPActu.NoOP)
            PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
            PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
            PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
            PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin

            '------------------------------------------------------------------------------------------------------------------------
            ' NbPceRegl
            '------------------------------------------------------------------------------------------------------------------------
            If LsMachine(NoMachine).ReglageEnCour = True Then
                PubBDDTable.Enr("NbPceRegl") =
                    (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                    (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
            End If
            '------------------------------------------------------------------------------------------------------------------------
            ' NbPceConf
            '------------------------------------------------------------------------------------------------------------------------
            PubBDDTable.Enr("NbPceConf") =
                PubBDDTable.Enr("CptPceConfFin") -
                PubBDDTable.Enr("CptPceConfDeb")
            '------------------------------------------------------------------------------------------------------------------------
            ' NbPceNonConf
            '------------------------------------------------------------------------------------------------------------------------
            PubBDDTable.Enr("NbPceNonConf") = PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb")

            LsMachine(NoMachine).CompteurAEnrON = False
            PubBDDTable.Enr("DateHeureCreat") = Now

            PubBDDTable.Enr("NbPceDemSpecif") = TestVideL(LsMachine(NoMachine).NbPieceDemarrageSpecif)

            PubBDDTable.Enr("TpsEnHeureT") = 0

            PubBDDTable.Enr("CodeAjout") = "AjEnr"
            Call EnregistreMessageUDPDansBDDAjoutChpObli(PubBDDTable, NoMachine)

            Call BDDAccessAjouteEnregistrement(PubBDDTable, True)
            If LsMachine(NoMachine).CptPointDynamique = -1 Then Call BDDAccessRafraichirLesIndex(PubBDDTable)

            ' The new row is marked unchanged by AcceptChanges on the index assigned at the top of
            ' this block.
            PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique).AcceptChanges()

            ' Création du fichier texte de la semaine
            Call ConnexionGPOuERPCreatFicTexteSuivi(NoMachine, False, Nothing)

        Else
            ' With no row to open, an existing row is updated or closed. A machine without an open
            ' row gets nothing here.
            If LsMachine(NoMachine).CptPointDynamique <> -1 Then
                Call EnregistreMessageUDPDansBDDScindeTempsSiEnrHeureFin(NoMachine, PubBDDTable)
                PubBDDTable.Enr = PubBDDTable.Table.Rows(LsMachine(NoMachine).CptPointDynamique)
                Select Case TypeAction

                    Case "EnrProd" '--------------------------------------------------------------------------------------------
                        ' EnrProd refreshes the open row's counters, piece counts and running
                        ' duration up to Now, with no end time or CodeMAJ. MajOF then runs with
                        ' False.
                        PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                        PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                        PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                        PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                        PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                        PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceRegl
                        '------------------------------------------------------------------------------------------------------------------------
                        If LsMachine(NoMachine).ReglageEnCour = True Then
                            PubBDDTable.Enr("NbPceRegl") =
                                (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                                (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                        End If
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceConf
                        '------------------------------------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("NbPceConf") =
                            PubBDDTable.Enr("CptPceConfFin") -
                            PubBDDTable.Enr("CptPceConfDeb")
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceNonConf
                        '------------------------------------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("NbPceNonConf") =
                            PubBDDTable.Enr("CptPceNonConfFin") -
                            PubBDDTable.Enr("CptPceNonConfDeb")
                        LsMachine(NoMachine).LsDispoMac(PubNoJourPlanEnJour).TravailON = True
                        PubBDDTable.Enr("TpsEnHeureT") =
                            RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), Now) / 3600
                        Call BDDAccessModifieEnregistrement(PubBDDTable, False)
                        If MAJTbOFRecapRoutine(NoMachine, "MajOF", False) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                    ' FinProd and FinEtSoldeOP21 close the open row and open its successor in the
                    ' same call, so on this path the machine ends the call with a row open.
                    Case "FinProd", "FinEtSoldeOP21" '--------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                        PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin

                        ' The end time of a production period is chosen here. With
                        ' PubPrdreHCourSiArret set it is always DateHCour. Otherwise the last
                        ' report from the machine is used when it falls on the same calendar day
                        ' and within 15 minutes of now. Example: last report 10:02, now 10:12,
                        ' difference 10, so the row ends at 10:02. Last report 09:40, difference
                        ' 32, so the row ends at DateHCour. DateDiff counts whole minutes
                        ' elapsed, so 14 min 59 s still counts as 14. Math.Abs lets a
                        ' report time slightly ahead of now qualify as well.
                        If PubPrdreHCourSiArret Then
                            PubBDDTable.Enr("DateHeureFin") = DateHCour
                        Else
                            If Now.Date <> LsMachine(NoMachine).DateHeureDerniereInfo.Date Then
                                PubBDDTable.Enr("DateHeureFin") = DateHCour
                            Else
                                If Math.Abs(DateDiff(DateInterval.Minute, Now, LsMachine(NoMachine).DateHeureDerniereInfo)) < 15 Then
                                    PubBDDTable.Enr("DateHeureFin") = LsMachine(NoMachine).DateHeureDerniereInfo
                                Else
                                    PubBDDTable.Enr("DateHeureFin") = DateHCour
                                End If
                            End If
                        End If
                        PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                        PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin
                        PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                        PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceRegl
                        '------------------------------------------------------------------------------------------------------------------------
                        If LsMachine(NoMachine).ReglageEnCour = True Then
                            PubBDDTable.Enr("NbPceRegl") =
                                (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                                (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                        End If
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceConf
                        '------------------------------------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("NbPceConf") =
                            TestVideL(PubBDDTable.Enr("CptPceConfFin")) -
                            TestVideL(PubBDDTable.Enr("CptPceConfDeb"))
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceNonConf
                        '------------------------------------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("NbPceNonConf") =
                            TestVideL(PubBDDTable.Enr("CptPceNonConfFin")) -
                            TestVideL(PubBDDTable.Enr("CptPceNonConfDeb"))
                        LsMachine(NoMachine).LsDispoMac(PubNoJourPlanEnJour).TravailON = True
                        PubBDDTable.Enr("TpsEnHeureT") =
                            RenvoiNbSeconde(PubBDDTable.Enr("DateHeureDebut"), PubBDDTable.Enr("DateHeureFin")) / 3600

                        ' CodeMAJ tells the two actions apart: FnPr1 for FinEtSoldeOP21 and FnPr
                        ' for FinProd.
                        Select Case TypeAction
                            Case "FinEtSoldeOP21"
                                PubBDDTable.Enr("CodeMAJ") = "FnPr1"
                            Case Else
                                PubBDDTable.Enr("CodeMAJ") = "FnPr"
                        End Select
                        Call EnregistreMessageUDPDansBDDMAJDonneRoutine20(NoMachine, PubBDDTable.Enr)
                        Call BDDAccessModifieEnregistrement(PubBDDTable, True)
                        If MAJTbOFRecapRoutine(NoMachine, "MajOF", True) = False Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la mise à jour du récap OF (MajOF)")

                        ' With a new order, ClotureOF is called after MajOF has run on the order
                        ' just ended.
                        If BvNveauTravON Then
                            If Not (MAJTbOFRecapRoutine(NoMachine, "ClotureOF", True)) Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans la cloture du récap OF")
                        End If

                        ' Modif le 09/10/2014
                        '    Il faut vérifer à un code TRS normal avant de déclancher le blocage. Condition ajoutée sur la commande de blocage (codeTRSArretNRAVenir =  "")
                        If LsMachine(NoMachine).ReglageEnCour = False Then
                            ' A machine not in setting, with an IP address and a relay number
                            ' above 0, gets BLOCAGE queued at the end of production and
                            ' BloqEnCourON set, and NbCycleSurBloq restarts at 0.
                            If LsMachine(NoMachine).AdresseIP <> "" Then
                                If LsMachine(NoMachine).NoRelaisBlocage > 0 Then
                                    If LsMachine(NoMachine).CodeTRSArretNRAVenir = "" Then
                                        Call AjouteMessageUDPEnvoi(NoMachine, "BLOCAGE")
                                        LsMachine(NoMachine).BloqEnCourON = True
                                        LsMachine(NoMachine).NbCycleSurBloq = 0
                                    End If
                                End If
                            End If
                        End If

                        'Modif le 05/11/2018
                        PubBDDTable.Enr = PubBDDTable.Table.NewRow
                        ' The successor row takes the next CompteurInfo and the next index, and
                        ' the machine is pointed at that index at once.
                        CptPointageMax += 1
                        PubCptPointDynamiqueMax += 1
                        PubBDDTable.Enr("CompteurInfo") = CptPointageMax
                        LsMachine(NoMachine).CptPointDynamique = PubCptPointDynamiqueMax
                        PubBDDTable.Enr("CodeOperation") = "INJ"
                        PubBDDTable.Enr("CodeMachine") = CodeMachineAMAJ


                        ' The successor's start time is DateHCour for a new order or with
                        ' PubPrdreHCourSiArret set. Otherwise the same 15-minute test as for the
                        ' end time applies, so in the usual case the successor begins where the
                        ' closed row ended.
                        If BvNveauTravON Then
                            PubBDDTable.Enr("DateHeureDebut") = DateHCour
                        ElseIf PubPrdreHCourSiArret Then
                            PubBDDTable.Enr("DateHeureDebut") = DateHCour
                        Else
                            If Now.Date <> LsMachine(NoMachine).DateHeureDerniereInfo.Date Then
                                PubBDDTable.Enr("DateHeureDebut") = DateHCour
                            Else
                                If Math.Abs(DateDiff(DateInterval.Minute, Now, LsMachine(NoMachine).DateHeureDerniereInfo)) < 15 Then
                                    PubBDDTable.Enr("DateHeureDebut") = LsMachine(NoMachine).DateHeureDerniereInfo
                                Else
                                    PubBDDTable.Enr("DateHeureDebut") = DateHCour
                                End If
                            End If
                        End If

                        ' The machine keeps the start time actually written, which may be the last
                        ' report time rather than DateHCour.
                        LsMachine(NoMachine).DateHeureDebut = PubBDDTable.Enr("DateHeureDebut")

                        ' The machine counter restarts from the end value, so the new row begins
                        ' with CompteurMachineDebut equal to CompteurMachine.
                        LsMachine(NoMachine).CptMacDeb = LsMachine(NoMachine).CptMacFin
                        PubBDDTable.Enr("CompteurMachineDebut") = LsMachine(NoMachine).CptMacDeb
                        PubBDDTable.Enr("CompteurMachine") = LsMachine(NoMachine).CptMacFin
                        If BvNveauTravON Then

                            ' FinEtSoldeOP21 with a new order starts the successor in the state
                            ' named by CodeTRSNouveau, ends any setting and clears both pending
                            ' codes.
                            If TypeAction = "FinEtSoldeOP21" Then
                                PubBDDTable.Enr("TravailEnCourON") = True

                                LsMachine(NoMachine).ReglageEnCour = False
                                LsMachine(NoMachine).CodeTRSEnCour = LsMachine(NoMachine).CodeTRSNouveau
                                LsMachine(NoMachine).CodeTRSClient = LsMachine(NoMachine).CodeTRSNouveau

                                LsMachine(NoMachine).CodeTRSNouveau = ""
                                LsMachine(NoMachine).CodeTRSArretNRAVenir = ""

                                PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSEnCour
                                PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSEnCour
                            Else

                                ' FinProd with a new order opens a setting row when ReglageEnCour
                                ' is on and a work row otherwise. CodeTRSMAP can only override the
                                ' work code.
                                If LsMachine(NoMachine).ReglageEnCour = True Then
                                    PubBDDTable.Enr("CodeTRS") = CodeTRSReglage
                                    PubBDDTable.Enr("CodeTRSClient") = CodeTRSReglage
                                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage
                                    LsMachine(NoMachine).CodeTRSClient = CodeTRSReglage
                                    PubBDDTable.Enr("TypePointageEnCour") = 1
                                Else
                                    If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                                        PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                                        PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                                    Else
                                        PubBDDTable.Enr("CodeTRS") = CodeTRSTravail
                                        PubBDDTable.Enr("CodeTRSClient") = CodeTRSTravail
                                    End If
                                    LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail
                                    LsMachine(NoMachine).CodeTRSClient = CodeTRSTravail
                                End If
                                PubBDDTable.Enr("TravailEnCourON") = True
                            End If
                        Else

                            ' Without a new order the successor is a stop row. A pending NR stop
                            ' code is used and its linked order looked up, as in the opening
                            ' block; otherwise CodeTRSMAP or the generic stop code applies.
                            If TestVide2(LsMachine(NoMachine).CodeTRSArretNRAVenir) <> "" Then
                                For Cpt01 As Integer = 1 To NbCodeTRS
                                    If UCase(LsCodeTRS(Cpt01).CodeTRS) = UCase(LsMachine(NoMachine).CodeTRSArretNRAVenir) Then
                                        If LsCodeTRS(Cpt01).CdeTypeOFLie = "" Then Exit For
                                        If LsCodeTRS(Cpt01).NoOFLie = 0 Then Exit For
                                        CdeTypeOFAvecNRPrisEnCompte = LsCodeTRS(Cpt01).CdeTypeOFLie
                                        NoOFAvecNRPrisEnCompte = LsCodeTRS(Cpt01).NoOFLie
                                        NoOPAvecNRPrisEnCompte = LsCodeTRS(Cpt01).NoOPLie
                                        Exit For
                                    End If
                                Next

                                PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSArretNRAVenir
                                PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSArretNRAVenir
                                LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                                LsMachine(NoMachine).CodeTRSClient = LsMachine(NoMachine).CodeTRSArretNRAVenir

                                LsMachine(NoMachine).CodeTRSArretNRAVenir = ""
                            Else
                                If LsMachine(NoMachine).CodeTRSMAP <> "" Then
                                    PubBDDTable.Enr("CodeTRS") = LsMachine(NoMachine).CodeTRSMAP
                                    PubBDDTable.Enr("CodeTRSClient") = LsMachine(NoMachine).CodeTRSMAP
                                Else
                                    PubBDDTable.Enr("CodeTRS") = CodeTRSArret
                                    PubBDDTable.Enr("CodeTRSClient") = CodeTRSArret
                                End If
                                LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                                LsMachine(NoMachine).CodeTRSClient = CodeTRSArret
                            End If
                            PubBDDTable.Enr("TravailEnCourON") = False
                            LsMachine(NoMachine).TravailNRPrisEnCompte = False
                        End If

                        ' A new order is promoted from OfOPAVen to OfOPActu and OfOPAVen is
                        ' emptied. Otherwise a linked order found above replaces OfOPActu after
                        ' the old one has been saved.
                        If BvNveauTravON Then
                            LsMachine(NoMachine).OfOPActu.CodeTypeOF = LsMachine(NoMachine).OfOPAVen.CodeTypeOF
                            LsMachine(NoMachine).OfOPActu.NoOF = LsMachine(NoMachine).OfOPAVen.NoOF
                            LsMachine(NoMachine).OfOPActu.NoLancementOF = LsMachine(NoMachine).OfOPAVen.NoLancementOF
                            LsMachine(NoMachine).OfOPActu.NoOP = LsMachine(NoMachine).OfOPAVen.NoOP

                            LsMachine(NoMachine).OfOPAVen.CodeTypeOF = ""
                            LsMachine(NoMachine).OfOPAVen.NoOF = 0
                            LsMachine(NoMachine).OfOPAVen.NoLancementOF = 0
                            LsMachine(NoMachine).OfOPAVen.NoOP = 0
                        Else
                            If NoOFAvecNRPrisEnCompte <> 0 Then
                                NoOFLieTRSEnregistreNoOFAvant(NoMachine, LsMachine(NoMachine).OfOPActu.CodeTypeOF, LsMachine(NoMachine).OfOPActu.NoOF, LsMachine(NoMachine).OfOPActu.NoLancementOF, LsMachine(NoMachine).OfOPActu.NoOP)
                                LsMachine(NoMachine).OfOPActu.CodeTypeOF = CdeTypeOFAvecNRPrisEnCompte
                                LsMachine(NoMachine).OfOPActu.NoOF = NoOFAvecNRPrisEnCompte
                                LsMachine(NoMachine).OfOPActu.NoLancementOF = 0
                                LsMachine(NoMachine).OfOPActu.NoOP = NoOPAvecNRPrisEnCompte
                                PubBDDTable.Enr("CodeTypeOF") = CdeTypeOFAvecNRPrisEnCompte
                                PubBDDTable.Enr("NoOF") = NoOFAvecNRPrisEnCompte
                                PubBDDTable.Enr("NoOP") = TestVideL(NoOPAvecNRPrisEnCompte)
                            End If
                        End If
                        ' Whichever branch ran, the order columns are then written from OfOPActu.
                        PubBDDTable.Enr("CodeTypeOF") = LsMachine(NoMachine).OfOPActu.CodeTypeOF
                        PubBDDTable.Enr("NoOF") = LsMachine(NoMachine).OfOPActu.NoOF
                        PubBDDTable.Enr("NoOP") = TestVideL(LsMachine(NoMachine).OfOPActu.NoOP)

                        ' Start counters take the end values, so the successor's NbPceConf and
                        ' NbPceNonConf come out as 0: a CptConfFin of 480 gives 480 - 480 = 0.
                        LsMachine(NoMachine).CptConfDeb = LsMachine(NoMachine).CptConfFin
                        LsMachine(NoMachine).CptConfFin = LsMachine(NoMachine).CptConfFin
                        PubBDDTable.Enr("CptPceConfDeb") = LsMachine(NoMachine).CptConfDeb
                        PubBDDTable.Enr("CptPceConfFin") = LsMachine(NoMachine).CptConfFin

                        LsMachine(NoMachine).CptNCDeb = LsMachine(NoMachine).CptNCFin
                        LsMachine(NoMachine).CptNCFin = LsMachine(NoMachine).CptNCFin
                        PubBDDTable.Enr("CptPceNonConfDeb") = LsMachine(NoMachine).CptNCDeb
                        PubBDDTable.Enr("CptPceNonConfFin") = LsMachine(NoMachine).CptNCFin

                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceRegl
                        '------------------------------------------------------------------------------------------------------------------------
                        If LsMachine(NoMachine).ReglageEnCour = True Then
                            PubBDDTable.Enr("NbPceRegl") =
                            (PubBDDTable.Enr("CptPceConfFin") - PubBDDTable.Enr("CptPceConfDeb")) +
                            (PubBDDTable.Enr("CptPceNonConfFin") - PubBDDTable.Enr("CptPceNonConfDeb"))
                        End If
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceConf
                        '------------------------------------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("NbPceConf") =
                        PubBDDTable.Enr("CptPceConfFin") -
                        PubBDDTable.Enr("CptPceConfDeb")
                        '------------------------------------------------------------------------------------------------------------------------
                        ' NbPceNonConf
                        '------------------------------------------------------------------------------------------------------------------------
                        PubBDDTable.Enr("NbPceNonConf") =
                        PubBDDTable.Enr("CptPceNonConfFin") -
                        PubBDDTable.Enr("CptPceNonConfDeb")

                        PubBDDTable.Enr("DateHeureCreat") = Now

                        PubBDDTable.Enr("NbPceDemSpecif") = TestVideL(LsMachine(NoMachine).NbPieceDemarrageSpecif)

                        PubBDDTable.Enr("TpsEnHeureT") = 0

                        ' CodeAjout FnPr marks successor rows from both FinProd and
                        ' FinEtSoldeOP21, while CodeMAJ above tells them apart.
                        PubBDDTable.Enr("CodeAjout") = "FnPr"
                        Call EnregistreMessageUDPDansBDDAjoutChpObli(PubBDDTable, NoMachine)

                        Call BDDAccessAjouteEnregistrement(PubBDDTable, True)

                        ' AjouteOF is called for a new order and MajOF otherwise, after the
                        ' successor row has been added.
                        If BvNveauTravON Then
                            If Not (MAJTbOFRecapRoutine(NoMachine, "AjouteOF", True)) Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans l'ouverture du récap OF (AjouteOF)")
                        Else
                            If Not (MAJTbOFRecapRoutine(NoMachine, "MajOF", False)) Then Call EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.EnregistreMessageUDPDansBDD - Problème dans l'ouverture du récap OF (MajOF)")
                        End If


                        ' Création du fichier texte de la semaine
                        Call ConnexionGPOuERPCreatFicTexteSuivi(NoMachine, False, Nothing)

                End Select
            End If
        End If

        ' Reached by every machine action, unknown names included, so all of them return True.
        EnregistreMessageUDPDansBDD = True

FinEnregistre:
        ExecuterMinuteriePrinON = True

    End Function

End Module
