' Reads every .TXT file in the GPAO exchange folder as key=value lines, then acts on the file
' according to the first six characters of its name. Those actions include the OF and TRS changes,
' cancellation, database refresh requests, OF lookups written back for the tablet, and machine
' unblocking. Handled files are moved to Archives\yy\MM\ with an optional machine subfolder;
' skipped ones stay for a later scan. The form timer and the folder watcher are switched off for
' the whole scan and switched back on at the end or in the error handler. Two static limits read
' from the registry persist across calls.
Imports System.IO
Imports Microsoft.Win32

Partial Module Module_GestionTRS

    Private ObservateurFichierEchangeGPAO_ON As Boolean

    Private Gestionnaire As Module_Commun.GestionTableAccess

    ''' <summary>
    ''' When ArchiveLesFichiersPresentON is True, every .TXT file, empty ones included, is archived
    ''' without being read or acted on.
    ''' </summary>
    Public Sub TraiteFichierEchangeGPAOTRSEssai(Optional ByVal ArchiveLesFichiersPresentON As Boolean = False)

        Dim NoMachine As Short
        Dim LaDateDebutTRS As DateTime
        Dim LaDateFinTRS As DateTime

        ' With interception on, any runtime error jumps to GestionErr. That ends the whole scan,
        ' including files not yet reached.
        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Dim FichierArchivage As String
        Dim NomFichier As String
        Dim NomFichierABasculer As String
        Dim LigneEnrgTxt As String
        Dim NomFichierCourt As String

        Dim CodeMachineTxt As String = vbNullString
        Dim CodeTypeOFTxt As String = vbNullString
        Dim NoOFTxt As Integer
        Dim NoOPTxt As Integer = 0
        Dim CodeTRSTxt As String = vbNullString
        Dim CodeTRSReglageTxt As String = vbNullString

        Dim VarSplit() As String

        Dim NbMachineSurPosteTRS As Short
        Dim NbSecArretTRS As Short = 0

        Dim DeplaceFichierON As Boolean
        Dim ExtensionFichier As String
        Dim NomFichierTablette As String

        Dim StreamDeLect As StreamReader
        Dim StreamDEcri As StreamWriter

        Dim NbPieceDemarrageTxt As Short
        Dim NePasPasserEnRegl As Boolean
        Dim NbPieceEnMemeTemps As Integer

        Dim NoFichEnrg As Long = 0

        ' Static values survive between calls, so the registry is read again only while
        ' NbMaxiPceEnMemeTps is still 0.
        Static NbMaxiPceEnMemeTps As Short
        Static PassageAutoEnReglON As Boolean = False

        Dim PblParamNbPceEnMemeTpsON As Boolean

        ' Out-of-range or missing values fall back to 100. For example, "" gives 100, "-5" gives
        ' 100, "300" gives 100 and "40" gives 40.
        If NbMaxiPceEnMemeTps = 0 Then
            LigneEnrgTxt = TestVide2(Registry.GetValue(PubNomClefParamTRS, "NbPceEnMemTpsMax", ""))
            If LigneEnrgTxt = "" Then
                NbMaxiPceEnMemeTps = 100
            ElseIf Val(LigneEnrgTxt) = 0 Then
                NbMaxiPceEnMemeTps = 100
            ElseIf Val(LigneEnrgTxt) < 0 Then
                NbMaxiPceEnMemeTps = 100
            ElseIf Val(LigneEnrgTxt) > 250 Then
                NbMaxiPceEnMemeTps = 100
            Else
                NbMaxiPceEnMemeTps = Val(LigneEnrgTxt)
            End If

            ' Only the exact text "1" turns auto-adjustment on. Because the flag is static and
            ' never set back to False here, it stays on for the process.
            LigneEnrgTxt = TestVide2(Registry.GetValue(PubNomClefParamTRS, "PassageAutoEnRegl", ""))
            If LigneEnrgTxt = "1" Then
                PassageAutoEnReglON = True
            End If
        End If

        CodeTRSReglageTxt = ""
        NomFichierTablette = ""

        ' Paths of 20 characters or fewer, or a missing folder, end the call before the timer and
        ' watcher are touched.
        If Len(DossierEchangeInfoGPAFC) <= 20 Then Exit Sub
        If My.Computer.FileSystem.DirectoryExists(DossierEchangeInfoGPAFC) = False Then Exit Sub

        NbMachineSurPosteTRS = NbMachine

        PauseEnSeconde(CDec(0.128))

        Formulaire_SuiviTRS.Minuterie.Enabled = False
        ObservateurFichierEchangeGPAO.EnableRaisingEvents = False

        ' The shared folder variable itself gains the trailing backslash. The later "Archives\"
        ' concatenation relies on this.
        If Right(DossierEchangeInfoGPAFC, 1) <> "\" Then DossierEchangeInfoGPAFC = DossierEchangeInfoGPAFC & "\"

        For Each foundFile As String In My.Computer.FileSystem.GetFiles(DossierEchangeInfoGPAFC, FileIO.SearchOption.SearchTopLevelOnly, "*.TXT")

            ' Every per-file value is reset here, so a key missing from one file never inherits
            ' the previous file's value.
            CodeMachineTxt = "" : CodeTRSTxt = "" : CodeTypeOFTxt = "" : NoOFTxt = 0
            LaDateDebutTRS = Nothing : LaDateFinTRS = Nothing
            NomFichier = foundFile

            NomFichierCourt = "" : ExtensionFichier = ""
            PblParamNbPceEnMemeTpsON = False
            NbPieceEnMemeTemps = 0

            CodeTRSReglageTxt = ""
            NomFichierTablette = ""
            NbPieceDemarrageTxt = 0
            NePasPasserEnRegl = False
            NbPieceEnMemeTemps = 0

            NbSecArretTRS = 0
            NoOPTxt = 0

            If ArchiveLesFichiersPresentON = True Then
                ' This call fills NomFichierCourt and ExtensionFichier, which the dispatch and the
                ' archive name use later.
                RenvoiDossierPourUnCheminFichierComplet(NomFichier, NomFichierCourt, ExtensionFichier)
                DeplaceFichierON = True
                GoTo RenommerFichier
            Else
                ' Empty files and files still open elsewhere are left untouched in the folder, so
                ' a later scan picks them up again.
                If My.Computer.FileSystem.GetFileInfo(foundFile).Length <= 0 Then GoTo InsertionSuivante
                If VerifieSiFichierEnCourUtil(foundFile) = True Then
                    EnregistreLesLogPrg("PROBLEME", "Module_GestionTRS.TraiteFichierEchangeGPAOTRS - Fichier suivant en cours d'utilisation : " & NomFichier)
                    GoTo InsertionSuivante
                End If
                RenvoiDossierPourUnCheminFichierComplet(NomFichier, NomFichierCourt, ExtensionFichier)
                DeplaceFichierON = False
            End If

            StreamDeLect = New StreamReader(foundFile)

            ' ReadLine returns Nothing at end of file. Split then yields a single element, so that
            ' last pass and any line without "=" skip to ProchainLigne.
            Do
                LigneEnrgTxt = StreamDeLect.ReadLine

                VarSplit = Split(LigneEnrgTxt, "=")

                If UBound(VarSplit) < 1 Then GoTo ProchainLigne

                ' Keys are matched case-insensitively, but values are kept as written. If a key
                ' appears twice, the later line wins. Only the text between the first and second
                ' "=" is taken as the value.
                Select Case UCase(VarSplit(0))

                    ' The machine code later picks the machine and the archive subfolder.
                    Case "CODEMACHINE"
                        CodeMachineTxt = VarSplit(1)

                    Case "CODETYPEOF"
                        CodeTypeOFTxt = VarSplit(1)

                    Case "NOOF"
                        ' Val reads only the leading number: "12abc" gives 12 and "abc" gives 0.
                        NoOFTxt = Val(VarSplit(1))

                    Case "NOOP"
                        NoOPTxt = Val(VarSplit(1))

                    Case "CODETRS"
                        CodeTRSTxt = VarSplit(1)

                    Case "CODETRSREGLAGE"
                        CodeTRSReglageTxt = VarSplit(1)

                    Case "NBSECARRETTRS"
                        NbSecArretTRS = Val(VarSplit(1))

                    Case "DATEDEB"
                        ' The text is converted to DateTime with the current culture. Text that
                        ' does not convert raises an error.
                        LaDateDebutTRS = VarSplit(1)

                    Case "DATEFIN"
                        LaDateFinTRS = VarSplit(1)

                    Case "NOMFICASUP"
                        NomFichierTablette = VarSplit(1)

                    Case "NBPIECEDEMARRAGE"
                        NbPieceDemarrageTxt = Val(VarSplit(1))

                    Case "NEPASPASSERENREGL"
                        If VarSplit(1) = "1" Then
                            NePasPasserEnRegl = True
                        End If

                    Case "NBPIECEENMEMETEMPS"
                        NbPieceEnMemeTemps = Val(VarSplit(1))

                End Select

