' Checks machine stop and setup states against today's shift hours and records the matching state
' change; registers machines and sensors as they appear and grants them box or sensor licences;
' reads the licence file; and writes a licence usage report. Machines live in the 1-based
' LsMachine array sized by NbMachine, and sensors in LsVerMessCpt sized by
' PubParamLicEtVersTRS.NbLicCaptVu. The licence gates compare the used counts in
' PubParamLicEtVersTRS against the Dispo counts that VerifieNoLicenceGestionTRS sets. A gate run
' before that check compares against whatever those counts hold at that moment.
' VerifieNoLicenceGestionTRSEcritFic reports the counters and per-machine flags that the gates
' leave behind.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Reflection

Imports System.Math
Imports System.IO.Ports
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.IO

Partial Module Module_GestionTRS

    Private IndicateurTRSON As Boolean
    ''' <summary>
    ''' Full path of the SuiviLic.Log report, built on the first report write and reused after that;
    ''' FicLoGTRS_ServXP_OK records that it has been built.
    ''' </summary>
    Private FicLoGTRS_ServXP As String
    Private FicLoGTRS_ServXP_OK As Boolean


    ''' <summary>
    ''' Compares Now with the two shift windows of the day and, depending on the current TRS code,
    ''' records the state change through EnregistreMessageUDPDansBDD. A shift bound whose time of
    ''' day is midnight counts as unset. Only the time part of each Date argument is used, and it is
    ''' added to today's date.
    ''' </summary>
    Public Sub VerifieHeureARRETEtARRETNR(ByVal NoMachine As Short, ByVal CodeTRSEnCour As String, ByVal HeureDebEquipe01 As Date, ByVal HeureFinEquipe01 As Date, _
                                                    ByVal HeureDebEquipe02 As Date, ByVal HeureFinEquipe02 As Date)
        'Fonction Mis à jour le 06/11/2012


        Dim DifTemps As Integer
        ' Silence limit in seconds: the machine-specific value, or the default value when the
        ' specific one is 0.
        Dim NbSecondeLimite As Integer
        Dim SansHeureEquipeON As Boolean

        ' Each code is handled on its own. Codes other than these three do nothing.
        Select Case CodeTRSEnCour


            ' A normal stop is converted only on a working plan day and only when shift 1 has an
            ' end time. Inside a shift window it becomes setup if ReglageEnCour is set, and a stop
            ' of the other kind if not.
            Case CodeTRSArretNormal
                If LsMachine(NoMachine).LsDispoMac(PubNoJourPlanEnJour).TravailON = True Then
                    If HeureFinEquipe01.TimeOfDay > CDate("30/12/1899 00:00").TimeOfDay Then
                        If HeureFinEquipe02.TimeOfDay > CDate("30/12/1899 00:00").TimeOfDay Then
                            ' Both bounds are exclusive. Example: shift 1 is 06:00–14:00 and Now
                            ' is 10:30, so 06:00 < 10:30 < 14:00 and the stop is recorded; at
                            ' exactly 06:00 nothing is recorded. A window whose end time is
                            ' earlier than its start time never matches.
                            If Now > Now.Date + HeureDebEquipe01.TimeOfDay And Now < Now.Date + HeureFinEquipe01.TimeOfDay Then
                                If LsMachine(NoMachine).ReglageEnCour = True Then
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreReglageSuiteARRET", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                    End If
                                Else
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETNRSuiteARRET", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                    End If
                                End If
                            End If
                            ' Checked independently of the shift 1 test, so both windows are
                            ' tested in the same call.
                            If Now > Now.Date + HeureDebEquipe02.TimeOfDay And Now < Now.Date + HeureFinEquipe02.TimeOfDay Then
                                If LsMachine(NoMachine).ReglageEnCour = True Then
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreReglageSuiteARRET", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                        Exit Sub
                                    End If
                                Else
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETNRSuiteARRET", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Else
                            ' Shift 2 has no end time (midnight), so only the shift 1 window is
                            ' considered.
                            If Now > Now.Date + HeureDebEquipe01.TimeOfDay And Now < Now.Date + HeureFinEquipe01.TimeOfDay Then
                                If LsMachine(NoMachine).ReglageEnCour = True Then
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreReglageSuiteARRET", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                        Exit Sub
                                    End If
                                Else
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETNRSuiteARRET", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If

            ' In the other direction, a stop of the other kind is turned into a plain stop, but
            ' only outside working hours.
            Case CodeTRSArret
                SansHeureEquipeON = False
                ' Both shift 1 bounds at midnight means no shift hours for the day. The stop is
                ' recorded at once and SansHeureEquipeON skips all hour checks below.
                If HeureDebEquipe01.TimeOfDay = CDate("30/12/1899 00:00").TimeOfDay Then
                    If HeureFinEquipe01.TimeOfDay = CDate("30/12/1899 00:00").TimeOfDay Then
                        If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteARRETNR", False, 0, Date.MinValue, Date.MinValue) = False Then
                            EnregistreLesLogPrg("PROBLEME", "VerifieHeureARRETEtARRETNR.Case CodeTRSArret, problème dans l'enregistrement de la production!")
                        End If
                        SansHeureEquipeON = True
                    End If
                End If
                If SansHeureEquipeON = False Then
                    If HeureFinEquipe01.TimeOfDay > CDate("30/12/1899 00:00").TimeOfDay Then
                        If HeureFinEquipe02.TimeOfDay > CDate("30/12/1899 00:00").TimeOfDay Then
                            ' Example: shifts 06:00–14:00 and 14:30–22:00. At 14:10 Now falls in
                            ' the gap between the shifts and the stop is recorded. At 23:00 the
                            ' next test, which checks for a time after the end of shift 2, records
                            ' it.
                            If Now > Now.Date + HeureFinEquipe01.TimeOfDay And Now < Now.Date + HeureDebEquipe02.TimeOfDay Then
                                If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteARRETNR", False, 0, Date.MinValue, Date.MinValue) = False Then
                                    MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                End If
                            End If
                            If Now > Now.Date + HeureFinEquipe02.TimeOfDay Then
                                If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteARRETNR", False, 0, Date.MinValue, Date.MinValue) = False Then
                                    MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                    Exit Sub
                                End If
                            End If
                        Else
                            ' With only one shift, an end of 23:59:59 means the shift lasts until
                            ' the end of the day, so no time can follow it and nothing is
                            ' recorded.
                            If HeureFinEquipe01.TimeOfDay <> CDate("30/12/1899 23:59:59").TimeOfDay Then
                                If Now > Now.Date + HeureFinEquipe01.TimeOfDay Then
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteARRETNR", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        EnregistreLesLogPrg("PROBLEME", "VerifieHeureARRETEtARRETNR.Case CodeTRSArret, problème dans l'enregistrement de la production!")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            ' Setup follows the same out-of-hours windows as CodeTRSArret. In addition, the
            ' machine must have sent nothing for longer than its silence limit before setup is
            ' turned into a stop.
            Case CodeTRSReglage
                SansHeureEquipeON = False
                If HeureDebEquipe01.TimeOfDay = CDate("30/12/1899 00:00").TimeOfDay Then
                    If HeureFinEquipe01.TimeOfDay = CDate("30/12/1899 00:00").TimeOfDay Then
                        If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteReglage", False, 0, Date.MinValue, Date.MinValue) = False Then
                            EnregistreLesLogPrg("PROBLEME", "VerifieHeureARRETEtARRETNR.Case CodeTRSReglage, problème dans l'enregistrement de la production!")
                        End If
                        SansHeureEquipeON = True
                    End If
                End If
                If SansHeureEquipeON = False Then
                    If HeureFinEquipe01.TimeOfDay > CDate("30/12/1899 00:00").TimeOfDay Then
                        If HeureFinEquipe02.TimeOfDay > CDate("30/12/1899 00:00").TimeOfDay Then
                            If Now > Now.Date + HeureFinEquipe01.TimeOfDay And Now < Now.Date + HeureDebEquipe02.TimeOfDay Then
                                ' Seconds since the last information from the machine. Example:
                                ' last information at 14:05:00 and Now at 14:10:00 gives 300; with
                                ' a limit of 180 the stop is recorded, and with a limit of 300 it
                                ' is not, because the test is strict.
                                DifTemps = CInt(DateDiff(DateInterval.Second, LsMachine(NoMachine).DateHeureDerniereInfo, Now))
                                If LsMachine(NoMachine).NbSecondeMachineSpecif = 0 Then
                                    NbSecondeLimite = LsMachine(NoMachine).NbSecondeMachineDef
                                Else
                                    NbSecondeLimite = LsMachine(NoMachine).NbSecondeMachineSpecif
                                End If
                                If DifTemps > NbSecondeLimite Then
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteReglage", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                    End If
                                End If
                            End If
                            If Now > Now.Date + HeureFinEquipe02.TimeOfDay Then
                                DifTemps = CInt(DateDiff(DateInterval.Second, LsMachine(NoMachine).DateHeureDerniereInfo, Now))
                                If LsMachine(NoMachine).NbSecondeMachineSpecif = 0 Then
                                    NbSecondeLimite = LsMachine(NoMachine).NbSecondeMachineDef
                                Else
                                    NbSecondeLimite = LsMachine(NoMachine).NbSecondeMachineSpecif
                                End If
                                If DifTemps > NbSecondeLimite Then
                                    If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteReglage", False, 0, Date.MinValue, Date.MinValue) = False Then
                                        MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Else
                            If HeureFinEquipe01.TimeOfDay <> CDate("30/12/1899 23:59:59").TimeOfDay Then
                                If Now > Now.Date + HeureFinEquipe01.TimeOfDay Then
                                    DifTemps = CInt(DateDiff(DateInterval.Second, LsMachine(NoMachine).DateHeureDerniereInfo, Now))
                                    If LsMachine(NoMachine).NbSecondeMachineSpecif = 0 Then
                                        NbSecondeLimite = LsMachine(NoMachine).NbSecondeMachineDef
                                    Else
                                        NbSecondeLimite = LsMachine(NoMachine).NbSecondeMachineSpecif
                                    End If
                                    If DifTemps > NbSecondeLimite Then
                                        If EnregistreMessageUDPDansBDD(NoMachine, "EnregistreARRETSuiteReglage", False, 0, Date.MinValue, Date.MinValue) = False Then
                                            MsgBox("Problème dans l'enregistrement de la production!", MsgBoxStyle.Critical, "ERREUR")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

        End Select

    End Sub


    ''' <summary>
    ''' Finds a machine by code, ignoring case, or adds it, then returns its 1-based index in
    ''' LsMachine. OrigineDem decides which fields are refreshed: 1 refreshes the last-information
    ''' time, 2 and 4 set the table counter, 4 also loads the OF/OP and counters, and 3 only
    ''' registers the machine.
    ''' </summary>
    Public Function VerifieLsMachine(ByVal CodeMachine As String, ByVal OrigineDem As Byte, ByVal Compteur As Integer, _
                                    Optional ByVal CodeTypeOF As String = "", Optional ByVal NoOF As Integer = 0, _
                                    Optional ByVal CptConfFin As Integer = 0, _
                                    Optional ByVal CptNCFin As Integer = 0, Optional ByVal BvNoOP As Integer = 0) As Short

        Dim I As Short, NoMachine As Short
        Dim NvelleMac As Boolean

        NvelleMac = False
        ' With an empty list the search is skipped. Otherwise a linear search runs and the first
        ' match wins, so a code that differs only by case is never added twice.
        If NbMachine = 0 Then
            NvelleMac = True
        Else
            NvelleMac = True
            For I = 1 To NbMachine
                If UCase(LsMachine(I).CodeMachine) = UCase(CodeMachine) Then
                    NvelleMac = False
                    NoMachine = I
                    Exit For
                End If
            Next
        End If
        If NvelleMac = True Then
            NbMachine += 1S
            ' Index 0 is never used; machines occupy 1 to NbMachine.
            ReDim Preserve LsMachine(NbMachine)
            NoMachine = NbMachine
            Call EnregistreLesLogPrg("NvelMac", "Fonction VerifieLsMachine , Ajout de la machine " & CodeMachine)
            LsMachine(NoMachine).CodeMachine = CodeMachine
            ' A new machine starts with no open row and no OF recap row (-1).
            LsMachine(NoMachine).CptPointDynamique = -1
            LsMachine(NoMachine).CptDynTbOFRecap = -1
            EnregistreMessageUDPDansBDD(NoMachine, "MiseAjourDonneeMacEtPlan", False, 0, Date.MinValue, Date.MinValue)

            ' NbLicBoitVu counts every new machine, whether or not it gets a licence.
            PubParamLicEtVersTRS.NbLicBoitVu = PubParamLicEtVersTRS.NbLicBoitVu + 1
            ' When MacSuiviONTbCdMac is off, every new machine competes for a box licence in
            ' arrival order. When it is on, only machines whose MacSuiviON is set can take one.
            ' MacSuiviTraiteON is set in every branch.
            If PubParamLicEtVersTRS.MacSuiviONTbCdMac = False Then
                ' Example: with 3 licences available and 3 already used, the fourth machine is
                ' kept with PrendreMessON False, so its messages are not taken.
                If PubParamLicEtVersTRS.NbLicBoitUtil < PubParamLicEtVersTRS.NbLicBoitDispo Then
                    PubParamLicEtVersTRS.NbLicBoitUtil += 1
                    LsMachine(NoMachine).MacSuiviTraiteON = True
                    LsMachine(NoMachine).PrendreMessON = True
                Else
                    LsMachine(NoMachine).MacSuiviTraiteON = True
                    LsMachine(NoMachine).PrendreMessON = False
                End If
            Else
                If LsMachine(NoMachine).MacSuiviON = True Then
                    If PubParamLicEtVersTRS.NbLicBoitUtil < PubParamLicEtVersTRS.NbLicBoitDispo Then
                        PubParamLicEtVersTRS.NbLicBoitUtil += 1
                        LsMachine(NoMachine).MacSuiviTraiteON = True
                        LsMachine(NoMachine).PrendreMessON = True
                    Else
                        LsMachine(NoMachine).MacSuiviTraiteON = True
                        LsMachine(NoMachine).PrendreMessON = False
                    End If
                Else
                    LsMachine(NoMachine).MacSuiviTraiteON = True
                    LsMachine(NoMachine).PrendreMessON = False
                End If
            End If

        End If

        ' Start-up (3) changes nothing here beyond the registration above.
        If OrigineDem <> 3 Then 'DemarrageSoft
            LsMachine(NoMachine).CodeMachine = CodeMachine
            Select Case OrigineDem
                Case 1  'InterrogeTbCptMac
                    LsMachine(NoMachine).DateHeureDerniereInfo = Now
                Case 2 'InterrogeDb
                    ' A counter of 0 is ignored. CptTableOK latches, so only the first nonzero
                    ' counter is kept until something clears the flag.
                    If Compteur <> 0 Then
                        If LsMachine(NoMachine).CptTableOK = False Then
                            LsMachine(NoMachine).CptTable = Compteur
                            LsMachine(NoMachine).CptTableOK = True
                        End If
                    End If
                Case 4
                    If Compteur <> 0 Then
                        If LsMachine(NoMachine).CptTableOK = False Then
                            LsMachine(NoMachine).CptTable = Compteur
                            LsMachine(NoMachine).CptTableOK = True
                        End If
                    End If
            End Select
        End If
        ' Loads the current OF/OP and sets the start, end and previous-end counters all to the
        ' given final counts, so the next count change is measured from there. Example: 120
        ' conforming and 5 nonconforming give 125 for each machine counter.
        If OrigineDem = 4 Then 'InterrogeDbWinTeletPiece'
            LsMachine(NoMachine).CodeMachine = CodeMachine
            LsMachine(NoMachine).OfOPActu.CodeTypeOF = CodeTypeOF
            LsMachine(NoMachine).OfOPActu.NoOF = NoOF
            LsMachine(NoMachine).OfOPActu.NoOP = BvNoOP
            LsMachine(NoMachine).CptMacDeb = CptConfFin + CptNCFin
            LsMachine(NoMachine).CptMacFin = CptConfFin + CptNCFin
            LsMachine(NoMachine).CptMacFinPrec = CptConfFin + CptNCFin
            LsMachine(NoMachine).CptConfDeb = CptConfFin
            LsMachine(NoMachine).CptConfFin = CptConfFin
            LsMachine(NoMachine).CptConfFinPrec = CptConfFin
            LsMachine(NoMachine).CptNCDeb = CptNCFin
            LsMachine(NoMachine).CptNCFin = CptNCFin
            LsMachine(NoMachine).CptNCFinPrec = CptNCFin
        End If
        VerifieLsMachine = CShort(NoMachine)

    End Function

    ''' <summary>
    ''' Reads the licence file and sets the demo flag and the licensed box and sensor counts. Every
    ''' failure path ends in demo mode with one box and one sensor.
    ''' </summary>
    Public Sub VerifieNoLicenceGestionTRS()
        ' Non-empty lines of the licence file, 1-based.
        Dim LsTxt() As String
        Dim TexteRecu As String, TexteCrypte As String
        Dim NbLign As Integer = 0
        Dim NomFic As String, NomFicCpltSys As String, FicLicTRS_ServXP As String
        Dim PubStNoLcTRS As PubStNoLcTRS

        ' The handler is installed only when PubComInterceptionErrON is set. Otherwise errors go
        ' to the caller and the demo fallback at PointErr is never reached.
        If PubComInterceptionErrON = True Then
            On Error GoTo PointErr
        End If
        AsLNbLc()

        NomFic = FedLivIcl()
        ' The application data folder is searched first. PbFLSON is set only when the file is
        ' found there; otherwise the system folder path is used.
        FicLicTRS_ServXP = CheminAccessDonneeAppliUtil(True)
        If Right(FicLicTRS_ServXP, 1) = "\" Then
            FicLicTRS_ServXP = FicLicTRS_ServXP & NomFic
        Else
            FicLicTRS_ServXP = FicLicTRS_ServXP & "\" & NomFic
        End If

        PbFLSON = False
        If System.IO.File.Exists(FicLicTRS_ServXP) = True Then
            NomFicCpltSys = FicLicTRS_ServXP
            PbFLSON = True
        Else
            NomFicCpltSys = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
            If Right(NomFicCpltSys, 1) = "\" Then
                NomFicCpltSys = NomFicCpltSys & NomFic
            Else
                NomFicCpltSys = NomFicCpltSys & "\" & NomFic
            End If
        End If

        ' NoLTRSST is the PC-specific value that the text extracted from the first file line must
        ' equal.
        PubStNoLcTRS = RenvNoLcTRS() 'Renvoie No Licence propre au PC on paramétrise ici la classe PuBStCstNoLcTRSPC
        ' No licence file means demo mode, limited to one box and one sensor.
        If My.Computer.FileSystem.FileExists(NomFicCpltSys) = False Then
            PubParamLicEtVersTRS.NoLicenceTRS = "VERSION DE DEMO"
            PubParamLicEtVersTRS.DemoON = True
            PubParamLicEtVersTRS.NbLicBoitDispo = 1
            PubParamLicEtVersTRS.NbLicCaptDispo = 1

            Call EnregistreLesLogPrg("LICENCE", "IL N'Y A PAS DE LICENCE POUR LE SYSTEME " & PubStNoLcTRS.NoLWin)

            Exit Sub
        End If

        Dim SReader As New StreamReader(NomFicCpltSys, True)
        ' Empty lines are skipped, so LsTxt(n) is the nth non-empty line. A file with no non-empty
        ' line leaves LsTxt as Nothing, and the read of LsTxt(1) below raises an error.
        Do
            TexteRecu = SReader.ReadLine
            If String.IsNullOrEmpty(TexteRecu) = False Then
                NbLign = NbLign + 1
                ReDim Preserve LsTxt(NbLign)
                LsTxt(NbLign) = TexteRecu
            End If
        Loop While TexteRecu IsNot Nothing
        SReader.Close()

        TexteCrypte = VerifieNoLicenceGestionTRSTxt(PubStNoLcTRS.NoLTRSST, LsTxt(1))

        ' Set before the comparison, so a valid licence with only one line gets one box and one
        ' sensor.
        PubParamLicEtVersTRS.NbLicBoitDispo = 1
        PubParamLicEtVersTRS.NbLicCaptDispo = 1

        If TexteCrypte = PubStNoLcTRS.NoLTRSST Then
            PubParamLicEtVersTRS.DemoON = False
            PubParamLicEtVersTRS.NoLicenceTRS = PubStNoLcTRS.NoLTRS
            If NbLign >= 2 Then
                TexteCrypte = VerifieNoLicenceGestionTRSTxt("000000000000000000000000000000000000", LsTxt(2))

                TexteCrypte = CryptDecTexte(TexteCrypte, DefAZ(), True)
                PubParamLicEtVersTRS.NbLicBoitDispo = CInt(TexteCrypte)
                If NbLign >= 3 Then
                    TexteCrypte = VerifieNoLicenceGestionTRSTxt("000000000000000000000000000000000000", LsTxt(3))

                    TexteCrypte = CryptDecTexte(TexteCrypte, DefAZ(), True)
                    PubParamLicEtVersTRS.NbLicCaptDispo = CInt(TexteCrypte)
                End If
            End If
        Else
            ' A mismatch gives demo mode with the counts of 1 set above.
            PubParamLicEtVersTRS.NoLicenceTRS = "VERSION DE DEMO"
            PubParamLicEtVersTRS.DemoON = True
        End If

        ' Keeps the normal path from running into the handler.
        Exit Sub

