' Applies one action from a production exchange file to a machine's in-memory state and records
' the matching events. Two actions are recognised: "CHGTOF" starts a new order and operation on a
' machine, and "CHCTRS" changes the machine's current code. Both actions look up the machine's
' slot in LsMachine through VerifieLsMachine, update that entry, call EnregistreMessageUDPDansBDD
' with an event name, and finish by calling ConnexionGPOuERPCreatFicTexteSuivi. The caller learns
' through ByRef flags whether the source file should be archived and which machine slot was used.
' FichierDansDossier keeps the optional file deletion inside the exchange folder.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System
Imports System.Data.OleDb
Partial Module Module_GestionTRS

    ''' <summary>
    ''' The action name is compared in upper case, so "chgtof" also matches; any other action does
    ''' nothing. BrArcFicON is only ever set to True here, never cleared. BrNoMachine returns the
    ''' machine slot, and BrNbMachineMax is raised when a machine was added.
    ''' </summary>
    Public Sub TraiteFichierEchangeGPAOTRSRoutineMarchePas(ByVal BvActAReal As String, ByVal BvCodeMachine As String, ByVal BvCodeTRS As String, ByVal BvCodeTypeOF As String, ByVal BvNoOF As Integer, ByVal BvNoOP As Integer, ByVal BvOrigineAct As String, ByRef BrArcFicON As Boolean,
                                                           ByVal BvNbPieceEnMemeTemps As Integer, ByVal BvNbSecondeDecl As Short, ByVal BvNomFicASup As String, ByRef BrNoMachine As Short, ByRef BrNbMachineMax As Short, ByVal BvNbPieceDemarrage As Short, ByVal BvNePasPasserEnReglON As Boolean, ByVal BvPassageAutoEnRegl As Boolean, ByVal BvCodeTRSReglageLoc As String)

        Dim RepTraitARepAnoEntree As Boolean
        ' Errors are trapped only when the global switch is on; otherwise they propagate to the
        ' caller.
        If PubComInterceptionErrON Then
            On Error GoTo GestionErr
        End If
        Dim CdarrFinProd As Boolean
        ' Never filled in, so the tracking-file calls at the end of each branch receive the
        ' structure's default value.
        Dim StParDefautVide As Module_Aide.PubStParCFTS
        Dim RapportGPAO As TypeDonneeGPouERP
        RapportGPAO = Nothing
        Select Case UCase(BvActAReal)
            Case "CHGTOF"
                ' An order needs a machine code, an order type and a non-zero order number; a zero
                ' operation number is still accepted.
                If String.IsNullOrEmpty(BvCodeMachine) OrElse String.IsNullOrEmpty(BvCodeTypeOF) OrElse BvNoOF = 0 Then
                    Exit Sub
                End If
                BrNoMachine = VerifieLsMachine(BvCodeMachine, 3, 0, "", 0, 0, 0, 0)
                ' A machine count above the caller's recorded maximum means the lookup just added
                ' a new machine, so the duplicate check only runs for machines that were already
                ' known.
                If BrNbMachineMax >= NbMachine Then
                    ' A counter of -1 skips the check. The same marker later decides whether the
                    ' order goes straight into OfOPActu.
                    If LsMachine(BrNoMachine).CptPointDynamique <> -1 Then
                        ' The order type is compared without case, but the order and operation
                        ' numbers must match exactly. A match is logged, the file is marked for
                        ' archiving and nothing else changes.
                        If UCase(LsMachine(BrNoMachine).OfOPActu.CodeTypeOF) = UCase(BvCodeTypeOF) Then
                            If LsMachine(BrNoMachine).OfOPActu.NoOF = BvNoOF Then
                                If LsMachine(BrNoMachine).OfOPActu.NoOP = BvNoOP Then
                                    EnregistreLesLogSuiviJour(BvCodeMachine, "ERREUR", BvOrigineAct & " - Opération déjà lancée!")
                                    RepTraitARepAnoEntree = True
                                    BrArcFicON = True
                                End If
                            End If
                        End If
                    End If
                End If
                If RepTraitARepAnoEntree Then
                    Exit Sub
                End If
                ' When the caller gives no declared seconds, the ERP is queried and a positive
                ' NbSecArretTRS is used instead. Because the parameter is ByVal, only this call
                ' sees the new value. For example, a declared 0 with a reported 120 gives 120.
                If BvNbSecondeDecl = 0 Then
                    RapportGPAO = ConnexionGPouERPInterroge(BvCodeTypeOF, BvNoOF, BvCodeMachine, BvNoOP)
                    If RapportGPAO.DonneeOK Then
                        If RapportGPAO.NbSecArretTRS > 0 Then
                            If BvNbSecondeDecl = 0 Then
                                BvNbSecondeDecl = RapportGPAO.NbSecArretTRS
                            End If
                        End If
                    End If
                End If
                If BvNbPieceDemarrage = 0 Then
                    LsMachine(BrNoMachine).NbPieceDemarrageSpecif = 0
                Else
                    LsMachine(BrNoMachine).NbPieceDemarrageSpecif = BvNbPieceDemarrage
                End If
                ' Zero is treated as one piece at a time, so 0 gives 1 and 4 gives 4.
                If BvNbPieceEnMemeTemps = 0 Then
                    LsMachine(BrNoMachine).NbPieceEnMemeTps = 1
                Else
                    LsMachine(BrNoMachine).NbPieceEnMemeTps = BvNbPieceEnMemeTemps
                End If

                ' New-machine path. The code is written into slot NbMachine, and the order is
                ' written directly as the current one.
                If BrNbMachineMax < NbMachine Then
                    BrNbMachineMax = NbMachine
                    LsMachine(NbMachine).CodeMachine = BvCodeMachine
                    LsMachine(BrNoMachine).OfOPActu.CodeTypeOF = BvCodeTypeOF
                    LsMachine(BrNoMachine).OfOPActu.NoOF = BvNoOF
                    LsMachine(BrNoMachine).OfOPActu.NoOP = TestVideL(BvNoOP)
                    ' Set-up mode is chosen by priority. "Never set up" beats "auto set-up".
                    ' Without a local set-up code, the incoming code must equal CodeTRSReglage,
                    ' ignoring case, and any other code leaves set-up off. Any non-empty local
                    ' set-up code forces set-up on. The set-up start time is stamped only on the
                    ' code-match and local-code paths.
                    If BvNePasPasserEnReglON Then
                        LsMachine(BrNoMachine).ReglageEnCour = False
                    ElseIf BvPassageAutoEnRegl Then
                        LsMachine(BrNoMachine).ReglageEnCour = True
                    ElseIf String.IsNullOrEmpty(BvCodeTRSReglageLoc) = True Then
                        LsMachine(BrNoMachine).ReglageEnCour = False
                        If String.IsNullOrEmpty(BvCodeTRS) Then
                            LsMachine(BrNoMachine).ReglageEnCour = False
                        Else
                            If UCase(BvCodeTRS) = UCase(CodeTRSReglage) Then
                                LsMachine(BrNoMachine).ReglageEnCour = True
                                LsMachine(BrNoMachine).DateHeureDebPieceReglage = Now
                            End If
                        End If
                    Else
                        LsMachine(BrNoMachine).ReglageEnCour = True
                        LsMachine(BrNoMachine).DateHeureDebPieceReglage = Now
                    End If
                    ' The launch number is the two-digit year, month and day read as one number,
                    ' so every launch on the same day shares it.
                    LsMachine(BrNoMachine).OfOPActu.NoLancementOF = CLng(Format(Now, "yyMMdd"))

                    ' The declared seconds are passed here, before NbSecondeMachineSpecif is
                    ' updated just below.
                    EnregistreMessageUDPDansBDD(BrNoMachine, "EnrProd", False, BvNbSecondeDecl, Date.MinValue, Date.MinValue)
                    LsMachine(BrNoMachine).FinProdAEnrON = True
                    LsMachine(BrNoMachine).DateHeureDerniereInfo = Now
                    If BvNbSecondeDecl = 0 Then
                        LsMachine(BrNoMachine).NbSecondeMachineSpecif = 0
                    Else
                        LsMachine(BrNoMachine).NbSecondeMachineSpecif = BvNbSecondeDecl
                    End If
                Else
                    ' Same set-up priority as for a new machine, applied to an existing machine.
                    If BvNePasPasserEnReglON Then
                        LsMachine(BrNoMachine).ReglageEnCour = False
                    ElseIf BvPassageAutoEnRegl Then
                        LsMachine(BrNoMachine).ReglageEnCour = True
                    ElseIf String.IsNullOrEmpty(BvCodeTRSReglageLoc) = True Then
                        LsMachine(BrNoMachine).ReglageEnCour = False
                        If String.IsNullOrEmpty(BvCodeTRS) Then
                            LsMachine(BrNoMachine).ReglageEnCour = False
                        Else
                            If UCase(BvCodeTRS) = UCase(CodeTRSReglage) Then
                                LsMachine(BrNoMachine).ReglageEnCour = True
                                LsMachine(BrNoMachine).DateHeureDebPieceReglage = Now
                            End If
                        End If
                    Else
                        LsMachine(BrNoMachine).ReglageEnCour = True
                        LsMachine(BrNoMachine).DateHeureDebPieceReglage = Now
                    End If

                    ' The link between the order and the code is reset before either order slot is
                    ' written.
                    NoOFLieTRSRAZ(BrNoMachine)
                    ' With the -1 marker, the new order replaces the current one and an "EnrProd"
                    ' event is recorded with 0 seconds. Otherwise it is queued in OfOPAVen and a
                    ' "FinProd" event is recorded with its flag set to True.
                    If LsMachine(BrNoMachine).CptPointDynamique = -1 Then
                        LsMachine(BrNoMachine).OfOPActu.CodeTypeOF = BvCodeTypeOF
                        LsMachine(BrNoMachine).OfOPActu.NoOF = BvNoOF
                        LsMachine(BrNoMachine).OfOPActu.NoLancementOF = CLng(Format(Now, "yyMMdd"))
                        LsMachine(BrNoMachine).OfOPActu.NoOP = TestVideL(BvNoOP)
                        If BvNbSecondeDecl = 0 Then
                            LsMachine(BrNoMachine).NbSecondeMachineSpecif = 0
                        Else
                            LsMachine(BrNoMachine).NbSecondeMachineSpecif = BvNbSecondeDecl
                        End If
                        EnregistreMessageUDPDansBDD(BrNoMachine, "EnrProd", False, 0, Date.MinValue, Date.MinValue)
                        LsMachine(BrNoMachine).FinProdAEnrON = True
                        LsMachine(BrNoMachine).DateHeureDerniereInfo = Now
                        If BvNbSecondeDecl = 0 Then
                            LsMachine(BrNoMachine).NbSecondeMachineSpecif = 0
                        Else
                            LsMachine(BrNoMachine).NbSecondeMachineSpecif = BvNbSecondeDecl
                        End If
                    Else
                        LsMachine(BrNoMachine).OfOPAVen.CodeTypeOF = BvCodeTypeOF
                        LsMachine(BrNoMachine).OfOPAVen.NoOF = BvNoOF
                        LsMachine(BrNoMachine).OfOPAVen.NoLancementOF = CLng(Format(Now, "yyMMdd"))
                        LsMachine(BrNoMachine).OfOPAVen.NoOP = TestVideL(BvNoOP)
                        If BvNbSecondeDecl = 0 Then
                            LsMachine(BrNoMachine).NbSecondeMachineSpecif = 0
                        Else
                            LsMachine(BrNoMachine).NbSecondeMachineSpecif = BvNbSecondeDecl
                        End If

                        EnregistreMessageUDPDansBDD(BrNoMachine, "FinProd", True, 0, Date.MinValue, Date.MinValue)
                        LsMachine(BrNoMachine).FinProdAEnrON = True
                        LsMachine(BrNoMachine).DateHeureDerniereInfo = Now
                    End If
                End If
                ' All CHGTOF paths end here. The current end counters are copied into the
                ' previous-end fields as a new baseline. The per-order piece totals, the order
                ' start time and the hour accumulators are reset.
                LsMachine(BrNoMachine).NbPieceReglageDeSuite = 0
                LsMachine(BrNoMachine).CptMacFinPrec = LsMachine(BrNoMachine).CptMacFin
                LsMachine(BrNoMachine).CptConfFinPrec = LsMachine(BrNoMachine).CptConfFin
                LsMachine(BrNoMachine).CptNCFinPrec = LsMachine(BrNoMachine).CptNCFin
                LsMachine(BrNoMachine).NbPceConfCum = 0
                LsMachine(BrNoMachine).NbPceNonConfCum = 0
                LsMachine(BrNoMachine).NbPceReglCum = 0
                LsMachine(BrNoMachine).DateHeureDebOF = Now
                LsMachine(BrNoMachine).TpsTotEnHSurOF = 0
                LsMachine(BrNoMachine).TpsDPRODEnHSurOF = 0
                LsMachine(BrNoMachine).TpsARRETEnHSurOF = 0
                LsMachine(BrNoMachine).TpsREGLEnHSurOF = 0
                LsMachine(BrNoMachine).TpsReg01EnHSurOF = 0
                ConnexionGPOuERPCreatFicTexteSuivi(BrNoMachine, False, StParDefautVide)

            Case "CHCTRS"
                ' A code change needs both a machine code and a code, and a slot index of zero or
                ' below abandons it silently.
                If String.IsNullOrEmpty(BvCodeMachine) OrElse String.IsNullOrEmpty(BvCodeTRS) Then
                    Exit Sub
                End If
                BrNoMachine = VerifieLsMachine(BvCodeMachine, 3, 0, "", 0, 0, 0, 0)
                If BrNoMachine <= 0 Then
                    Exit Sub
                End If
                ' When blocking is enabled, the change is accepted only if both the order and
                ' operation numbers equal the current ones; the order type is not compared. A
                ' mismatch is logged and archived.
                If PubBloqFicChgtCTRSPasCorOP = True Then
                    RepTraitARepAnoEntree = True
                    If LsMachine(BrNoMachine).OfOPActu.NoOF = BvNoOF Then
                        If LsMachine(BrNoMachine).OfOPActu.NoOP = BvNoOP Then
                            RepTraitARepAnoEntree = False
                        End If
                    End If
                Else
                    RepTraitARepAnoEntree = False
                End If
                If RepTraitARepAnoEntree = True Then
                    EnregistreLesLogSuiviJour(BvCodeMachine, "ERREUR", BvOrigineAct & " - L'opération n'est pas en prod!")
                    BrArcFicON = True
                    Exit Sub
                End If

                ' The code is stored as the new code and as the last code from a file. CodeTRSMAP
                ' is then cleared and refilled only when the code appears in
                ' LsCodeTRSMAP(1..NbCodeTRSMAP). Matching ignores case, stops at the first hit and
                ' stores the upper-case form.
                LsMachine(BrNoMachine).CodeTRSNouveau = BvCodeTRS
                LsMachine(BrNoMachine).DernCdTRSFic = BvCodeTRS
                LsMachine(BrNoMachine).CodeTRSMAP = ""
                If NbCodeTRSMAP > 0 Then
                    For Cpt As Integer = 1 To NbCodeTRSMAP
                        If UCase(BvCodeTRS) = UCase(LsCodeTRSMAP(Cpt)) Then
                            LsMachine(BrNoMachine).CodeTRSMAP = UCase(BvCodeTRS)
                            Exit For
                        End If
                    Next
                End If

                ' Unlike CHGTOF, zero here keeps the machine's current value instead of resetting
                ' it to 1.
                If BvNbPieceEnMemeTemps > 0 Then
                    LsMachine(BrNoMachine).NbPieceEnMemeTps = BvNbPieceEnMemeTemps
                End If

                CdarrFinProd = False
                If PubParamCodeTRSFinProd <> "" Then
                    ' The parameter lists the end-of-production codes separated by "|"; the code
                    ' must equal one of them ("AR" does not match "ARR").
                    If InStr("|" & UCase(PubParamCodeTRSFinProd) & "|", "|" & UCase(BvCodeTRS) & "|") > 0 Then
                        CdarrFinProd = True
                    End If
                End If

                ' For an ordinary code, the change event is always recorded. Set-up starts only
                ' with positive declared seconds, a machine not already in set-up and the
                ' switch-to-set-up option off. That switch also snapshots the end counters and
                ' sets the current code to CodeTRSReglage.
                If CdarrFinProd = False Then
                    EnregistreMessageUDPDansBDD(BrNoMachine, "ChangeCodeTRS", False, 0, Date.MinValue, Date.MinValue)
                    If BvNbSecondeDecl > 0 Then
                        If LsMachine(BrNoMachine).ReglageEnCour = False Then
                            If PubChgtCTrsArrReglON = False Then
                                LsMachine(BrNoMachine).ReglageEnCour = True
                                LsMachine(BrNoMachine).DateHeureDebPieceReglage = Now

                                LsMachine(BrNoMachine).FinProdAEnrON = True
                                LsMachine(BrNoMachine).DateHeureDerniereInfo = Now
                                LsMachine(BrNoMachine).NbSecondeMachineSpecif = BvNbSecondeDecl
                                LsMachine(BrNoMachine).NbPieceReglageDeSuite = 0
                                LsMachine(BrNoMachine).CptMacFinPrec = LsMachine(BrNoMachine).CptMacFin
                                LsMachine(BrNoMachine).CptConfFinPrec = LsMachine(BrNoMachine).CptConfFin
                                LsMachine(BrNoMachine).CptNCFinPrec = LsMachine(BrNoMachine).CptNCFin
                                LsMachine(BrNoMachine).CodeTRSEnCour = CodeTRSReglage
                            End If
                        End If
                    End If


                Else
                    ' At end of production, the queued order is emptied before the
                    ' "FinEtSoldeOP21" event is recorded with its flag set to True.
                    LsMachine(BrNoMachine).OfOPAVen.CodeTypeOF = ""
                    LsMachine(BrNoMachine).OfOPAVen.NoOF = 0
                    LsMachine(BrNoMachine).OfOPAVen.NoLancementOF = 0
                    LsMachine(BrNoMachine).OfOPAVen.NoOP = 0
                    EnregistreMessageUDPDansBDD(BrNoMachine, "FinEtSoldeOP21", True, 0, Date.MinValue, Date.MinValue)

                End If
                ' Every code change that passes the checks marks the file for archiving, whether
                ' or not a file is deleted below.
                BrArcFicON = True

                ' Deletion needs both a file name and a configured exchange folder, and a missing
                ' trailing backslash is added before joining them.
                If Not String.IsNullOrEmpty(BvNomFicASup) Then
                    If Not String.IsNullOrEmpty(DossierEchangeTabletteTRS) Then
                        If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                            BvNomFicASup = DossierEchangeTabletteTRS & BvNomFicASup
                        Else
                            BvNomFicASup = DossierEchangeTabletteTRS & "\" & BvNomFicASup
                        End If
                        ' The delete happens only if the resolved path lies inside the exchange
                        ' folder, so a name that resolves outside it (e.g. through "..\") is skipped.
                        If FichierDansDossier(DossierEchangeTabletteTRS, BvNomFicASup) AndAlso My.Computer.FileSystem.FileExists(BvNomFicASup) Then
                            ' Deletion bypasses the recycle bin, and a dialog appears only when an
                            ' error occurs.
                            My.Computer.FileSystem.DeleteFile(BvNomFicASup,
                                     FileIO.UIOption.OnlyErrorDialogs,
                                     FileIO.RecycleOption.DeletePermanently)
                        End If
                    End If
                End If
                ConnexionGPOuERPCreatFicTexteSuivi(BrNoMachine, False, StParDefautVide)
        End Select
        ' This keeps normal completion out of the handler below.
        Exit Sub
GestionErr:
        ' The log names the module and method plus the error text. The routine then ends, and
        ' ByRef flags keep whatever values they had when the error occurred.
        EnregistreLesLogPrg("ERREUR", System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & " - Erreur suivante : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Returns True only when the file's full path lies strictly inside the folder; invalid paths
    ''' give False.
    ''' </summary>
    Private Function FichierDansDossier(ByVal Dossier As String, ByVal Fichier As String) As Boolean
        Try
            Dim DossierComplet As String = System.IO.Path.GetFullPath(Dossier)
            ' A trailing separator stops a sibling folder from passing as a prefix. For example,
            ' "D:\Ex" becomes "D:\Ex\", which "D:\Ex2\a.txt" does not start with.
            If Not DossierComplet.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                DossierComplet &= System.IO.Path.DirectorySeparatorChar
            End If
            ' GetFullPath resolves relative segments, so "..\" parts are removed before the
            ' comparison.
            Dim FichierComplet As String = System.IO.Path.GetFullPath(Fichier)
            ' The extra-length test rejects the folder path itself, and the prefix test ignores
            ' case.
            Return FichierComplet.Length > DossierComplet.Length AndAlso FichierComplet.StartsWith(DossierComplet, StringComparison.OrdinalIgnoreCase)
        Catch
            ' Any exception while resolving either path counts as outside the folder, so no
            ' deletion happens.
            Return False
        End Try
    End Function

End Module