ProchainLigne:

            Loop While LigneEnrgTxt IsNot Nothing

            StreamDeLect.Close()

            EnregistreLesLogSuiviJour(CodeMachineTxt, "FicEch", "Traitement fichier " & foundFile)

            ' Suppose the maximum is 100 and the file says 120. The file is logged as an error and
            ' archived without any action.
            If NbPieceEnMemeTemps > NbMaxiPceEnMemeTps Then
                PblParamNbPceEnMemeTpsON = True
            End If

            If PblParamNbPceEnMemeTpsON = True Then
                EnregistreLesLogSuiviJour(CodeMachineTxt, "ERREUR", "Fichier " & foundFile & " impossible à traiter - Nb de pièces en même temps supérieur au maxi (" & Format(NbMaxiPceEnMemeTps, "0") & ")")
                DeplaceFichierON = True
                GoTo RenommerFichier
            End If

            ' The dispatch is case-insensitive on the short name, so "chgtof_m1.txt" selects
            ' "CHGTOF".
            Select Case UCase(Left(NomFichierCourt, 6))

                Case "CHGTOF"

                    Call TraiteFichierEchangeGPAOTRSRoutineMarchePas("CHGTOF", CodeMachineTxt, CodeTRSTxt, CodeTypeOFTxt,
                                                        NoOFTxt, NoOPTxt, "Fichier " & foundFile, DeplaceFichierON,
                                                        NbPieceEnMemeTemps, NbSecArretTRS, NomFichierTablette, NoMachine, NbMachineSurPosteTRS,
                                                        NbPieceDemarrageTxt, NePasPasserEnRegl, PassageAutoEnReglON, CodeTRSReglageTxt)

                    ' Whatever the routine did with DeplaceFichierON, a CHGTOF file is always
                    ' archived afterwards.
                    DeplaceFichierON = True

                Case "CHCTRS"
                    ' A CHCTRS file without CodeTypeOF is treated as type "REEL".
                    If String.IsNullOrEmpty(CodeTypeOFTxt) Then CodeTypeOFTxt = "REEL"

                    Call TraiteFichierEchangeGPAOTRSRoutineMarchePas("CHCTRS", CodeMachineTxt, CodeTRSTxt, CodeTypeOFTxt,
                                                        NoOFTxt, NoOPTxt, "Fichier " & foundFile, DeplaceFichierON,
                                                        NbPieceEnMemeTemps, NbSecArretTRS, NomFichierTablette, NoMachine, NbMachineSurPosteTRS,
                                                        NbPieceDemarrageTxt, NePasPasserEnRegl, PassageAutoEnReglON, CodeTRSReglageTxt)

                    ' ProchainFichier sits directly above RenommerFichier, so this jump still runs
                    ' the archive block. Archiving then depends on DeplaceFichierON as the routine
                    ' left it.
                    GoTo ProchainFichier

                Case "ANCTRS"

                    ' With no machine code or an unknown machine, DeplaceFichierON stays False.
                    ' The file stays in the folder and is handled again on the next scan.
                    If String.IsNullOrEmpty(CodeMachineTxt) = True Then GoTo ProchainFichier

                    NoMachine = VerifieLsMachine(CodeMachineTxt, 3, 0, "", 0, 0, 0, 0)

                    If NoMachine <= 0 Then GoTo ProchainFichier

                    EnregistreMessageUDPDansBDD(NoMachine, "TravailNRPrisEnCompte", False, 0, DateTime.MinValue, DateTime.MinValue)

                    DeplaceFichierON = True

                    ' Deleting the tablet file is optional. The ANCTRS file is archived whether or
                    ' not this deletion happens.
                    If String.IsNullOrEmpty(NomFichierTablette) = True Then GoTo ProchainFichier
                    If String.IsNullOrEmpty(DossierEchangeTabletteTRS) = True Then GoTo ProchainFichier

                    If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                        NomFichierTablette = DossierEchangeTabletteTRS & NomFichierTablette
                    Else
                        NomFichierTablette = DossierEchangeTabletteTRS & "\" & NomFichierTablette
                    End If

                    ' The named file is deleted only when the combined path stays inside the
                    ' tablet exchange folder.
                    If CheminDansDossier(DossierEchangeTabletteTRS, NomFichierTablette) = False Then GoTo ProchainFichier

                    If My.Computer.FileSystem.FileExists(NomFichierTablette) = False Then GoTo ProchainFichier

                    My.Computer.FileSystem.DeleteFile(NomFichierTablette, FileIO.UIOption.OnlyErrorDialogs,
                                                        FileIO.RecycleOption.DeletePermanently)

                Case "MAJBDD"

                    EnregistreMessageUDPDansBDD(0, "MiseAjourDonneeMacEtPlanMAJ", False, 0, DateTime.MinValue, DateTime.MinValue)
                    DeplaceFichierON = True

                Case "DDRECJ"
                    ' If DateDeb or DateFin were absent, Nothing reaches here, which for DateTime
                    ' is DateTime.MinValue.
                    EnregistreMessageUDPDansBDD(0, "MiseAjourPointageTRSRecap", False, 0, LaDateDebutTRS, LaDateFinTRS)
                    DeplaceFichierON = True

                Case "INDOOF"

                    NoMachine = VerifieLsMachine(CodeMachineTxt, 3, 0, "", 0, 0, 0, 0)

                    If NoMachine > 0 Then
                        Dim MonResultat As TypeDonneeGPouERP
                        Dim NomFichierRedressement As String
                        Dim LigneFichTxt As String

                        ' Only the OF type and numbers from the file plus the machine's own code
                        ' are passed to the lookup.
                        MonResultat = ConnexionGPouERPInterroge(CodeTypeOFTxt, NoOFTxt, LsMachine(NoMachine).CodeMachine, NoOPTxt)

                        If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                            NomFichierRedressement = DossierEchangeTabletteTRS & "Machines\" & LsMachine(NoMachine).CodeMachine & "\REDOOF.Txt"
                        Else
                            NomFichierRedressement = DossierEchangeTabletteTRS & "\Machines\" & LsMachine(NoMachine).CodeMachine & "\REDOOF.Txt"
                        End If


                        ' Each line holds a key and a value separated by "|". WriteLine then
                        ' appends one more line break after the last vbCrLf.
                        LigneFichTxt = "CodeTypeOF|" & MonResultat.CodeTypeOF & vbCrLf
                        LigneFichTxt = LigneFichTxt & "NoOF|" & Format(MonResultat.NoOF, "0") & vbCrLf
                        LigneFichTxt = LigneFichTxt & "NoOP|" & Format(MonResultat.NoOP, "0") & vbCrLf
                        LigneFichTxt = LigneFichTxt & "CodeArticle|" & MonResultat.CodeArticle & vbCrLf
                        LigneFichTxt = LigneFichTxt & "Designation|" & MonResultat.Designation & vbCrLf
                        ' Without a GP/ERP connection string, the machine code from the incoming
                        ' file is echoed back instead of the lookup's routing machine.
                        If String.IsNullOrEmpty(ParLiaisonGPERP.ChaineConnexion) = True Then
                            LigneFichTxt = LigneFichTxt & "CodeMachineGamme|" & CodeMachineTxt & vbCrLf
                        Else
                            LigneFichTxt = LigneFichTxt & "CodeMachineGamme|" & MonResultat.CodeMachineGamme & vbCrLf
                        End If

                        LigneFichTxt = LigneFichTxt & "NbPceEnMemeTps|" & Format(MonResultat.NbPceEnMemeTps, "0") & vbCrLf
                        LigneFichTxt = LigneFichTxt & "NbSecArretTRS|" & Format(MonResultat.NbSecArretTRS, "0") & vbCrLf

                        ' REDOOF.Txt is overwritten each time; the Machines\<code> folder must
                        ' already exist. A path that resolves outside the tablet folder is not written.
                        If CheminDansDossier(DossierEchangeTabletteTRS, NomFichierRedressement) = True Then
                            StreamDEcri = New StreamWriter(NomFichierRedressement, False)
                            StreamDEcri.WriteLine(LigneFichTxt)
                            StreamDEcri.Close()
                        End If
                    End If

                    ' INDOOF files are archived even when the machine is unknown and no REDOOF.Txt
                    ' is written.
                    DeplaceFichierON = True

                Case "MPARGP"
                    ' Clearing this flag is all MPARGP does. The file is then archived.
                    ParLiaisonGPERP.TParLiaisonOKON = False
                    DeplaceFichierON = True
                Case "DBLMAC"

                    NoMachine = VerifieLsMachine(CodeMachineTxt, 3, NoFichEnrg, "", 0, 0, 0, 0)

                    ' DEBLOCAGE is sent only to a machine that has an IP address and a blocking
                    ' relay number above 0. The local blocking state is cleared at the same time.
                    If NoMachine <> 0 Then
                        If String.IsNullOrEmpty(LsMachine(NoMachine).AdresseIP) = False Then

                            If LsMachine(NoMachine).NoRelaisBlocage > 0 Then


                                AjouteMessageUDPEnvoi(NoMachine, "DEBLOCAGE")

                                LsMachine(NoMachine).BloqEnCourON = False
                                LsMachine(NoMachine).NbCycleSurBloq = 0

                            End If
                        End If
                    End If

                    DeplaceFichierON = True

                Case Else

                    ' This case is reached only outside archive mode, because archive mode jumps
                    ' past the dispatch.
                    EnregistreLesLogPrg("PROBLEME", "La gestion de ce type de fichier n'est pas prévu : " & NomFichierCourt)

                    ' The short name loses its extension and the dot before it and gets ".ERR",
                    ' so the "*.TXT" scan no longer picks it up; it is not archived.
                    NomFichierABasculer = Left(NomFichierCourt, Len(NomFichierCourt) - (Len(ExtensionFichier) + 1)) & ".ERR"

                    ' RenameFile takes only the new name, so the file stays in the exchange
                    ' folder. If a same-name .ERR file already exists, RenameFile raises an error.
                    My.Computer.FileSystem.RenameFile(foundFile, NomFichierABasculer)

            End Select