PointErr:
        ' If the error happened before RenvNoLcTRS returned, PubStNoLcTRS is still at its default
        ' and the logged number is empty.
        Call EnregistreLesLogPrg("LICENCE", "IL N'Y A PAS DE LICENCE POUR LE SYSTEME " & PubStNoLcTRS.NoLWin)
        PubParamLicEtVersTRS.NoLicenceTRS = "VERSION DE DEMO"
        PubParamLicEtVersTRS.DemoON = True
        PubParamLicEtVersTRS.NbLicBoitDispo = 1
        PubParamLicEtVersTRS.NbLicCaptDispo = 1
    End Sub


    ''' <summary>
    ''' Rewrites the whole SuiviLic.Log on each call: an INI-like section with the licence counters,
    ''' then one table row per machine with its code, last-information time and licence flags.
    ''' </summary>
    Public Sub VerifieNoLicenceGestionTRSEcritFic()
        Dim TexteEcrit As String
        Dim I As Integer
        Dim LngEspace As String = Space(50)


        If PubComInterceptionErrON = True Then
            On Error GoTo PointErr
        End If
        If FicLoGTRS_ServXP_OK = False Then
            If Right(DossierEchangeTabletteTRS, 1) = "\" Then
                FicLoGTRS_ServXP = DossierEchangeTabletteTRS & "\SuiviLic.Log"
            Else
                FicLoGTRS_ServXP = DossierEchangeTabletteTRS & "\SuiviLic.Log"
            End If
            FicLoGTRS_ServXP_OK = True
        End If

        ' The text is built in full first and then written in one go.
        TexteEcrit = "[SuiviLicEtUtil]" & vbNewLine

        TexteEcrit = TexteEcrit & "NoLicence=" & PubParamLicEtVersTRS.NoLicenceTRS & vbNewLine

        If PubParamLicEtVersTRS.MacSuiviONTbCdMac = True Then
            TexteEcrit = TexteEcrit & "MacSuiviONTbCdMac=Oui" & vbNewLine
        Else
            TexteEcrit = TexteEcrit & "MacSuiviONTbCdMac=Non" & vbNewLine
        End If
        TexteEcrit = TexteEcrit & "NbLicBoitDispo=" & Format(PubParamLicEtVersTRS.NbLicBoitDispo, "0") & vbNewLine

        TexteEcrit = TexteEcrit & "NbLicBoitUtil=" & Format(PubParamLicEtVersTRS.NbLicBoitUtil, "0") & vbNewLine
        TexteEcrit = TexteEcrit & "NbLicBoitVu=" & Format(PubParamLicEtVersTRS.NbLicBoitVu, "0") & vbNewLine

        TexteEcrit = TexteEcrit & vbNewLine

        TexteEcrit = TexteEcrit & "[LsBoitOuMac]" & vbNewLine

        TexteEcrit = TexteEcrit & "| Code Mac | Date/H Dern Info  | MacSuiviON | PrendreMessON |" & vbNewLine
        For I = 1 To NbMachine
            ' The code is padded with 50 spaces and cut to 10 characters so the columns line up;
            ' longer codes are truncated in the report.
            TexteEcrit = TexteEcrit & "|" & Left(LsMachine(I).CodeMachine & LngEspace, 10) & "|" & Format(LsMachine(I).DateHeureDerniereInfo, "General Date") & "|" & _
                                    "    " & If(LsMachine(I).MacSuiviON = True, "Oui", "Non") & "     |" & _
                                    "      " & If(LsMachine(I).PrendreMessON = True, "Oui", "Non") & "      |" & vbNewLine
        Next I

        ' This StreamWriter constructor replaces any existing file instead of appending to it.
        Dim WMaIni As New StreamWriter(FicLoGTRS_ServXP)
        WMaIni.Write(TexteEcrit)
        WMaIni.Close()


        Exit Sub

