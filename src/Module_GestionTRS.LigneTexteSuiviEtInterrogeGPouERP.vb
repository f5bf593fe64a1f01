' Builds display text for one machine from a template, and looks up work order data in a cache
' that is filled from the database when needed. ConnexionGPOuERPCreatFicTexteSuiviCreeUneLigne
' splits the template on "|" and replaces each known token with a value. Values come from the
' machine's state in LsMachine(BvNoMac), from the caller-supplied BrParCreatLngTxtAff, or from
' module-level TRS codes. Any other word is copied through, with ¤ and µ turned into < and >.
' ConnexionGPouERPInterroge searches the 1-based DonneeGPouERP array (NbDonneeGPouERP entries) and
' calls ConnexionGPOuERPInterrogeBDDRoutine at most once per call. If the entry is still not
' found, it appends an entry that holds only the keys.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Sockets


Partial Module Module_GestionTRS

    ''' <summary>
    ''' A token's value is followed by a line break, and most tokens write nothing at all when their
    ''' value is empty or zero, so no blank line appears for them. BrParCreatLngTxtAff is ByRef and
    ''' each piece-count token overwrites its NbPiece, so the caller sees the value from the last
    ''' count token processed. Example: "(CodeMachine)|Texte" gives the machine code and a line
    ''' break, then "Texte" with no line break.
    ''' </summary>
    Public Function ConnexionGPOuERPCreatFicTexteSuiviCreeUneLigne(ByVal BvNoMac As Integer, ByVal BvLignePar As String, ByRef BrParCreatLngTxtAff As PubStParCreatLngTxtAff) As String

        Dim LaChaine As String
        Dim I As Integer
        Dim ParMot As String() = Nothing
        Dim MotDecoup As String
        Dim J As Integer
        Dim TestOK As Boolean

        LaChaine = ""
        ' An empty template or adjacent separators ("||") give empty words; these fall to Case
        ' Else and add nothing.
        ParMot = Split(BvLignePar, "|")
        For I = 0 To UBound(ParMot)

            Select Case ParMot(I)

                Case "(CodeMachine)"
                    LaChaine = LaChaine & LsMachine(BvNoMac).CodeMachine & vbNewLine
                Case "(DesignMachine)"
                    If TestVide2(LsMachine(BvNoMac).NomMachine) = "" Then
                    Else
                        LaChaine = LaChaine & LsMachine(BvNoMac).NomMachine & vbNewLine
                    End If
                Case "(CodeTRS)"
                    ' CodeTRSMAP takes precedence over CodeTRSClient; when both are empty nothing
                    ' is written.
                    If TestVide2(LsMachine(BvNoMac).CodeTRSMAP) <> "" Then
                        LaChaine = LaChaine & LsMachine(BvNoMac).CodeTRSMAP & vbNewLine
                    Else
                        If LsMachine(BvNoMac).CodeTRSClient = "" Then
                        Else
                            LaChaine = LaChaine & LsMachine(BvNoMac).CodeTRSClient & vbNewLine
                        End If
                    End If
                Case "(DesignCodeTRS)"
                    ' NoIpCodeTRS indexes LsCodeTRS; a value of 0 or less writes nothing,
                    ' otherwise the designation is converted to HTML first.
                    If BrParCreatLngTxtAff.NoIpCodeTRS > 0 Then
                        LaChaine = LaChaine & ConvertirTexteEnHTML(TestVide2(LsCodeTRS(BrParCreatLngTxtAff.NoIpCodeTRS).DesignCodeTRS)) & vbNewLine
                    End If
                Case "(DateHeureDebut)"
                    ' Written unconditionally, with no check that DateHeureDebut has been set.
                    LaChaine = LaChaine & Format(LsMachine(BvNoMac).DateHeureDebut, "dd/MM/yyyy HH:mm") & vbNewLine
                Case "(CodeTypeOF)"
                    If TestVide2(LsMachine(BvNoMac).OfOPActu.CodeTypeOF) = "" Then
                    Else
                        LaChaine = LaChaine & LsMachine(BvNoMac).OfOPActu.CodeTypeOF & vbNewLine
                    End If

                Case "(NoOF)"
                    ' A result of 0 from TestVideL skips the line, so a zero work order, launch or
                    ' operation number produces no output.
                    If TestVideL(LsMachine(BvNoMac).OfOPActu.NoOF) = 0 Then
                    Else
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).OfOPActu.NoOF, "0") & vbNewLine
                    End If

                Case "(NoLancementOF)"
                    If TestVideL(LsMachine(BvNoMac).OfOPActu.NoLancementOF) = 0 Then
                    Else
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).OfOPActu.NoLancementOF, "0") & vbNewLine
                    End If

                Case "(NoOP)"
                    If TestVideL(LsMachine(BvNoMac).OfOPActu.NoOP) = 0 Then
                    Else
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).OfOPActu.NoOP, "0") & vbNewLine
                    End If

                Case "(NbPceConf)"
                    ' The count is the difference between the end and start counter snapshots,
                    ' clamped to 0 when the end is not above the start; it is then multiplied by
                    ' NbPceEnMemTpsMac. Example: CptConfDeb 120, CptConfFin 135 and
                    ' NbPceEnMemTpsMac 2 give NbPiece 15 and the text "30".
                    If LsMachine(BvNoMac).CptConfFin > LsMachine(BvNoMac).CptConfDeb Then
                        BrParCreatLngTxtAff.NbPiece = LsMachine(BvNoMac).CptConfFin - LsMachine(BvNoMac).CptConfDeb
                    Else
                        BrParCreatLngTxtAff.NbPiece = 0
                    End If
                    LaChaine = LaChaine & Format(BrParCreatLngTxtAff.NbPiece * BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine
                Case "(NbPceNonConf)"
                    If LsMachine(BvNoMac).CptNCFin > LsMachine(BvNoMac).CptNCDeb Then
                        BrParCreatLngTxtAff.NbPiece = LsMachine(BvNoMac).CptNCFin - LsMachine(BvNoMac).CptNCDeb
                    Else
                        BrParCreatLngTxtAff.NbPiece = 0
                    End If
                    LaChaine = LaChaine & Format(BrParCreatLngTxtAff.NbPiece * BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine
                Case "(NbPceRegl)"
                    ' Setup pieces count only while ReglageEnCour is True; otherwise NbPiece is
                    ' forced to 0 whatever the counters say.
                    If LsMachine(BvNoMac).ReglageEnCour = True Then
                        If LsMachine(BvNoMac).CptMacFin > LsMachine(BvNoMac).CptMacDeb Then
                            BrParCreatLngTxtAff.NbPiece = LsMachine(BvNoMac).CptMacFin - LsMachine(BvNoMac).CptMacDeb
                        Else
                            BrParCreatLngTxtAff.NbPiece = 0
                        End If
                    Else
                        BrParCreatLngTxtAff.NbPiece = 0
                    End If
                    LaChaine = LaChaine & Format(BrParCreatLngTxtAff.NbPiece * BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine
                Case "(NbPceConfCumulOF)"
                    ' Cumulative tokens need a current work order; with NoOF 0 nothing is written
                    ' and NbPiece keeps its previous value. Otherwise the current segment is added
                    ' to the stored cumulative total. Example: NbPceConfCum 200, segment 15 and
                    ' multiplier 2 give "230".
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        If LsMachine(BvNoMac).CptConfFin > LsMachine(BvNoMac).CptConfDeb Then
                            BrParCreatLngTxtAff.NbPiece = LsMachine(BvNoMac).CptConfFin - LsMachine(BvNoMac).CptConfDeb
                        Else
                            BrParCreatLngTxtAff.NbPiece = 0
                        End If
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).NbPceConfCum + BrParCreatLngTxtAff.NbPiece * BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine
                    End If
                Case "(NbPceNonConfCumulOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        If LsMachine(BvNoMac).CptNCFin > LsMachine(BvNoMac).CptNCDeb Then
                            BrParCreatLngTxtAff.NbPiece = LsMachine(BvNoMac).CptNCFin - LsMachine(BvNoMac).CptNCDeb
                        Else
                            BrParCreatLngTxtAff.NbPiece = 0
                        End If
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).NbPceNonConfCum + BrParCreatLngTxtAff.NbPiece * BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine
                    End If
                Case "(NbPceReglCumulOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        If LsMachine(BvNoMac).ReglageEnCour = True Then
                            If LsMachine(BvNoMac).CptMacFin > LsMachine(BvNoMac).CptMacDeb Then
                                BrParCreatLngTxtAff.NbPiece = LsMachine(BvNoMac).CptMacFin - LsMachine(BvNoMac).CptMacDeb
                            Else
                                BrParCreatLngTxtAff.NbPiece = 0
                            End If
                        Else
                            BrParCreatLngTxtAff.NbPiece = 0
                        End If
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).NbPceReglCum + BrParCreatLngTxtAff.NbPiece * BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine
                    End If
                Case "(DateHeureDebOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).DateHeureDebOF, "dd/MM/yyyy HH:mm:ss") & vbNewLine
                    End If
                Case "(TpsTotEnHSurOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        ' The stored hours plus the caller's TempsEnCour, written with two
                        ' decimals.
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsTotEnHSurOF + BrParCreatLngTxtAff.TempsEnCour, "0.00") & vbNewLine
                    End If

                Case "(TpsDPRODEnHSurOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        ' Only the category matching the current TRS code (compared
                        ' case-insensitively) gets TempsEnCour added, so the running segment is
                        ' counted in exactly one of the production, stop and setup totals.
                        ' Example: TpsDPRODEnHSurOF 1.5, TempsEnCour 0.25 and the current code
                        ' equal to CodeTRSTravail give "1.75", while the stop line shows only its
                        ' stored value.
                        If UCase(LsMachine(BvNoMac).CodeTRSEnCour) = UCase(CodeTRSTravail) Then
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsDPRODEnHSurOF + BrParCreatLngTxtAff.TempsEnCour, "0.00") & vbNewLine
                        Else
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsDPRODEnHSurOF, "0.00") & vbNewLine
                        End If
                    End If

                Case "(TpsARRETEnHSurOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        If UCase(LsMachine(BvNoMac).CodeTRSEnCour) = UCase(CodeTRSArretNormal) Then
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsARRETEnHSurOF + BrParCreatLngTxtAff.TempsEnCour, "0.00") & vbNewLine
                        Else
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsARRETEnHSurOF, "0.00") & vbNewLine
                        End If
                    End If

                Case "(TpsREGLEnHSurOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        If UCase(LsMachine(BvNoMac).CodeTRSEnCour) = UCase(CodeTRSReglage) Then
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsREGLEnHSurOF + BrParCreatLngTxtAff.TempsEnCour, "0.00") & vbNewLine
                        Else
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsREGLEnHSurOF, "0.00") & vbNewLine
                        End If
                    End If

                Case "(TpsReg01EnHSurOF)"
                    If LsMachine(BvNoMac).OfOPActu.NoOF = 0 Then
                    Else
                        ' TestOK becomes True when CodeTRSClient (not CodeTRSEnCour) appears in
                        ' PubLsCodeTRSRec01, scanned from 1 to PubNbCodeTRSRec01.
                        TestOK = False
                        If PubNbCodeTRSRec01 > 0 Then
                            For J = 1 To PubNbCodeTRSRec01
                                If UCase(PubLsCodeTRSRec01(J)) = UCase(LsMachine(BvNoMac).CodeTRSClient) Then
                                    TestOK = True
                                    Exit For
                                End If
                            Next
                        End If

                        If TestOK = True Then
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsReg01EnHSurOF + BrParCreatLngTxtAff.TempsEnCour, "0.00") & vbNewLine
                        Else
                            LaChaine = LaChaine & Format(LsMachine(BvNoMac).TpsReg01EnHSurOF, "0.00") & vbNewLine
                        End If

                    End If

                Case "(TpsPasseEnMn)"
                    ' Whole minutes since DateHeureDebut; DateDiff counts the minute boundaries
                    ' crossed, not elapsed seconds divided by 60.
                    LaChaine = LaChaine & Format(DateDiff(DateInterval.Minute, LsMachine(BvNoMac).DateHeureDebut, Now), "0") & vbNewLine

                Case "[CodeArticle]"
                    ' Written only when the caller marked the work order data valid and the value
                    ' is non-empty.
                    If BrParCreatLngTxtAff.RecupDonneeOF.DonneeOK = True And (TestVide2(BrParCreatLngTxtAff.RecupDonneeOF.CodeArticle) <> "") Then
                        LaChaine = LaChaine & BrParCreatLngTxtAff.RecupDonneeOF.CodeArticle & vbNewLine
                    End If

                Case "[DesignationArticle]"
                    If BrParCreatLngTxtAff.RecupDonneeOF.DonneeOK = True And (TestVide2(BrParCreatLngTxtAff.RecupDonneeOF.Designation) <> "") Then
                        LaChaine = LaChaine & BrParCreatLngTxtAff.RecupDonneeOF.Designation & vbNewLine
                    End If

                Case "[QuantPrevOF]"
                    If BrParCreatLngTxtAff.RecupDonneeOF.DonneeOK = True And (TestVideL(BrParCreatLngTxtAff.RecupDonneeOF.QuantPrevOF) <> 0) Then
                        LaChaine = LaChaine & Format(BrParCreatLngTxtAff.RecupDonneeOF.QuantPrevOF, "0") & vbNewLine
                    End If

                Case "{SautLigne}"
                    LaChaine = LaChaine & vbNewLine
                Case "{CouleurHTMLCodeTRS}"
                    LaChaine = LaChaine & System.Drawing.ColorTranslator.ToHtml(BrParCreatLngTxtAff.CouleurCodeTRS) & vbNewLine

                Case "[TpsCyclePrevEnS]"
                    ' No DonneeOK check here, so the value is always written with four decimals,
                    ' even when no work order data was loaded.
                    LaChaine = LaChaine & Format(BrParCreatLngTxtAff.RecupDonneeOF.TpsCyclePrevEnS, "0.0000") & vbNewLine

                Case "(DernierTpsCycleReelEnS)"
                    If LsMachine(BvNoMac).DernierTempsDeCycleEnMS > 0 Then
                        ' Milliseconds converted to whole seconds, so 2600 ms is written as "3"; a
                        ' value of 0 or less writes nothing.
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).DernierTempsDeCycleEnMS / 1000, "0") & vbNewLine
                    End If

                Case "(NbPieceEnMemeTemps)"
                    If LsMachine(BvNoMac).NbPieceEnMemeTps = 0 Then 'la valeur dans le programme est à 0 donc on le passe à 1 pour le premier
                        LaChaine = LaChaine & "1" & vbNewLine
                    Else
                        LaChaine = LaChaine & Format(LsMachine(BvNoMac).NbPieceEnMemeTps, "0") & vbNewLine
                    End If

                Case "[NbPieceEnMemeTemps]"
                    ' Unlike "(NbPieceEnMemeTemps)", this token writes the caller's multiplier as
                    ' given, with no substitution for 0.
                    LaChaine = LaChaine & Format(BrParCreatLngTxtAff.NbPceEnMemTpsMac, "0") & vbNewLine

                Case "(BlocageActif)"  'Un blocage actif tertiaire ou secondaire ou primaire
                    ' Writes "1" whenever NoPortUdp is non-zero and "0" otherwise.
                    If LsMachine(BvNoMac).NoPortUdp = 0 Then
                        LaChaine = LaChaine & "0" & vbNewLine
                    Else
                        LaChaine = LaChaine & "1" & vbNewLine
                    End If

                Case Else
                    ' Literal words are copied character by character, so "¤bµ" becomes "<b>". No
                    ' line break is appended, so literal text joins the output of the next token
                    ' on the same line.
                    For J = 1 To Len(ParMot(I))
                        MotDecoup = Mid$(ParMot(I), J, 1)
                        Select Case MotDecoup
                            Case "¤"
                                LaChaine = LaChaine & "<"
                            Case "µ"
                                LaChaine = LaChaine & ">"
                            Case Else
                                LaChaine = LaChaine & MotDecoup
                        End Select
                    Next J
            End Select
        Next I
        ' Returns the accumulated text; an empty template returns an empty string.
        ConnexionGPOuERPCreatFicTexteSuiviCreeUneLigne = LaChaine

    End Function

    ''' <summary>
    ''' Returns work order data for a type, work order number, machine and operation. A BvNoOP of 0
    ''' matches any operation, and the first matching entry in array order is returned.
    ''' </summary>
    Public Function ConnexionGPouERPInterroge(ByVal CodeTypeOF As String,
                                              ByVal NoOF As Integer,
                                              ByVal CodeMacRech As String,
                                              ByVal BvNoOP As Integer) As TypeDonneeGPouERP
        Dim IpIndex As Integer
        ' Starts True so that an empty cache goes straight to the database query.
        Dim InfoNonDispoON As Boolean = True 'il y a une info non dispo
        ' Declared before the Reboucle label, so it keeps its value when the search restarts and
        ' stops a second database call within the same call.
        Dim BDDInterrogeeON As Boolean
        Dim I As Integer

' Restart point used after a successful database query; the search reruns over the cache, which
' the routine may have grown.
Reboucle:
        If NbDonneeGPouERP = 0 Then
            InfoNonDispoON = True
        Else

            'Chercher d'abbord avec le NoOP en tentant de trouver le CodeMachine
            InfoNonDispoON = True
            IpIndex = 0
            ' First pass: the entry must also match the machine code from the routing,
            ' CodeMachineGamme.
            For I = 1 To NbDonneeGPouERP
                If DonneeGPouERP(I).CodeTypeOF = CodeTypeOF Then
                    If DonneeGPouERP(I).NoOF = NoOF Then
                        If DonneeGPouERP(I).CodeMachineGamme = CodeMacRech Then
                            'on a trouvé le couple recherché
                            If BvNoOP = 0 Then
                                IpIndex = I
                                InfoNonDispoON = False
                                Exit For
                            Else
                                If DonneeGPouERP(I).NoOP = BvNoOP Then
                                    IpIndex = I
                                    InfoNonDispoON = False
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The second pass runs only when the first pass found nothing, and ignores the
            ' machine, so it may return an entry for a different machine.
            If IpIndex = 0 Then
                'ChercheR uniquement avec le nooP
                For I = 1 To NbDonneeGPouERP
                    If DonneeGPouERP(I).CodeTypeOF = CodeTypeOF Then
                        If DonneeGPouERP(I).NoOF = NoOF Then
                            'on a trouvé le couple recherché
                            If BvNoOP = 0 Then
                                IpIndex = I
                                InfoNonDispoON = False
                                Exit For
                            Else
                                If DonneeGPouERP(I).NoOP = BvNoOP Then
                                    IpIndex = I
                                    InfoNonDispoON = False
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End If

        If InfoNonDispoON = True Then 'Il faut interroger la BDD
            If BDDInterrogeeON = False AndAlso ConnexionGPOuERPInterrogeBDDRoutine(CodeTypeOF, NoOF, BvNoOP) = True Then
                ' A True result from the database routine restarts the search from Reboucle once;
                ' the database is not queried again in this call.
                BDDInterrogeeON = True
                GoTo Reboucle
            End If
            ' On False, or when the rows read hold no entry for this operation, an entry holding
            ' only the keys is appended, so later calls for the same type, work order and
            ' operation find it in the cache instead of querying the database again.
            NbDonneeGPouERP = NbDonneeGPouERP + 1
            ' Entries occupy indexes 1 to N and index 0 is unused. Plain ReDim is used only when
            ' the count was 0, and ReDim Preserve keeps earlier entries, growing the array by one
            ' element for each miss.
            If NbDonneeGPouERP = 1 Then
                ReDim DonneeGPouERP(NbDonneeGPouERP)
            Else
                ReDim Preserve DonneeGPouERP(NbDonneeGPouERP)
            End If
            ' CodeMachineGamme is left at its default, so a later lookup reaches this entry
            ' through the second pass. An entry stored with NoOP 0 matches a later request only
            ' when that request also passes 0.
            DonneeGPouERP(NbDonneeGPouERP).CodeTypeOF = CodeTypeOF
            DonneeGPouERP(NbDonneeGPouERP).NoOF = NoOF
            DonneeGPouERP(NbDonneeGPouERP).NoOP = BvNoOP
            IpIndex = NbDonneeGPouERP
            DonneeGPouERP(NbDonneeGPouERP).DonneeOK = True
        End If
        ConnexionGPouERPInterroge = DonneeGPouERP(IpIndex)
        ' DonneeOK is set True on every result, so a caller cannot use it to tell a key-only entry
        ' from data read from the database.
        ConnexionGPouERPInterroge.DonneeOK = True

    End Function

End Module
