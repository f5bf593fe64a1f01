' Takes each received UDP text message, logs it, and shows it in the monitoring buffer when
' monitoring is active. It then unwraps an optional length envelope, checks the message against a
' tag whitelist and allowed characters, and dispatches it. Counter messages go to
' PileMessageUDPCpt. Barcode reads become exchange files in DossierEchangeInfoGPAFC. Machine cycle
' messages update the machine's LsMachine entry and are queued in PileMessageUDP. The logging
' helper appends messages to files under a LOGS folder beside the TRS database, and
' EnvoiMessageUDP sends an ASCII datagram to an address and port.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports Microsoft.Win32.Registry
Imports System.Data.SqlClient
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MimeKit
Imports MailKit
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.IO
Partial Module Module_GestionTRS

    '1 Structure pour stocker le message UDP traité


    Public Sub EnregistreMessageUDPDansFileAttente(ByVal TexteRecu As String, ByVal AdresseIP As String)

        ' Entry point for each datagram. Logging and the monitoring buffer come before any
        ' filtering, so messages rejected later still appear in both. Every rejection path just
        ' returns without queuing anything.
        Dim TexteADecouper() As String
        Dim TexteADecouper2() As String


        SuiviAppliVELDANIARoutine22("EnrSuiviNiv10", "EnregistreMessageUDPDansFileAttente - TexteRecu:" & TexteRecu)

        ' With PubComInterceptionErrON set, any runtime error jumps to ErrGravity, which logs the
        ' error with the message text; otherwise the error reaches the caller.
        If PubComInterceptionErrON Then On Error GoTo ErrGravity
        Dim NoIndexMachine As Short
        Dim NoPort As Integer
        Dim NbPceDemarrage As Short
        Dim NbSeconde As Short '--> 25/02/2023
        Dim MessUDPEnCour As MessageUDP
        Dim MessUDPSuiviEnCour As PubMessUDPSuivi
        Dim InfosADP As PubStParCFTS

        '19/02/2022
        Dim Temps As System.TimeSpan

        Dim FlagPrisEnCompteON As Boolean

        Dim PileTMP As Queue
        Dim SautLigne As Integer
        ' Static, so the count carries across calls; it is appended to exchange file names so that
        ' two files written in the same second get different names.
        Static CptEcrFicInfoGPAFC As Integer = 0

        Dim TempoOnLig As Boolean '01/03/2023
        Dim CasTRA As Boolean
        Dim CptPceEnPassage As Boolean

        '15/10/2022
        Dim TexteEstOK As Boolean
        Dim vNbCarNumLS As Integer
        Dim LgDernierTexte As String
        '03/04/2023
        Dim TotOK As Boolean
        '08/09/2023
        Dim NoOf As Long
        Dim NoOp As Long

        TempoOnLig = False

        ' Runs before every filter, so SUIVIGPS, [LOG] and malformed messages are still written to
        ' disk when logging is enabled.
        EnregistreMessageUDPDansFileAttenteEnrLog(TexteRecu, AdresseIP)

        '19/02/2022
        If PubSuiviComEnCour = 2 Then

            Dim MsgOKSaisiPCON As Boolean
            MsgOKSaisiPCON = True

            ' The filter typed in the monitoring form keeps only messages containing that text; an
            ' empty filter keeps every message.
            Dim FiltreMessage As String = PubFormSuiviComEnCour.FiltreMessage.Text
            If Not String.IsNullOrEmpty(FiltreMessage) Then
                If InStr(TexteRecu, FiltreMessage) > 0 Then
                    MsgOKSaisiPCON = True
                Else
                    MsgOKSaisiPCON = False
                End If

            End If

            If MsgOKSaisiPCON Then

                '13/02/2022
                MessUDPSuiviEnCour.Message = TexteRecu
                MessUDPSuiviEnCour.DateHeureMessageVu = Now
                MessUDPSuiviEnCour.AdresseIP = AdresseIP
                PubPileMessSuivi.Enqueue(MessUDPSuiviEnCour)
                ' Enqueue then trim keeps at most 150 entries, dropping the oldest first.
                If PubPileMessSuivi.Count > 150 Then
                    PubPileMessSuivi.Dequeue()
                End If

                ' The clone is drained instead of the shared queue, which stays intact.
                ' PubLsMessSuivi is resized to count + 1 and filled from index 1, oldest first,
                ' leaving index 0 unused.
                PileTMP = PubPileMessSuivi.Clone

                PubNbMessSuivi = PileTMP.Count

                ReDim Preserve PubLsMessSuivi(PubNbMessSuivi)

                For x = 1 To PubNbMessSuivi
                    PubLsMessSuivi(x) = PileTMP.Dequeue
                Next

            End If

        End If

        '---------

        '25/01/2021
        If UCase(Left(TexteRecu, 8)) = "SUIVIGPS" Then
            ' Messages starting with SUIVIGPS or [LOG] (any case), or containing #PosRel#, end
            ' here after logging and monitoring; they are never queued.
            Return
        End If

        If UCase(Left(TexteRecu, 5)) = "[LOG]" Then
            Return
        End If

        If InStr(TexteRecu, "#PosRel#") > 0 Then
            Return
        End If

        '09/02/2021
        If String.IsNullOrEmpty(TexteRecu) Then
            Return
        End If

        '24/08/2021
        '15/10/2022
        TexteEstOK = True

        ' Optional envelope "L<n>_<payload>", where n is the payload length. Example: "L5_ABCDE"
        ' gives vNbCarNumLS = 5 and LgDernierTexte = "ABCDE" (length 5), so TexteRecu becomes
        ' "ABCDE". A length mismatch rejects the message, as does a second "_"-separated part
        ' shorter than two characters.
        If Left(TexteRecu, 1) = "L" Then
            If InStr(1, TexteRecu, "_") > 0 Then
                TexteADecouper = Split(TexteRecu, "_")
                If Len(TexteADecouper(1)) < 2 Then
                    TexteEstOK = False
                Else
                    vNbCarNumLS = Val(Right(TexteADecouper(0), Len(TexteADecouper(0)) - 1))
                    LgDernierTexte = Right(TexteRecu, Len(TexteRecu) - Len(TexteADecouper(0)) - 1)
                    If Len(LgDernierTexte) <> vNbCarNumLS Then
                        TexteEstOK = False
                    Else
                        TexteRecu = LgDernierTexte
                    End If
                End If
            End If

        End If

        '03/04/2023
        If TexteEstOK Then

            ' Whitelist: only text containing one of the tags below passes. Tags are tested in
            ' order, so a later one overrides TempoOnLig; text with both #BT01# and #CPT01# ends
            ' with TempoOnLig False.
            TexteEstOK = False

            If InStr(1, TexteRecu, "#CptPceConf#") > 0 Then
                TexteEstOK = True
            End If

            If InStr(1, TexteRecu, "#CptPceNonConf#") > 0 Then
                TexteEstOK = True
            End If

            If InStr(1, TexteRecu, "#BT01#") > 0 Then
                TexteEstOK = True
                TempoOnLig = True
            End If

            If InStr(1, TexteRecu, "#CPT01#") > 0 Then
                TexteEstOK = True
                TempoOnLig = False
                CptPceEnPassage = True
            End If

            '08/09/2023
            If InStr(1, TexteRecu, "#LecCB#") > 0 Then
                TexteEstOK = True
                CasTRA = True
                TempoOnLig = False
            End If

            ' Only #BT01# messages skip the character scan.
            If Not TempoOnLig Then

                If TexteEstOK Then

                    SautLigne = 0
                    ' Allows ASCII letters, digits, "#", "_" and "." only. The scan stops at the
                    ' third "|", so text after it is not checked. Example: in "M1#P#10#50|4001|x|y
                    ' z" the space follows the third pipe and is accepted.
                    For v = 1 To Len(TexteRecu)
                        Select Case Asc(Mid(TexteRecu, v, 1))
                            Case 48 To 57
                            Case 65 To 90
                            Case 97 To 122
                            Case 35 'Caractère #
                            Case 95 'Caractère _
                            Case 46 'Caractère .
                            Case 124  '"|"
                                SautLigne += 1
                                If SautLigne = 3 Then
                                    Exit For
                                End If
                            Case Else
                                TexteEstOK = False
                                Exit For
                        End Select
                    Next
                    '--------
                End If
            End If
        End If
        '-------

        If Not TexteEstOK Then
            ' Envelope, whitelist and character-scan rejections all produce this same log entry.
            EnregistreLesLogSuiviJour("SUIVI", "ERREUR", "Message suivant ignoré : " & TexteRecu)
            Return
        End If

        '03/04/2023
        If TotOK Then
            Return
        End If

        ' Counter messages go to their own queue and trigger EnregistreMessageUDPDansBDD in
        ' "EnrMessCapt01" mode, then return; they skip the per-machine handling below.
        If CptPceEnPassage Then
            '07/08/2024
            SuiviAppliVELDANIARoutine22("EnrSuiviNiv10", "EnregistreMessageUDPDansFileAttente.VerifSiMessCpt24PrisEnCpte TexteRecu:" & TexteRecu)
            ' A sensor that holds no sensor licence (demo: any but the first seen) is dropped here.
            If Not VerifSiMessCpt24PrisEnCpte(TexteRecu) Then
                Return
            End If

            '02/02/2022
            MessUDPEnCour = New MessageUDP()
            MessUDPEnCour.Message = TexteRecu
            MessUDPEnCour.DateHeureMessage = Now
            MessUDPEnCour.AdresseIP = AdresseIP
            MessUDPEnCour.TraiteON = False
            SuiviAppliVELDANIARoutine22("EnrSuiviNiv10", "EnregistreMessageUDPDansFileAttente.MessageUDPEnCour.Message:" & MessUDPEnCour.Message)
            PileMessageUDPCpt.Enqueue(MessUDPEnCour)
            '---------
            MessUDPEnCour = Nothing

            EnregistreMessageUDPDansBDD(0, "EnrMessCapt01", False, 0, Date.MinValue, Date.MinValue)

            Return

        ElseIf CasTRA Then

            ' A barcode message must have exactly four "#" sections. Section 0 is the machine code
            ' and section 2 holds the code plus the check character.
            TexteADecouper = Split(TexteRecu, "#")
            ' Example: "M01#LecCB#1234567#" splits into "M01", "LecCB", "1234567" and "", giving
            ' an upper bound of 3.
            If UBound(TexteADecouper) <> 3 Then
                Return
            End If

            ' Section 2 is capped at 8 characters, so the code without its check character has at
            ' most 7.
            If Len(TexteADecouper(2)) > 8 Then
                EnregistreLesLogSuiviJour("SUIVI", "ERREUR", "Message suivant ignoré : " & TexteRecu)
                Return
            End If

            Dim EnrTxt As String
            Dim NoChar As Integer
            Dim i As Integer

            EnrTxt = Left(TexteADecouper(2), Len(TexteADecouper(2)) - 1)
            ' An order code is all digits; a TRS code starts with "E".
            For i = 1 To Len(EnrTxt)
                NoChar = Asc(Mid(EnrTxt, i, 1))
                ' A code starting with "E" skips the digit test entirely; any other code is
                ' rejected at its first non-digit.
                If Not (NoChar > 47 And NoChar < 58) And Left(EnrTxt, 1) <> "E" Then
                    TexteEstOK = False
                    Exit For
                End If
            Next

            If Not TexteEstOK Then
                EnregistreLesLogPrg("ERREUR", "Problème dans le module Module_GestionTRS.EnregistreMessageUDPDansFileAttente avec le message " & TexteRecu & "!")
                Return
            End If

            '22/11/2023
            Dim TexteAEcrire As String = ""
            ' The last character of section 2 is a check character and must equal CalculCheckSum43
            ' of the characters before it.
            If Microsoft.VisualBasic.Right(TexteADecouper(2), 1) <> CalculCheckSum43(EnrTxt) Then
                EnregistreLesLogPrg("ERREUR", "Problème dans le module Module_GestionTRS.EnregistreMessageUDPDansFileAttente avec le message " & TexteRecu & ", il manque des sections!")
                Return
            End If

            CptEcrFicInfoGPAFC += 1

            Dim DossierEchange As String = DossierEchangeInfoGPAFC
            ' Guarantees a trailing backslash so the file name can be appended directly.
            If Right(DossierEchange, 1) <> "\" Then
                DossierEchange &= "\"
            End If

            If Left(TexteADecouper(2), 1) = "E" Then

                ' A TRS-code change file holds the machine code, the code without its check
                ' character and a zero stop time. Append mode creates the file, and WriteLine
                ' after the text's own final vbCrLf leaves a blank last line.
                Dim FicChgtCodeTRS As New StreamWriter(DossierEchange & "ChCTRS" & VB.Format(Now, "ddMMyyyyHHmmss") & VB.Format(CptEcrFicInfoGPAFC, "000") & ".Txt", True)
                TexteAEcrire = "CodeMachine=" & TexteADecouper(0) & vbCrLf
                TexteAEcrire = TexteAEcrire & "CodeTRS=" & EnrTxt & vbCrLf
                TexteAEcrire &= "NbSecArretTRS=0" & vbCrLf
                FicChgtCodeTRS.WriteLine(TexteAEcrire)
                FicChgtCodeTRS.Close()

                Return

            End If

            ' The last three digits are the operation and the rest is the order. With EnrTxt
            ' "123456", NoOf = 123 and NoOp = 456.
            NoOf = CLng(Left(EnrTxt, Len(EnrTxt) - 3))
            NoOp = CLng(Right(EnrTxt, 3))

            ' Same naming scheme as the TRS file (prefix, timestamp to the second, three-digit
            ' counter), with the ChgtOF prefix.
            Dim FicChgtOF As New StreamWriter(DossierEchange & "ChgtOF" & VB.Format(Now, "ddMMyyyyHHmmss") & VB.Format(CptEcrFicInfoGPAFC, "000") & ".Txt", True)
            TexteAEcrire = "CodeMachine=" & TexteADecouper(0) & vbCrLf
            TexteAEcrire &= "CodeTypeOF=REEL" & vbCrLf
            TexteAEcrire = TexteAEcrire & "NoOF=" & VB.Format(NoOf, "0") & vbCrLf
            TexteAEcrire = TexteAEcrire & "NoOP=" & VB.Format(NoOp, "0") & vbCrLf
            ' Every order change file carries the module-level CodeTRSReglage.
            TexteAEcrire = TexteAEcrire & "CodeTRSReglage=" & CodeTRSReglage & vbCrLf
            FicChgtOF.WriteLine(TexteAEcrire)
            FicChgtOF.Close()

            Return

        End If
        '-----------

        TexteADecouper = Split(TexteRecu, "|")
        ' Cycle messages need at least five "|" sections. Section 1 is the port or a keyword
        ' (BACTIF, ADP). Section 0 splits on "#" into machine code, parameter, seconds and
        ' start-piece count.
        If UBound(TexteADecouper) < 4 Then
            EnregistreLesLogPrg("ERREUR", "Problème dans le module Module_GestionTRS.EnregistreMessageUDPDansFileAttente avec le message " & TexteRecu & ", il manque des sections!")
            Return
        End If

        TexteADecouper2 = Split(TexteADecouper(0), "#")

        If Not TempoOnLig Then

            ' The requirement of four "#" fields is skipped for #BT01# messages.
            If UBound(TexteADecouper2) < 3 Then
                EnregistreLesLogPrg("ERREUR", "Problème dans le module Module_GestionTRS.EnregistreMessageUDPDansFileAttente avec le message " & TexteRecu & ", il manque des sections!")
                Return
            End If

        End If

        Dim CodeMachine As String = TexteADecouper2(0)
        NoPort = Val(TexteADecouper(1))

        Dim Param As String
        Param = Split(TexteADecouper2(1), "|")(0)

        ' The returned index selects the LsMachine entry that all the state below reads and
        ' updates.
        NoIndexMachine = VerifieLsMachine(CodeMachine, 1, NoPort, "", 0, 0, 0, 0)

        ' Only the first rejected message from such a machine is logged. Setting PrendreMessPECON
        ' makes later ones return silently.
        If Not LsMachine(NoIndexMachine).PrendreMessON Then

            If LsMachine(NoIndexMachine).PrendreMessPECON Then
                'On ne prend pas en compte les messages reçus de cod prévue
                Return
            End If
            EnregistreLesLogPrg("INFO", "Le message suivant " & TexteRecu & " n'est pas pris en compte, machine non suivi ou nombre de licence(s) dépassé")
            LsMachine(NoIndexMachine).PrendreMessPECON = True
            Return

        End If

        ' While blocked, messages are dropped and counted until the count + 1 reaches
        ' PubNbPceApBloqPassDPROD. Example with a threshold of 3: counts 0 and 1 are dropped and
        ' raised to 1 and 2. At 2, 2 + 1 >= 3, so this and each later message pass, because the
        ' counter only grows on a drop.
        If LsMachine(NoIndexMachine).BloqEnCourON Then ' RENVOI 15/12/2022

            If LsMachine(NoIndexMachine).NbCycleSurBloq + 1 >= PubNbPceApBloqPassDPROD Then
                FlagPrisEnCompteON = True
            Else
                FlagPrisEnCompteON = False
                LsMachine(NoIndexMachine).NbCycleSurBloq += 1
            End If

        Else

            FlagPrisEnCompteON = True
        End If

        If Not FlagPrisEnCompteON Then

            Return

        End If

        ' BACTIF stores section 2 as the machine's UDP port and reports without ADP info; the
        ' message is not queued.
        If UCase(TexteADecouper(1)) = "BACTIF" Then

            LsMachine(NoIndexMachine).NoPortUdp = Val(TexteADecouper(2))
            ConnexionGPOuERPCreatFicTexteSuivi(NoIndexMachine, False, Nothing)
            Return
        End If

        If UCase(TexteADecouper(1)) = "ADP" Then

            ' An unchanged ADP number returns with no registry write. A new one is saved under the
            ' machine's registry key and reported with InfoADPON set.
            If LsMachine(NoIndexMachine).NoADP = CInt(TexteADecouper(3)) Then
                Return
            End If

            LsMachine(NoIndexMachine).NoADP = CInt(TexteADecouper(3))
            SetValue(PubNomClefParamTRS & "\" & LsMachine(NoIndexMachine).CodeMachine, "NoADP", VB.Format(LsMachine(NoIndexMachine).NoADP, "0"))

            InfosADP.InfoADPON = True
            ConnexionGPOuERPCreatFicTexteSuivi(NoIndexMachine, False, InfosADP)
            Return

        End If

        '11/02/2022 - Réponse ligne par ligne
        If UBound(TexteADecouper2) >= 2 Then
            ' A missing or zero seconds field leaves NbSecondeMachineDef as it was.
            NbSeconde = Val(TexteADecouper2(2))
        End If

        If NbSeconde > 0 Then
            LsMachine(NoIndexMachine).NbSecondeMachineDef = NbSeconde
        End If

        '27/01/2021
        If LsMachine(NoIndexMachine).NbPieceDemarrage = 0 Then

            If UBound(TexteADecouper2) >= 3 Then
                NbPceDemarrage = Val(TexteADecouper2(3))
            End If

            '08/02/2021
            If NbPceDemarrage = 0 Then
                NbPceDemarrage = 50
            End If

            LsMachine(NoIndexMachine).NbPieceDemarrage = NbPceDemarrage

        End If

        '02/02/2022
        MessUDPEnCour = New MessageUDP()
        MessUDPEnCour.Message = TexteRecu
        MessUDPEnCour.DateHeureMessage = Now
        MessUDPEnCour.AdresseIP = AdresseIP
        MessUDPEnCour.TraiteON = False
        SuiviAppliVELDANIARoutine22("EnrSuiviNiv10", "PileMessageUDP.Enqueue.MessageUDPEnCour.Message:" & MessUDPEnCour.Message)
        PileMessageUDP.Enqueue(MessUDPEnCour)
        '---------

        '17/12/2020 - Pour éviter de conserver le temps de cycle lors d'un changement (Problème de la gamme d'aération)
        If LsMachine(NoIndexMachine).DateHeureDerniereCad > #1/1/2010# Then
            If LsMachine(NoIndexMachine).CodeTRSEnCour = CodeTRSTravail Then ' PUB REN 22/02/2024

                Temps = Now - LsMachine(NoIndexMachine).DateHeureDerniereCad
                ' The whole gap: 1 h 2 min 3.5 s gives 3723500 ms.
                LsMachine(NoIndexMachine).DernierTempsDeCycleEnMS = Temps.TotalMilliseconds

            End If
        End If

        ' Updated even when no cycle time was recorded, so the next gap never spans a period spent
        ' on another TRS code.
        LsMachine(NoIndexMachine).DateHeureDerniereCad = Now

        Return

ErrGravity:

        ' Reached only through On Error; the normal path returns before this label.
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module Module_GestionTRS.EnregistreMessageUDPDansFileAttente " & Err.Description & " avec le message " & TexteRecu)
    End Sub

    ''' <summary>
    ''' Returns at once when PubEnrLogComON is off or no folder can be derived from the database
    ''' path. Otherwise it appends one line under LOGS\yy\MM\ beside the TRS database, creating the
    ''' folder when needed. Each call opens and closes the file.
    ''' </summary>
    Public Sub EnregistreMessageUDPDansFileAttenteEnrLog(ByVal Message As String, ByVal AdresseIP As String)

        If PubComInterceptionErrON Then On Error GoTo ErrGravity

        If Not PubEnrLogComON Then
            Return
        End If

        Dim CheminEtNomBaseDeDonnee As String
        Dim LibBase As String = ""
        Dim DossierBD As String
        Dim NomFicLog As String
        Dim TexteAEcrire As String

        ' [LOG] lines go to a monthly SuiLog file and include the sender address; all other
        ' messages go to a daily SuiCom file without it.
        If UCase(Left(Message, 5)) = "[LOG]" Then

            CheminEtNomBaseDeDonnee = PubCheminEtNomBaseDeDonneeTRS
            DossierBD = RenvoiDossierPourUnCheminFichierComplet(CheminEtNomBaseDeDonnee, LibBase, "")

            If String.IsNullOrEmpty(DossierBD) Then
                Return
            End If

            ' Handles database folders returned with or without a trailing backslash.
            If Right(DossierBD, 1) = "\" Then
                DossierBD = DossierBD & "LOGS\" & VB.Format(Now, "yy") & "\" & VB.Format(Now, "MM") & "\"
            Else
                DossierBD = DossierBD & "\LOGS\" & VB.Format(Now, "yy") & "\" & VB.Format(Now, "MM") & "\"
            End If

            If Not System.IO.Directory.Exists(DossierBD) Then
                System.IO.Directory.CreateDirectory(DossierBD)
            End If

            ' The file name carries year and month only, so one SuiLog file collects a whole
            ' month.
            NomFicLog = DossierBD & "SuiLog" & VB.Format(Now, "yyMM") & ".Log"

            Dim MyFile1 As StreamWriter
            MyFile1 = New StreamWriter(NomFicLog, True)

            TexteAEcrire = VB.Format(Now, "dd/MM/yyyy HH:mm:ss") & "|" & AdresseIP & "|" & Message

            MyFile1.WriteLine(TexteAEcrire)

            MyFile1.Close()

            Return

        End If

        CheminEtNomBaseDeDonnee = PubCheminEtNomBaseDeDonneeTRS
        DossierBD = RenvoiDossierPourUnCheminFichierComplet(CheminEtNomBaseDeDonnee, LibBase, "")

        If String.IsNullOrEmpty(DossierBD) Then
            Return
        End If

        If Right(DossierBD, 1) = "\" Then
            DossierBD = DossierBD & "LOGS\" & VB.Format(Now, "yy") & "\" & VB.Format(Now, "MM") & "\"
        Else
            DossierBD = DossierBD & "\LOGS\" & VB.Format(Now, "yy") & "\" & VB.Format(Now, "MM") & "\"
        End If

        If Not System.IO.Directory.Exists(DossierBD) Then
            System.IO.Directory.CreateDirectory(DossierBD)
        End If

        ' Year, month and day in the name give one SuiCom file per day.
        NomFicLog = DossierBD & "SuiCom" & VB.Format(Now, "yyMMdd") & ".Log"

        Dim MyFile As StreamWriter
        MyFile = New StreamWriter(NomFicLog, True)

        TexteAEcrire = VB.Format(Now, "dd/MM/yyyy HH:mm:ss") & "|" & Message

        MyFile.WriteLine(TexteAEcrire)

        MyFile.Close()

        Return

ErrGravity:
        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.EnregistreMessageUDPDansFileAttenteEnrLog - Erreur suivante " & Err.Description)
    End Sub


    ''' <summary>
    ''' Opens a new UdpClient per call. Connect only fixes the default destination, so Send needs no
    ''' endpoint. Encoding.ASCII turns non-ASCII characters into "?". An unparsable address raises
    ''' an error that goes to ErrGravity when interception is on.
    ''' </summary>
    Public Sub EnvoiMessageUDP(ByVal AdresseIP As String, ByVal NoPort As Integer, ByVal Message As String)

        '14/01/2020
        If PubComInterceptionErrON Then On Error GoTo ErrGravity

        Dim MonPort As System.Net.Sockets.UdpClient
        Dim ResultData() As Byte = New Byte() {}

        Dim IP_Dest As System.Net.IPAddress

        MonPort = New UdpClient()

        IP_Dest = IPAddress.Parse(AdresseIP)

        MonPort.Connect(IP_Dest, NoPort)

        ResultData = System.Text.Encoding.ASCII.GetBytes(Message)

        ' Send 
        MonPort.Send(ResultData, ResultData.Length)

        MonPort.Close()
        MonPort = Nothing

        Return

ErrGravity:
        ' The client may still be open when the failure came from Parse, Connect or Send, so it is
        ' closed before the error is logged.
        If MonPort IsNot Nothing Then MonPort.Close()
        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module EnvoiMessageUDP : " & Err.Description)
    End Sub

End Module