PointErr:
        Call EnregistreLesLogPrg("Erreur", "Module_GestionTRS.VerifieNoLicenceGestionTRSEcritFic - Erreur suivante : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Builds a string with one character of BvTxtLu for each character of BvTxtMod; only the
    ''' length of BvTxtMod is used. K cycles 1 to 5 and N advances by K+1, so the positions read are
    ''' 2, 5, 9, 14, 20, 22, 25, 29, 34, 40, and so on, 20 further for each cycle. Mid returns ""
    ''' past the end, so a short BvTxtLu gives a shorter result. Example: a 36-character model reads
    ''' up to position 142.
    ''' </summary>
    Public Function VerifieNoLicenceGestionTRSTxt(ByVal BvTxtMod As String, ByVal BvTxtLu As String) As String
        Dim I As Integer, N As Integer, K As Integer
        Dim TxtTriCrypte As String = ""

        K = 0 : N = 0
        For I = 1 To Len(BvTxtMod)
            K = K + 1
            If K = 6 Then K = 1
            N = N + K + 1
            TxtTriCrypte = TxtTriCrypte & Mid(BvTxtLu, N, 1)
        Next I
        Return TxtTriCrypte

    End Function

    ''' <summary>
    ''' Sensors seen so far, 1-based, index 0 unused. The size follows NbLicCaptVu, and each entry
    ''' keeps the decision taken when the sensor first appeared.
    ''' </summary>
    Private LsVerMessCpt(0) As PubStVerMessCpt

    ''' <summary>
    ''' Sensor licence gate, as VerifieLsMachine is for boxes: a sensor (machine code of a #CPT01# message) not seen yet
    ''' takes a sensor licence while one is free. Only the messages of a sensor holding a licence are taken; a refused
    ''' sensor is logged once.
    ''' </summary>
    Public Function VerifSiMessCpt24PrisEnCpte(ByVal TexteRecu As String) As Boolean
        ' The sensor code is the text before the first "#". A message without "#" uses the whole
        ' text, and an empty message gives "".
        Dim CodeMacCpt As String = Split(TexteRecu, "#")(0)
        For I As Integer = 1 To PubParamLicEtVersTRS.NbLicCaptVu
            ' A known sensor returns its earlier decision, so a refused sensor is logged only on
            ' its first message.
            If UCase(LsVerMessCpt(I).CodeMacCpt) = UCase(CodeMacCpt) Then Return LsVerMessCpt(I).PrendreON
        Next
        ' A new sensor is counted as seen before the licence check, whatever the outcome.
        PubParamLicEtVersTRS.NbLicCaptVu += 1
        ReDim Preserve LsVerMessCpt(PubParamLicEtVersTRS.NbLicCaptVu)
        LsVerMessCpt(PubParamLicEtVersTRS.NbLicCaptVu).CodeMacCpt = CodeMacCpt
        If PubParamLicEtVersTRS.NbLicCaptUtil < PubParamLicEtVersTRS.NbLicCaptDispo Then
            PubParamLicEtVersTRS.NbLicCaptUtil += 1
            LsVerMessCpt(PubParamLicEtVersTRS.NbLicCaptVu).PrendreON = True
        Else
            EnregistreLesLogPrg("INFO", "Le message suivant " & TexteRecu & " n'est pas pris en compte, nombre de licence(s) capteur dépassé")
        End If
        Return LsVerMessCpt(PubParamLicEtVersTRS.NbLicCaptVu).PrendreON
    End Function

    ''' <summary>
    ''' Name of the licence file, looked for in the application data folder, then in the system folder.
    ''' </summary>
    Public Function FedLivIcl() As String
        Return "LicenceGestionTRS.Lic"
    End Function

    ''' <summary>
    ''' Arithmetic shift of a character code by Decalage.
    ''' </summary>
    Public Function FonctionDecalageArithmetique(ByVal Valeur As Byte, ByVal Decalage As Integer) As Long
        ' Returned as Long, so no Byte overflow occurs. Example: 65 shifted by 3 gives 68, and 250
        ' shifted by 10 gives 260.
        Return CLng(Valeur) + Decalage
    End Function

    ''' <summary>
    ''' Licence text encoding: not available in this build. It raises an error, which the callers' handlers turn into
    ''' demo mode (reading) or a logged error (writing).
    ''' </summary>
    Public Function CryptDecTexte(ByVal Texte As String, ByVal Cle As String, ByVal Decrypter As Boolean) As String
        Throw New NotSupportedException("Codage de licence non disponible")
    End Function

    ''' <summary>
    ''' Encoding of a licence file line: not available in this build, it raises an error (see CryptDecTexte).
    ''' </summary>
    Public Function FicLsLn(ByVal Texte As String) As String
        Throw New NotSupportedException("Codage de licence non disponible")
    End Function

    ''' <summary>
    ''' Records the licence declared with DEF (customer, launch number, counts) under ParamTRS\Licence and logs it.
    ''' </summary>
    Public Sub AsENbLc(ByVal NomEntreprise As String, ByVal NoLancement As String, ByVal NbBoitier As Integer, ByVal NbCapteur As Integer)
        ' Registry.SetValue takes a full path that starts with a root key name and creates the key
        ' if it is missing.
        Dim Clef As String = PubNomClefParamTRS & "\Licence"
        Registry.SetValue(Clef, "NomEntreprise", NomEntreprise)
        Registry.SetValue(Clef, "NoLancement", NoLancement)
        ' The Integer counts are stored as DWORD values.
        Registry.SetValue(Clef, "NbBoitier", NbBoitier)
        Registry.SetValue(Clef, "NbCapteur", NbCapteur)
        EnregistreLesLogPrg("LICENCE", "Licence définie pour " & NomEntreprise & " n° " & NoLancement & " : " & NbBoitier & " boîtier(s), " & NbCapteur & " capteur(s)")
    End Sub

    ''' <summary>
    ''' Logs the licence declared with DEF, if any, before the licence file is checked.
    ''' </summary>
    Public Sub AsLNbLc()
        Dim Clef As String = PubNomClefParamTRS & "\Licence"
        ' Registry.GetValue returns the "" default when the value is missing and Nothing when the
        ' key itself is missing.
        Dim NomEntreprise As String = TestVide2(Registry.GetValue(Clef, "NomEntreprise", ""))
        ' The log line is written only when a company name is recorded.
        If NomEntreprise <> "" Then EnregistreLesLogPrg("LICENCE", "Licence déclarée pour " & NomEntreprise & " n° " & TestVide2(Registry.GetValue(Clef, "NoLancement", "")) & " : " & TestVide2(Registry.GetValue(Clef, "NbBoitier", "")) & " boîtier(s), " & TestVide2(Registry.GetValue(Clef, "NbCapteur", "")) & " capteur(s)")
    End Sub

End Module