ProchainFichier:

RenommerFichier:

            ' The destination is built from the current time as Archives\<two-digit
            ' year>\<two-digit month>\. It is therefore the month of processing, not the dates in
            ' the file.
            If DeplaceFichierON = True Then

                If Right(DossierEchangeInfoGPAFC, 1) = "\" Then
                    FichierArchivage = DossierEchangeInfoGPAFC & "Archives\" & Format(Now, "yy") & "\" & Format(Now, "MM") & "\"
                Else
                    FichierArchivage = DossierEchangeInfoGPAFC & "\Archives\" & Format(Now, "yy") & "\" & Format(Now, "MM") & "\"
                End If

                If String.IsNullOrEmpty(CodeMachineTxt) = False Then
                    ' The machine subfolder is added only if the resulting path stays inside the
                    ' month folder. Otherwise the file lands directly in the month folder.
                    If CheminDansDossier(FichierArchivage, FichierArchivage & CodeMachineTxt & "\") = True Then
                        FichierArchivage = FichierArchivage & CodeMachineTxt & "\"
                    End If
                End If

                NomFichierABasculer = FichierArchivage & NomFichierCourt

                ' Overwrite is True, so an earlier archived file with the same short name in that
                ' folder is replaced.
                My.Computer.FileSystem.MoveFile(NomFichier, NomFichierABasculer, True)

                ' This reset is kept for the next file, even though the reset block at the top of
                ' the loop also sets some values.
                DeplaceFichierON = False

            End If

' Skipped files jump here, bypassing both the dispatch and the archive block.
InsertionSuivante:

        Next

        Formulaire_SuiviTRS.Minuterie.Enabled = True
        ObservateurFichierEchangeGPAO.EnableRaisingEvents = True

        Exit Sub

GestionErr:

        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.TraiteFichierEchangeGPAOTRS - Erreur suivante : " &
                            Err.Description)

        ' The reader may already be closed, and closing it again does nothing. The file that was
        ' being handled stays in the exchange folder.
        If StreamDeLect IsNot Nothing Then StreamDeLect.Close()
        Formulaire_SuiviTRS.Minuterie.Enabled = True
        ObservateurFichierEchangeGPAO.EnableRaisingEvents = True

    End Sub


End Module
