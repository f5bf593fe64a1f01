Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32

Public Class Formulaire_SuiviTRS

    ''' <summary>
    ''' Moment of the last day split. Load sets it to midnight of the start day, and each successful
    ''' split in the timer sets it to Now. The tick compares only its day-of-month with today's to
    ''' detect a change of day, and it is also the base for the two-minute window before the next
    ''' split.
    ''' </summary>
    Private DateDernierScinde As DateTime
    ''' <summary>
    ''' Next moments at which the timer splits records for the configured hours PubHeureArret01 to
    ''' 03. Each is computed as today at that hour, pushed one day forward if already past; a
    ''' configured hour of 0 leaves it unset and disables that split.
    ''' </summary>
    Private DateHeureArret01 As DateTime
    Private DateHeureArret02 As DateTime
    Private DateHeureArret03 As DateTime
    ''' <summary>
    ''' Next moment the machine status files are due. It starts 30 seconds after load, moves to Now
    ''' plus 30 seconds after each write, and is pushed 4 minutes later when it falls just before a
    ''' day split.
    ''' </summary>
    Private DateHeureProchEnrStatutMac As DateTime
    ''' <summary>
    ''' Address typed once through the test buttons and reused by both of them until the application
    ''' ends.
    ''' </summary>
    Dim AdIpBoitTest As String

    ''' <summary>
    ''' Goes through SubQuitterApplication so the exit flag is set and ArretGestionTRS runs before
    ''' the application exits.
    ''' </summary>
    Private Sub BoutonQuitterApplication_Click(sender As Object, e As EventArgs) Handles BoutonQuitterApplication.Click
        SubQuitterApplication()
    End Sub
    ''' <summary>
    ''' Hiding removes the window from the taskbar, so the tray icon and its menu become the only
    ''' way back to the form (ElementMenuAgrandir).
    ''' </summary>
    Private Sub BoutonReduireApplication_Click(sender As Object, e As EventArgs) Handles BoutonReduireApplication.Click
        Me.WindowState = FormWindowState.Minimized
        Me.Hide()
        IconeNotification.Visible = True
    End Sub


    Private Sub ElementMenuAgrandir_Click(sender As Object, e As EventArgs) Handles ElementMenuAgrandir.Click
        ' Same pattern in most handlers: with interception on, an error jumps to GestionErreur and
        ' is shown or logged; with it off, the error reaches the debugger unhandled.
        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        ' Restoring acts only on a minimized or hidden form (Mono reads a hidden form back as Normal); a
        ' form already shown is left alone.
        If Me.WindowState <> FormWindowState.Minimized And Me.Visible = True Then
            Exit Sub
        End If

        ' The form is shown before its state is set back to Normal, because changing WindowState
        ' alone does not make a hidden form visible again.
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Exit Sub
GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".AgrandirToolStripMenuItem_Click")
    End Sub
    Private Sub ElementMenuAPropos_Click(sender As Object, e As EventArgs) Handles ElementMenuAPropos.Click
        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        ' Modal, but the WinForms message loop keeps running while it is open, so Minuterie_Tick
        ' goes on firing behind the dialog.
        Form_APropos.ShowDialog()
        Exit Sub
GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".ElementMenuAPropos_Click")
    End Sub

    ''' <summary>
    ''' Opens each configured log file through Explorer. Shell is called with Wait set to False, so
    ''' the handler returns at once and each file opens in its own minimized window.
    ''' </summary>
    Private Sub ElementMenuFicLog_Click(sender As Object, e As EventArgs) Handles ElementMenuFicLog.Click

        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        ' The three paths are tested separately: empty ones are skipped, so a click opens anywhere
        ' from zero to three windows.
        If Not String.IsNullOrEmpty(PubNomFicLogPRG) Then
            Shell("Explorer.Exe " & PubNomFicLogPRG, AppWinStyle.MinimizedFocus, False)
        End If

        If Not String.IsNullOrEmpty(PubNomFicLogJPRGMac) Then
            Shell("Explorer.Exe " & PubNomFicLogJPRGMac, AppWinStyle.MinimizedFocus, False)
        End If

        If Not String.IsNullOrEmpty(PubNomFicLogJPRGGlob) Then
            Shell("Explorer.Exe " & PubNomFicLogJPRGGlob, AppWinStyle.MinimizedFocus, False)
        End If

        Exit Sub

GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".ElementMenuFicLog_Click")
    End Sub

    ''' <summary>
    ''' Uses the VB default instance, so a second click reuses the same window rather than creating
    ''' a new one.
    ''' </summary>
    Private Sub ElementMenuOutilSysteme_Click(sender As Object, e As EventArgs) Handles ElementMenuOutilSysteme.Click

        Form_OutilSysteme.Show()

    End Sub

    Private Sub ElementMenuParamApplication_Click(sender As Object, e As EventArgs) Handles ElementMenuParamApplication.Click

        Form_ParametreApplication.Show()

    End Sub

    ''' <summary>
    ''' PubSuiviComEnCour is set to 0 at load and to 1 here, and a value of 2 makes this click do
    ''' nothing. Otherwise PubPileMessSuivi is emptied before the window opens, so a new tracking
    ''' window starts without messages left from before.
    ''' </summary>
    Private Sub ElementMenuSuiviCom_Click(sender As Object, e As EventArgs) Handles ElementMenuSuiviCom.Click

        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        If PubSuiviComEnCour = 2 Then
            Exit Sub
        End If

        PubSuiviComEnCour = 1
        PubPileMessSuivi.Clear()

        ' A new instance on each click, unlike the default-instance forms above, so several filter
        ' windows can be open at the same time.
        Dim FormSuiviCom As Form_SuiviComFiltre = New Form_SuiviComFiltre

        FormSuiviCom.Show()

        Exit Sub
GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".ElementMenuSuiviCom_Click")
    End Sub

    ''' <summary>
    ''' Closing the form by any means goes through the same shutdown as the Quit button and menu.
    ''' </summary>
    Private Sub Formulaire_SuiviTRS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        SubQuitterApplication()
    End Sub

    ''' <summary>
    ''' Startup runs in a fixed order: version and licence, registry settings, pending compaction,
    ''' exchange-folder watcher, first-time install when no database path is set, shift hours and
    ''' code lists, database structure check, opening of the tables, receiving thread, then the
    ''' timer. Any Exit Sub before the timer line leaves the form open with no processing. An error
    ''' after the trap is armed either stops the application (missing Access provider) or logs and
    ''' restarts it.
    ''' </summary>
    Private Sub Formulaire_SuiviTRS_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim DateHeure As DateTime
        Dim ChoixBase As String

        Dim SousChoix As String

        ' Every handler and the branches below read this flag. True traps errors into the
        ' GestionErreur labels; False lets errors propagate, shows the test buttons and offers the
        ' other-configuration prompt.
        PubComInterceptionErrON = True

        PubParamLicEtVersTRS.NoVersionTRS = "25-02-24 11:05 - BDD : 31"
        PubParamLicEtVersTRS.NoVersionFicEch = "19-03-10"
        ' Set to the start day's midnight so the day-change test in the timer stays quiet until
        ' the date actually changes.
        DateDernierScinde = Now.Date
        ' Minuterie_Tick returns at once while this flag is False, even though the timer stays
        ' enabled.
        ExecuterMinuteriePrinON = True
        DateHeureDemApp = Now
        'Aucun suivi en temps réel 
        PubSuiviComEnCour = 0

        VerifierVersionAppli("Gestion_TRS_16")

        If PubComInterceptionErrON = False Then
            BoiteMessageVELDANIA("Attention, l'interception d'erreur est désactivée, mode débogage uniquement", MsgBoxStyle.Exclamation, "ATTENTION")
            BtnAllume.Visible = True
            BtnEteint.Visible = True
            BtnTestUnTruc.Visible = True
        Else
            BtnAllume.Visible = False
            BtnEteint.Visible = False
            BtnTestUnTruc.Visible = False
        End If

        PubCptPointDynamiqueMax = -1
        CptPointageMax = -1

        ' The trap is armed only from here on, so a failure in the version check or the debug
        ' block above is not caught by the handler at the end of Load.
        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If


        ChoixBase = ""
        DateHeure = Nothing
        SousChoix = ""

        LabVersion.Text = "Votre version : " & PubParamLicEtVersTRS.NoVersionTRS

        ' Registry.CurrentUser.Name gives the full root name (HKEY_CURRENT_USER), which
        ' Registry.GetValue and SetValue need at the start of a key path. GetValue returns the
        ' supplied default "" when a value is missing, and Nothing when the key itself is missing;
        ' String.IsNullOrEmpty treats both as empty below.
        PubNomClefParamTRS = Registry.CurrentUser.Name & "\Software\Veldania Info\ParamTRS"
        If PubComInterceptionErrON = False Then
            IconeNotification.Text = "Gestion TRS VELDANIA - Mode débogage : " & SousChoix

            ' Appending a sub-key lets one machine keep a separate parameter set under the main
            ' key. A cancelled or empty answer keeps the main key.
            If MsgBox("Mode débogage, souhaitez vous utiliser l'application TRS dans une autre configurations? (AssistInstall par exemple)?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "QUESTION") = MsgBoxResult.Yes Then
                'Demande du nom de la configuration de paramètres
                SousChoix = InputBox("Merci d'entrer le nom de l'autre paramétrage!", "QUESTION", "AssistInstall")
                If Not String.IsNullOrEmpty(SousChoix) Then
                    PubNomClefParamTRS = PubNomClefParamTRS & "\" & SousChoix
                    IconeNotification.Text = "Gestion TRS VELDANIA - Mode débogage : " & SousChoix
                End If

            End If
        End If

        ' An empty path here marks a first run and leads to the install block further down.
        PubCheminEtNomBaseDeDonneeTRS = Registry.GetValue(PubNomClefParamTRS, "CheminEnNomBDDTrs", "")
        EnregistreLesLogPrg("APPLICATION", "Démarrage de l'application - Version : " & PubParamLicEtVersTRS.NoVersionTRS & " - Version fichiers d'échange : " & PubParamLicEtVersTRS.NoVersionFicEch)
        VerifieNoLicenceGestionTRS()

        ' ChoixBase is used here as the text of the startup message, and later reset and used
        ' again for paths.
        If PubParamLicEtVersTRS.DemoON = True Then
            MsgBoxVELDANIAGestionTRS("Version de démo", "Version application : " & PubParamLicEtVersTRS.NoVersionTRS & vbCrLf & "Pas de licence!" & vbCrLf & "Suivi d'un seul boîtier (le premier détecté)." & vbCrLf & "Et d'un seul capteur (le premier détecté).", 10007)
        Else
            ChoixBase = "Version application : " & PubParamLicEtVersTRS.NoVersionTRS & vbCrLf & "N° de licence " & PubParamLicEtVersTRS.NoLicenceTRS
            If PubParamLicEtVersTRS.NbLicBoitDispo = 1 Then
                ChoixBase = ChoixBase & vbCrLf & "Suivi d'un boîtier."
            Else
                ' Format with "0" prints the count without decimals and chooses the plural line;
                ' for example, 3 gives "Suivi de 3 boîtiers.", while exactly 1 uses the singular
                ' sentence above.
                ChoixBase = ChoixBase & vbCrLf & "Suivi de " & Format(PubParamLicEtVersTRS.NbLicBoitDispo, "0") & " boîtiers."
            End If


            If PubParamLicEtVersTRS.NbLicCaptDispo = 1 Then
                ChoixBase = ChoixBase & vbCrLf & "Suivi d'un capteur."
            Else
                ChoixBase = ChoixBase & vbCrLf & "Suivi de " & Format(PubParamLicEtVersTRS.NbLicCaptDispo, "0") & " capteurs."
            End If


            MsgBoxVELDANIAGestionTRS("Démarrage", ChoixBase, 3009)

        End If

        ' Showing the form in the taskbar keeps the setup dialogs reachable while the main form is
        ' still hidden.
        If String.IsNullOrEmpty(PubCheminEtNomBaseDeDonneeTRS) Then
            Me.ShowInTaskbar = True
            MsgBox("Merci de suivre la procédure de paramétrage automatique", MsgBoxStyle.MsgBoxHelp, "OBLIGATOIRE")
            PubParAppAutoON = True
        End If

        LigneCommandeCompactage = Registry.GetValue(PubNomClefParamTRS, "LigneCommandeCompactage", "")

        ' The date is stored as text. When it is missing, a date in 1900 stands in, so the timer
        ' sees the last compaction as earlier than any day and compaction can be due on the first
        ' eligible day.
        SousChoix = TestVide2(Registry.GetValue(PubNomClefParamTRS, "DateHeureDernierCompactage", ""))
        If String.IsNullOrEmpty(SousChoix) Then
            DateHeureDernierCompactage = CDate("01/01/1900")
        Else
            DateHeureDernierCompactage = CDate(SousChoix)
        End If

        ' The timer sets this flag to "1" just before restarting, so the command runs here, before
        ' any table is opened. Resetting the flag to "0" afterwards makes it run once per request;
        ' with an empty command line, the flag stays "1".
        If Registry.GetValue(PubNomClefParamTRS, "CompactageDemandeON", "") = "1" Then

            If Not String.IsNullOrEmpty(LigneCommandeCompactage) Then
                EnregistreLesLogPrg("COMPACTAGE", "Lancement de la commande suivante : " & LigneCommandeCompactage)
                ' Shell waits for the command to end, so the database is not used while it is
                ' compacted; the 10-second pause follows.
                Shell(LigneCommandeCompactage, AppWinStyle.MinimizedFocus, True)
                PauseEnSeconde(10)
                DateHeureDernierCompactage = Now
                ' Written back in the fixed dd/MM/yyyy HH:mm:ss form that the CDate read above
                ' parses at the next start.
                Registry.SetValue(PubNomClefParamTRS, "DateHeureDernierCompactage", Format(DateHeureDernierCompactage, "dd/MM/yyyy HH:mm:ss"))
                Registry.SetValue(PubNomClefParamTRS, "CompactageDemandeON", "0")
            End If
        End If

        ' Val returns 0 for a missing or non-numeric value, which falls back to 8901; for example,
        ' "abc" and "" both give 8901.
        NoDeSocketUDP = Val(Registry.GetValue(PubNomClefParamTRS, "NoDeSocketUDP", ""))
        If NoDeSocketUDP = 0 Then NoDeSocketUDP = 8901

        DossierEchangeInfoGPAFC = TestVide2(Registry.GetValue(PubNomClefParamTRS, "DossierEchangeGPSuiviTRS", ""))

        ' A configured but missing folder only warns and startup goes on without a watcher. If the
        ' watcher cannot be opened after its retries, the application restarts instead.
        If Not String.IsNullOrEmpty(DossierEchangeInfoGPAFC) Then
            If My.Computer.FileSystem.DirectoryExists(DossierEchangeInfoGPAFC) = False Then
                MsgBox("Impossible de trouver le chemin vers le dossier d'échange " & DossierEchangeInfoGPAFC, vbCritical, "ERREUR")
            Else
                ' OuvrirObservateurFichierEchangeGPAO already retries five times with one-second
                ' pauses before returning False.
                If OuvrirObservateurFichierEchangeGPAO() = False Then
                    Application.Restart()
                    Exit Sub
                End If
                'on créer le fichier de retour
                TraiteFichierEchangeGPAOTRS(True)
            End If
        End If


        ' This folder must hold lsCodeMac.Txt and lsCodeTRS.Txt; both are opened unconditionally
        ' further down, and a missing file sends Load to its error path.
        DossierEchangeTabletteTRS = TestVide2(Registry.GetValue(PubNomClefParamTRS, "DossierEchangeTabletteTRS", ""))


        ' These four codes fall back to fixed defaults when unset. The timer compares
        ' CodeTRSTravail with a machine's current code before recording a counter reset, and the
        ' three stop and setting codes select the shift-hour check.
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CodeTRSTravail", "")
        If String.IsNullOrEmpty(SousChoix) = True Then
            CodeTRSTravail = "DPROD"
        Else
            CodeTRSTravail = SousChoix
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CodeTRSArret", "")
        If String.IsNullOrEmpty(SousChoix) = True Then
            CodeTRSArret = "ARRETNR"
        Else
            CodeTRSArret = SousChoix
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CodeTRSArretNormal", "")
        If String.IsNullOrEmpty(SousChoix) = True Then
            CodeTRSArretNormal = "ARRET"
        Else
            CodeTRSArretNormal = SousChoix
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CodeTRSReglage", "")
        If String.IsNullOrEmpty(SousChoix) = True Then
            CodeTRSReglage = "REGL"
        Else
            CodeTRSReglage = SousChoix
        End If

        ' Only "1" turns these flags on. Any other value leaves the flag unchanged, unlike
        ' EnrLogComON and GererCodeTRSAvtArret, which are also set to False.
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "PreRensCodeArretON", "")
        If SousChoix = "1" Then
            PreRensCodeArretON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "ChgtCTrsArrReglON", "")
        If SousChoix = "1" Then
            PubChgtCTrsArrReglON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "EnrLogComON", "")
        If SousChoix = "1" Then
            PubEnrLogComON = True
        Else
            PubEnrLogComON = False
        End If

        ' Hour of the day from which compaction may start; a missing value gives 0, so any hour
        ' qualifies.
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "HeureCompactageBase", "")
        HeureCompactageBase = Val(SousChoix)

        ' One flag per weekday, matched against Weekday(Now) in the timer's compaction check.
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageLundiON", "")
        If SousChoix = "1" Then
            CompactageLundiON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageMardiON", "")
        If SousChoix = "1" Then
            CompactageMardiON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageMercrediON", "")
        If SousChoix = "1" Then
            CompactageMercrediON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageJeudiON", "")
        If SousChoix = "1" Then
            CompactageJeudiON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageVendrediON", "")
        If SousChoix = "1" Then
            CompactageVendrediON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageSamediON", "")
        If SousChoix = "1" Then
            CompactageSamediON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "CompactageDimancheON", "")
        If SousChoix = "1" Then
            CompactageDimancheON = True
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "GererCodeTRSAvtArret", "")
        If SousChoix = "1" Then
            GererCodeTRSAvtArret = True
        Else
            GererCodeTRSAvtArret = False
        End If

        ' At least 1 is kept: an empty value, "0" or text Val cannot read all give 1, while "5"
        ' gives 5.
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "NbPceApBloqPassDPROD", "")
        If String.IsNullOrEmpty(SousChoix) = True Then
            PubNbPceApBloqPassDPROD = 1
        ElseIf Val(SousChoix) = 0 Then
            PubNbPceApBloqPassDPROD = 1
        Else
            PubNbPceApBloqPassDPROD = Val(SousChoix)
        End If


        ' First-time install: pick a folder, write the database, templates and folders from
        ' embedded resources, record the paths in the registry, then restart so Load runs again
        ' with those values.
        If String.IsNullOrEmpty(PubCheminEtNomBaseDeDonneeTRS) = True Then

            MessageBox.Show(Form.ActiveForm, "Merci d'indiquer le dossier ou doivent être installé les fichiers nécessaires!", "Installation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim FolderBrowserDialog1 As New FolderBrowserDialog
            FolderBrowserDialog1.ShowDialog()

            ' An empty selection, which is also what a cancelled dialog leaves, ends the process
            ' through End, which stops at once without closing events.
            If String.IsNullOrWhiteSpace(FolderBrowserDialog1.SelectedPath) = True Then
                MessageBox.Show(Form.ActiveForm, "Il manque le dossier d'installation, impossible de lancer l'application!", "ERREUR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            Else

                ' Keeps this form above other windows while the install prompts are shown.
                Me.TopMost = True

                ' The machine code is required and is passed with the folder to CreatFicXML; End
                ' stops the application if it is left empty.
                SousChoix = InputBox("Merci d'entrer le code de la première machine que vous allez paramétrer" & vbCrLf & "Vouss pourrez plus tard le changer dans le fichier ParamLiaisonGP.Xml", "OBLIGATOIRE")
                If String.IsNullOrEmpty(SousChoix) = True Then
                    MessageBox.Show(Form.ActiveForm, "Paramètre obligatoire, impossible de continuer!", "ERREUR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If

                ChoixBase = FolderBrowserDialog1.SelectedPath

                ' Adds a trailing separator so that every file and folder name below can be
                ' appended directly.
                If Strings.Right(ChoixBase, 1) = "\" = False Then
                    ChoixBase = ChoixBase & "\"
                End If


                System.IO.File.WriteAllBytes(ChoixBase & "System.Mdw", My.Resources.System)

                Dim CheminSysteme = ChoixBase & "EchTab"
                If My.Computer.FileSystem.DirectoryExists(CheminSysteme) = False Then
                    My.Computer.FileSystem.CreateDirectory(CheminSysteme)
                End If

                Dim NomBaseDonneeTRS = "Base TRS VELDANIA.Accdb"

                CheminSysteme = ChoixBase & NomBaseDonneeTRS
                ' The database path is recorded before the database file itself is written. If a
                ' later write fails, the next start sees a path, skips the install and stops at
                ' the missing-database check.
                Microsoft.Win32.Registry.SetValue(PubNomClefParamTRS, "CheminEnNomBDDTrs", CheminSysteme)

                CreatFicXML(ChoixBase, SousChoix)

                System.IO.File.WriteAllBytes(CheminSysteme, My.Resources.Base_TRS_VELDANIA)

                CheminSysteme = ChoixBase & "EchGP"
                If My.Computer.FileSystem.DirectoryExists(CheminSysteme) = False Then
                    My.Computer.FileSystem.CreateDirectory(CheminSysteme)
                End If

                Microsoft.Win32.Registry.SetValue(PubNomClefParamTRS, "DossierEchangeGPSuiviTRS", CheminSysteme)

                CheminSysteme = ChoixBase & "EchTab"

                If My.Computer.FileSystem.DirectoryExists(CheminSysteme) = False Then
                    My.Computer.FileSystem.CreateDirectory(CheminSysteme)
                End If

                Microsoft.Win32.Registry.SetValue(PubNomClefParamTRS, "DossierEchangeTabletteTRS", CheminSysteme)

                '2024.02.02 - AJOUT FICHIER CSS POUR GESTION RESPONSIVE

                CheminSysteme = ChoixBase & "EchTab\css"

                If My.Computer.FileSystem.DirectoryExists(CheminSysteme) = False Then
                    My.Computer.FileSystem.CreateDirectory(CheminSysteme)
                End If

                CheminSysteme = ChoixBase & "EchTab\css\stylePrincipal.css"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.stylePrincipal)

                CheminSysteme = ChoixBase & "EchTab\css\Large.css"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.Large)

                CheminSysteme = ChoixBase & "EchTab\css\mediumPlus.css"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.mediumPlus)

                CheminSysteme = ChoixBase & "EchTab\css\medium.css"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.medium)

                CheminSysteme = ChoixBase & "EchTab\css\phone.css"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.phone)

                CheminSysteme = ChoixBase & "EchTab\HTMLAtVELDANIA.txt"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.HTMLAtVELDANIA)

                CheminSysteme = ChoixBase & "EchTab\HTMLMAC.txt"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.HTMLMAC)

                CheminSysteme = ChoixBase & "EchTab\lsCodeMac.Txt"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.LsCodeMAC)

                CheminSysteme = ChoixBase & "EchTab\lsCodeTRS.Txt"
                ' Only this template is written with the system's default ANSI encoding; the other
                ' WriteAllText calls use the method's default UTF-8.
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.LsCodeTRS, System.Text.Encoding.Default)

                CheminSysteme = ChoixBase & "EchTab\ParAppli.Ini"
                System.IO.File.WriteAllText(CheminSysteme, My.Resources.ParAppli)

                CheminSysteme = ChoixBase & "EchTab\Images"
                If My.Computer.FileSystem.DirectoryExists(CheminSysteme) = False Then
                    My.Computer.FileSystem.CreateDirectory(CheminSysteme)
                End If

                CheminSysteme = ChoixBase & "EchTab\Images\SAFC.png"
                ' Image.Save writes through GDI+, which does not take "\" as a separator off Windows.
                My.Resources.SAFC.Save(CheminSysteme.Replace("\", IO.Path.DirectorySeparatorChar))

                MessageBox.Show(Form.ActiveForm, "Merci de définir les horaires pas défaut" & vbCrLf & "Penser à les enregistrer avant de fermer la fenètre" & vbCrLf & "Vous pourrez les changer ensuite!", "OBLIGATOIRE", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Modal, so the restart below waits until the default-hours window is closed.
                Form_ParametreParDefaut.ShowDialog()

                ' Both branches leave Load here (End in debug mode, Restart otherwise), so the
                ' rest of Load always runs on a fresh start that reads the values just written.
                If PubComInterceptionErrON = False Then
                    MessageBox.Show(Form.ActiveForm, "Vous êtes en mode débogage, merci de relancer l'application manuellement", "POUR INFO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End
                Else
                    MessageBox.Show(Form.ActiveForm, "L'application doit maintenant redémarrer!", "POUR INFO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Application.Restart()
                    Exit Sub
                End If
            End If


            Form_ParametreApplication.ShowDialog()

            If String.IsNullOrEmpty(PubCheminEtNomBaseDeDonneeTRS) = True Then
                MsgBox("Il manque le nom de la base de donnée TRS, impossible de continuer, l'application va être arrêtée!", MsgBoxStyle.Critical, "ERREUR")
                Application.Exit()
            End If
        End If

        ' A missing file ends Load before the timer is enabled, leaving the form with no
        ' processing.
        If My.Computer.FileSystem.FileExists(PubCheminEtNomBaseDeDonneeTRS) = False Then
            MsgBox("Il manque la base de données TRS, impossible de lancer l'application", MsgBoxStyle.Critical, "ERREUR")
            Exit Sub
        End If

        Dim NomDossier As String
        ChoixBase = ""
        ' NomDossier is the database's folder; System.Mdw in that folder is passed later to the
        ' structure check together with the database path.
        NomDossier = RenvoiDossierPourUnCheminFichierComplet(PubCheminEtNomBaseDeDonneeTRS, ChoixBase, "")
        Dim CheminEtNomBase = RenvoiCheminEtNomFichier(NomDossier, "System.Mdw")

        Dim DossierNCTRS As String
        ' DossierNCTRS is the TRS sub-folder of the database folder, where LsCodeMAP.txt is looked
        ' for.
        If Strings.Right(CheminEtNomBase, 1) = "\" Then
            DossierNCTRS = NomDossier & "TRS"
        Else
            DossierNCTRS = NomDossier & "\TRS"
        End If

        NbCodeTRSMAP = 0

        ' The registry value name is held in PubProviderAccessClef, not written literally here.
        PubProviderAccess = Registry.GetValue(PubNomClefParamTRS, PubProviderAccessClef, "")

        Dim NumChoix As Integer

        ' Index 1 to 7 maps Monday to Sunday through the suffixes LU to DI. Four values are read
        ' per day under ParamDef\HeuresEquip; for example, NumChoix 2 reads HeureDebEquipe01MA for
        ' Tuesday into PubHeureEquipDef(2).
        For NumChoix = 1 To 7
            Select Case NumChoix
                Case 1
                    SousChoix = "LU"
                Case 2
                    SousChoix = "MA"
                Case 3
                    SousChoix = "ME"
                Case 4
                    SousChoix = "JE"
                Case 5
                    SousChoix = "VE"
                Case 6
                    SousChoix = "SA"
                Case 7
                    SousChoix = "DI"
            End Select


            ChoixBase = Registry.GetValue(PubNomClefParamTRS & "\ParamDef\HeuresEquip", "HeureDebEquipe01" & SousChoix, "")
            If ChoixBase = "" Then
                ' A missing value becomes midnight; CDate of a time-only string yields that time
                ' on the DateTime minimum date.
                DateHeure = CDate("00:00")
            Else
                DateHeure = CDate(ChoixBase)
            End If
            PubHeureEquipDef(NumChoix).HeureDebEquipe01 = DateHeure


            ChoixBase = Registry.GetValue(PubNomClefParamTRS & "\ParamDef\HeuresEquip", "HeureFinEquipe01" & SousChoix, "")
            If ChoixBase = "" Then
                DateHeure = CDate("00:00")
            Else
                DateHeure = CDate(ChoixBase)
            End If
            PubHeureEquipDef(NumChoix).HeureFinEquipe01 = DateHeure


            ChoixBase = Registry.GetValue(PubNomClefParamTRS & "\ParamDef\HeuresEquip", "HeureDebEquipe02" & SousChoix, "")
            If ChoixBase = "" Then
                DateHeure = CDate("00:00")
            Else
                DateHeure = CDate(ChoixBase)
            End If
            PubHeureEquipDef(NumChoix).HeureDebEquipe02 = DateHeure

            ChoixBase = Registry.GetValue(PubNomClefParamTRS & "\ParamDef\HeuresEquip", "HeureFinEquipe02" & SousChoix, "")
            If ChoixBase = "" Then
                DateHeure = CDate("00:00")
            Else
                DateHeure = CDate(ChoixBase)
            End If
            PubHeureEquipDef(NumChoix).HeureFinEquipe02 = DateHeure

        Next

        'Lecture du fichier Liste Des codes TRS et MAP ===================================
        If My.Computer.FileSystem.DirectoryExists(DossierNCTRS) = True Then
            ' Read twice: the first pass counts the non-empty lines to size LsCodeTRSMAP, the
            ' second fills it. If the folder or file is missing, NbCodeTRSMAP stays 0.
            DossierNCTRS = DossierNCTRS & "\LsCodeMAP.txt"
            If My.Computer.FileSystem.FileExists(DossierNCTRS) = True Then
                Dim FicheierLSCodeTRS As New System.IO.StreamReader(DossierNCTRS)
                Do While FicheierLSCodeTRS.EndOfStream = False
                    ChoixBase = FicheierLSCodeTRS.ReadLine
                    If String.IsNullOrEmpty(ChoixBase) = False Then
                        NbCodeTRSMAP = NbCodeTRSMAP + 1
                    End If
                Loop
                ' Sized 0 to count minus 1; with 4 non-empty lines, the array runs from 0 to 3.
                ReDim LsCodeTRSMAP(0 To NbCodeTRSMAP - 1)
                FicheierLSCodeTRS.Close()
                'deuxiéme lecture du fichier 
                Dim FicheierLSCodeTRSMAT2 As New System.IO.StreamReader(DossierNCTRS)
                NbCodeTRSMAP = -1
                Do While FicheierLSCodeTRSMAT2.EndOfStream = False
                    ChoixBase = FicheierLSCodeTRSMAT2.ReadLine
                    If String.IsNullOrEmpty(ChoixBase) = False Then
                        NbCodeTRSMAP = NbCodeTRSMAP + 1
                        If NbCodeTRSMAP >= 1 Then
                            LsCodeTRSMAP(NbCodeTRSMAP) = ChoixBase
                        End If
                    End If
                Loop
                FicheierLSCodeTRSMAT2.Close()
            End If
        End If

        'Récupération Adresse IP de Redirection
        AdresseIPRedirectionPub = Registry.GetValue(PubNomClefParamTRS, "AdresseIPRedirection", "")

        ' Stops without enabling the timer when the database's folder cannot be found.
        If My.Computer.FileSystem.DirectoryExists(NomDossier) = False Then
            MsgBox("Impossible de trouver le chemin " & NomDossier & " - L'application de peut pas fonctionner!", vbCritical, "ERREUR")
            Exit Sub
        End If

        PubParamTpsTRSRec01 = Registry.GetValue(PubNomClefParamTRS, "ParamTpsTRSRec01", "")
        If String.IsNullOrEmpty(PubParamTpsTRSRec01) = False Then
            Dim TbParam() As String = Split(PubParamTpsTRSRec01, "|")
            ' Pipe-separated codes are kept 1-based; "A|B|C" gives a count of 3, an array of 0 to
            ' 3, and A, B and C in indices 1 to 3. The same layout is used for PubLsCodeTRSFinProd
            ' below.
            PubNbCodeTRSRec01 = UBound(TbParam) + 1
            ReDim PubLsCodeTRSRec01(PubNbCodeTRSRec01)

            For NoCode As Integer = 1 To PubNbCodeTRSRec01
                PubLsCodeTRSRec01(NoCode) = TbParam(NoCode - 1)
            Next

        End If

        If Strings.Right(DossierEchangeTabletteTRS, 1) = "\" Then
            ChoixBase = DossierEchangeTabletteTRS & "lsCodeMac.Txt"
        Else
            ChoixBase = DossierEchangeTabletteTRS & "\lsCodeMac.Txt"
        End If

        ' Each non-empty line is split on "|". Its first field is matched against LsMachine codes
        ' 1 to NbMachine, and the first match takes the second field as its name; codes with no
        ' matching machine are ignored. A non-empty line without "|" makes TbParam(1) fail and
        ' sends Load to its error path. ReadLine returns Nothing at the end of the file, which
        ' ends the loop.
        Dim LeFichier As New IO.StreamReader(ChoixBase, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Do
            NomDossier = LeFichier.ReadLine

            If String.IsNullOrEmpty(NomDossier) = False Then

                Dim TbParam() As String = Split(NomDossier, "|")

                ' Exit For stops at the first machine whose code matches, so a duplicate code
                ' further down the list never gets the name.
                For NumMachine As Integer = 1 To NbMachine
                    If LsMachine(NumMachine).CodeMachine = TbParam(0) Then
                        LsMachine(NumMachine).NomMachine = TestVide2(TbParam(1))
                        Exit For
                    End If
                Next

            End If

        Loop Until NomDossier Is Nothing
        LeFichier.Close()

        If Strings.Right(DossierEchangeTabletteTRS, 1) = "\" Then
            ChoixBase = DossierEchangeTabletteTRS & "lsCodeTRS.Txt"
        Else
            ChoixBase = DossierEchangeTabletteTRS & "\lsCodeTRS.Txt"
        End If

        ' First pass only counts non-empty lines to size LsCodeTRS; the second pass reopens the
        ' file with ISO-8859-1 to read the fields.
        Dim FichierInfo As New System.IO.StreamReader(ChoixBase)
        Dim NumCode As Integer = 0
        Do
            NomDossier = FichierInfo.ReadLine
            If String.IsNullOrEmpty(NomDossier) = False Then
                NumCode = NumCode + 1
            End If
        Loop Until NomDossier Is Nothing
        FichierInfo.Close()

        NbCodeTRS = NumCode  '(Au cas ou le fichier serait complèter à la main)
        ' Sized 0 to NbCodeTRS and filled from index 1, so index 0 stays unused and NbCodeTRS
        ' equals the last filled index.
        ReDim LsCodeTRS(0 To NbCodeTRS)

        Dim FicheierLSCodeTRS2 As New System.IO.StreamReader(ChoixBase, System.Text.Encoding.GetEncoding("iso-8859-1"))
        NumCode = 0
        Do
            NomDossier = FicheierLSCodeTRS2.ReadLine
            If String.IsNullOrEmpty(NomDossier) = False Then
                NumCode = NumCode + 1
                Dim TbParam() As String = Split(NomDossier, "|")
                ' Fields 0 to 2 are required (code, designation, colour via Val); fewer than three
                ' fields raises an error. Field 3 is not read. Fields 4 and 5 are read only when
                ' the line has at least six fields, and field 6 only when it has seven, else
                ' NoOPLie is 0.
                LsCodeTRS(NumCode).CodeTRS = TbParam(0)
                LsCodeTRS(NumCode).DesignCodeTRS = TestVide2(TbParam(1))
                LsCodeTRS(NumCode).CouleurAssocie = Val(TbParam(2))

                If UBound(TbParam) >= 5 Then
                    LsCodeTRS(NumCode).CdeTypeOFLie = TestVide2(TbParam(4))
                    LsCodeTRS(NumCode).NoOFLie = TestVideL(TbParam(5))
                End If

                If UBound(TbParam) >= 6 Then
                    LsCodeTRS(NumCode).NoOPLie = TestVideL(TbParam(6))
                Else
                    LsCodeTRS(NumCode).NoOPLie = 0
                End If

            End If
        Loop Until NomDossier Is Nothing
        FicheierLSCodeTRS2.Close()

        'Récupération des code TRS de fin de production
        PubParamCodeTRSFinProd = Registry.GetValue(PubNomClefParamTRS, "ParamCodeTRSFinProd", "")
        If String.IsNullOrEmpty(PubParamCodeTRSFinProd) = False Then
            Dim TbParam() As String = Split(PubParamCodeTRSFinProd, "|")
            PubNbCodeTRSFinProd = UBound(TbParam) + 1
            ReDim PubLsCodeTRSFinProd(PubNbCodeTRSFinProd)

            For NoCode As Integer = 1 To PubNbCodeTRSFinProd
                PubLsCodeTRSFinProd(NoCode) = TbParam(NoCode - 1)
            Next

        End If

        ' A failed structure check closes the form and quits rather than restarting.
        If VerificationStructureBaseDeDonneeTRS(PubCheminEtNomBaseDeDonneeTRS, CheminEtNomBase) = False Then
            BoiteMessageVELDANIA("Problème avec la structure de la base de données, impossible de continuer", MsgBoxStyle.Critical, "ERREUR")
            Me.Close()
            SubQuitterApplication()
            Exit Sub
        End If

        If Registry.GetValue(PubNomClefParamTRS, PubPrdreHCourSiArretCLef, "") = "1" Then
            PubPrdreHCourSiArret = True
        Else
            PubPrdreHCourSiArret = False
        End If

        ' GP/ERP link parameters are read only when they are not already marked as loaded.
        If ParLiaisonGPERP.TParLiaisonOKON = False Then
            ConnexionGPouERPLitParam()
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "ChgtCTrsLieOFRepOfPrec", "")


        If SousChoix = "1" Then
            PubChgtCTrsLieOFRepOfPrec = True
        Else
            PubChgtCTrsLieOFRepOfPrec = False
        End If

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "BloqFicChgtCTRSPasCorOP", "")

        If SousChoix = "1" Then
            PubBloqFicChgtCTRSPasCorOP = True
        Else
            PubBloqFicChgtCTRSPasCorOP = False
        End If

        ' Missing or any value other than "1" leaves the flag False.
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "MacSuiviONTbCdMac", "")
        If String.IsNullOrEmpty(SousChoix) = True Then
            PubParamLicEtVersTRS.MacSuiviONTbCdMac = False
        Else
            If SousChoix = "1" Then
                PubParamLicEtVersTRS.MacSuiviONTbCdMac = True
            Else
                PubParamLicEtVersTRS.MacSuiviONTbCdMac = False
            End If
        End If

        ' Stops the application when the tables cannot be opened, before the receiving thread or
        ' the timer start.
        If OuvreLesTableTRS() = False Then
            BoiteMessageVELDANIA("Problème dans la cloture des données à l'ouverture de l'application, impossible de continuer", MsgBoxStyle.Critical, "ERREUR")
            Application.Exit()
            Exit Sub
        End If


        ' The receiving thread starts only after the tables are open. NouvelleDonneeON set to True
        ' makes the first tick refresh the ListeDonneeATraiter grid.
        OuvreThreadDeReception()
        'Si OK 
        SortiePrgEnCourON = False
        NouvelleDonneeON = True

        ' The first status-file write falls 30 seconds after startup.
        DateHeureProchEnrStatutMac = DateAdd(DateInterval.Second, 30, Now)

        ' The WinForms timer raises Tick on the UI thread, so no tick can run before Load returns
        ' and the split hours below are set.
        Minuterie.Enabled = True


        'Lecture des paramètres de scindage des TRS
        SousChoix = Registry.GetValue(PubNomClefParamTRS, "HeureArret01", "")
        ' Val of the stored hour; 0 or a missing value leaves that split off.
        If String.IsNullOrEmpty(SousChoix) = False Then PubHeureArret01 = Val(SousChoix)

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "HeureArret02", "")
        If String.IsNullOrEmpty(SousChoix) = False Then PubHeureArret02 = Val(SousChoix)

        SousChoix = Registry.GetValue(PubNomClefParamTRS, "HeureArret03", "")
        If String.IsNullOrEmpty(SousChoix) = False Then PubHeureArret03 = Val(SousChoix)

        ' Next split moment: today at the configured hour, or tomorrow if that time has passed.
        ' With hour 6 and a start at 14:00, today 06:00 is already past, so the next split is
        ' tomorrow at 06:00.
        If PubHeureArret01 <> 0 Then
            DateHeureArret01 = DateAdd(DateInterval.Hour, PubHeureArret01, Now.Date)
            If DateHeureArret01 < Now Then
                DateHeureArret01 = DateAdd(DateInterval.Day, 1, DateHeureArret01)
            End If
        End If

        If PubHeureArret02 <> 0 Then
            DateHeureArret02 = DateAdd(DateInterval.Hour, PubHeureArret02, Now.Date)
            If DateHeureArret02 < Now Then
                DateHeureArret02 = DateAdd(DateInterval.Day, 1, DateHeureArret02)
            End If
        End If

        If PubHeureArret03 <> 0 Then
            DateHeureArret03 = DateAdd(DateInterval.Hour, PubHeureArret03, Now.Date)
            If DateHeureArret03 < Now Then
                DateHeureArret03 = DateAdd(DateInterval.Day, 1, DateHeureArret03)
            End If
        End If



        Exit Sub

GestionErreur:
        ' ObjErreurAppli refers to Err itself, not a copy; its Description is read at once below.
        Dim ObjErreurAppli As ErrObject = Err
        Dim VarErreurDep As Boolean = False

        ' All three words must appear in the message, case-insensitively, for the error to count
        ' as a missing Access provider, which stops the application instead of restarting it.
        SousChoix = ObjErreurAppli.Description

        'Si le fournisseur access n'est pas inscrit on arrète de suite sans tenter quoi que ce soit
        If InStr(1, UCase(SousChoix), UCase("fournisseur")) > 0 Then
            If InStr(1, UCase(SousChoix), UCase("inscrit")) > 0 Then
                If InStr(1, UCase(SousChoix), UCase("ordinateur")) > 0 Then
                    VarErreurDep = True
                End If
            End If
        End If

        If VarErreurDep = True Then
            Dim ChoixMessage As String = "On a l'erreur suivante : " & SousChoix & vbCrLf & "Il faut installer un runtime Microsoft access!" & vbCrLf & vbCrLf & "IMPOSSIBLE DE LANCER L'APPLICATION"
            ' The bitness is shown because the installed Access provider has to match the bitness
            ' of this process.
            If Environment.Is64BitProcess = True Then
                ChoixMessage = ChoixMessage & vbCrLf & "Rappel cette application est en 64 bits"
            Else
                ChoixMessage = ChoixMessage & vbCrLf & "Rappel cette application est en 32 bits"
            End If
            MessageBox.Show(Me, ChoixMessage, "ERREUR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        Else
            ' Every other startup error is logged and the application restarts, which runs Load
            ' from the beginning again.
            EnregistreLesLogPrg("ERREUR", Me.Name & "Formulaire_SuiviTRS_Load - Erreur suivante : " & ObjErreurAppli.Description & " - Redémarrage de l'application")
            Application.Restart()
        End If
    End Sub


    Private Sub Formulaire_SuiviTRS_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        ' Minimizing by any means sends the form to the tray, as the Reduce button does.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
            IconeNotification.Visible = True
        End If

        Exit Sub
GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".Form_MenuPrincipal_Resize")
    End Sub

    Private Sub Formulaire_SuiviTRS_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If
        ' The form is hidden as soon as it is first shown, so the application starts in the tray.
        Me.WindowState = FormWindowState.Minimized
        Me.Hide()
        IconeNotification.Visible = True

        Exit Sub
GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".Form_MenuPrincipal_Shown")
    End Sub

    Private Sub Minuterie_Tick(sender As Object, e As EventArgs) Handles Minuterie.Tick
        ' Static counter across ticks. TraiteFichierEchangeGPAOTRS(False) runs on every tenth
        ' tick, and the counter goes back to 0 then, so the Byte cannot overflow.
        Static NbPassageGestionFicEchange As Byte
        Dim MsgToTreat As MessageUDP
        Dim FinReglageON As Boolean
        Dim NoMachine As Short
        Dim NbDePassage As Short
        Dim MsgTbInfoUDP() As String
        Dim ValCptM As Integer
        Dim TbInfoTmp() As String
        Dim NbSecondeSpecif As Long
        ' Static flag: the version label is rewritten once, on the first tick where PubVAppRet is
        ' non-empty. The value "VersionAbsente" leaves the label as set by Load but still sets the
        ' flag. Any difference between the two strings is reported as a newer version.
        Static VerifVerONDej As Boolean
        Dim ChainePassaVer As String
        Dim NomSuivi As String

        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        ' Stops the timer for good, opens the settings window modally, then exits the application.
        If ProblemeCheminON = True Then
            Minuterie.Enabled = False

            Form_ParametreApplication.ShowDialog()

            Application.Exit()
            Exit Sub
        End If

        ' Returns with the timer still enabled, so every later tick checks the flag again.
        If ExecuterMinuteriePrinON = False Then Exit Sub

        If VerifVerONDej = False Then

            If String.IsNullOrEmpty(PubVAppRet) = False Then
                If PubVAppRet <> "VersionAbsente" Then
                    If PubVAppRet <> "VersionAbsente" Then
                        ChainePassaVer = "Votre version : " & PubParamLicEtVersTRS.NoVersionTRS
                        If PubParamLicEtVersTRS.NoVersionTRS <> PubVAppRet Then
                            ChainePassaVer = ChainePassaVer & vbCrLf & "Version actuelle : " & PubVAppRet
                            ChainePassaVer = ChainePassaVer & vbCrLf & "Vous pouvez télécharger la mise à jour sur le site mises-a-jour.example"
                        Else
                            ChainePassaVer = ChainePassaVer & vbCrLf & "Vous avez la dernière version"
                        End If
                    End If
                    LabVersion.Text = ChainePassaVer
                End If
                VerifVerONDej = True
            End If

        End If


        Dim EcritFic As Boolean

        ' NomSuivi names the step in progress; the error handler at the end of this method logs
        ' it, so keep it updated when adding steps.
        NomSuivi = "GestionVerDemo"

        ' Disabled for the rest of the tick. A MsgBox inside the tick pumps messages, and a long
        ' tick would otherwise let Tick start again before this one ends. It is re-enabled near
        ' the end; an error restarts the application instead.
        Minuterie.Enabled = False


        NomSuivi = "MinuterieCoupe"

        ' Status files are written when the due time is unset (the default DateTime, earlier than
        ' 2000) or has passed. Each write schedules the next one 30 seconds later.
        If String.IsNullOrEmpty(DossierEchangeTabletteTRS) = False Then
            'On vérifie que l'on doit faire une mise à jours
            If DateHeureProchEnrStatutMac < CDate("01/01/2000") Then
                EcritFic = True
            ElseIf Now > DateHeureProchEnrStatutMac Then
                EcritFic = True
            End If

            If EcritFic = True Then
                NomSuivi = "MAJDossierTabTRSON"

                DateHeureProchEnrStatutMac = DateAdd(DateInterval.Second, 30, Now)

                Dim NomDossierTmp As String
                If Strings.Right(DossierEchangeTabletteTRS, 1) = "\" Then
                    NomDossierTmp = DossierEchangeTabletteTRS & "Machines\"
                Else
                    NomDossierTmp = DossierEchangeTabletteTRS & "\Machines\"
                End If

                If My.Computer.FileSystem.DirectoryExists(NomDossierTmp) = False Then
                    My.Computer.FileSystem.CreateDirectory(NomDossierTmp)
                End If

                ' Called after the Machines sub-folder is made sure to exist.
                ConnexionGPOuERPCreatFic(True)
                VerifieNoLicenceGestionTRSEcritFic()
            End If
        End If

        NomSuivi = "ObservateurFichierEchangeGPAO.EnableRaisingEvents"
        ' The watcher raises no events while it is off, and it is switched back on near the end of
        ' the tick only if the folder still exists.
        If String.IsNullOrEmpty(DossierEchangeInfoGPAFC) = False Then ObservateurFichierEchangeGPAO.EnableRaisingEvents = False

        If String.IsNullOrEmpty(PubCheminEtNomBaseDeDonneeTRS) = False Then
            NomSuivi = "Gestion queue"

            ' Refreshes the grid only when NouvelleDonneeON is set, and clears the flag first. The
            ' copy holds the same items in the same order; dequeuing from it leaves PileMessageUDP
            ' untouched.
            If NouvelleDonneeON = True Then
                NouvelleDonneeON = False

                ListeDonneeATraiter.Rows.Clear()
                If PileMessageUDP.Count > 0 Then

                    Dim PileTempo As Queue(Of MessageUDP) = New Queue(Of MessageUDP)(PileMessageUDP)

                    ' At most 30 rows are shown, oldest first; with 45 queued messages, the first
                    ' 30 are listed.
                    If PileTempo.Count > 30 Then
                        For NumMsg As Int16 = 1 To 30
                            MsgToTreat = PileTempo.Dequeue
                            ListeDonneeATraiter.Rows.Add(MsgToTreat.Message, MsgToTreat.DateHeureMessage)
                        Next
                    Else
                        For NumMsg As Int16 = 1 To PileTempo.Count
                            MsgToTreat = PileTempo.Dequeue
                            ListeDonneeATraiter.Rows.Add(MsgToTreat.Message, MsgToTreat.DateHeureMessage)
                        Next

                    End If
                    PileTempo = Nothing
                End If
            End If

            'Si changement de jours
            NomSuivi = "DateDernierScinde"
            ' Day change. A successful "ScindeJournee" record for machine 0 moves
            ' DateDernierScinde to now. A failure stops TRS handling, waits 5 seconds and sets the
            ' restart flag, which triggers a restart at the end of this tick.
            If DateDernierScinde.Day <> Now.Day Then
                If EnregistreMessageUDPDansBDD(0, "ScindeJournee", False, 0, Date.MinValue, Date.MinValue) = True Then
                    DateDernierScinde = Now
                Else
                    'Mode Pause et redémarrage de l'application
                    ArretGestionTRS()
                    'Attente pour être sur de la fermeture
                    PauseEnSeconde(5)
                    PubRedemAppliTRSON = True
                End If
            End If

            ' Within about two minutes of the next day split, a status write that would fall
            ' before it is pushed 4 minutes later. For example, a write due at 23:59:10 moves to
            ' 00:03:10, which is past the split, so it is pushed only once.
            Dim DateDernierScindeTmp As DateTime = DateAdd(DateInterval.Day, 1, DateDernierScinde)
            'Si proche scindage TRS, on décale les relevé
            If CInt(DateDiff(DateInterval.Minute, Now, DateDernierScindeTmp)) < 2 Then
                If DateHeureProchEnrStatutMac < DateDernierScindeTmp Then
                    DateHeureProchEnrStatutMac = DateAdd(DateInterval.Minute, 4, DateHeureProchEnrStatutMac)
                End If
            End If

            'Scindatge TRS horaire
            NomSuivi = "PubHeureArretXX"

            'On scinde à l'heure de l'arrét Normal
            If PubHeureArret01 <> 0 Then
                ' The split is recorded with the configured hour. The next moment is recomputed as
                ' today at that hour, moved to tomorrow when already past; with hour 14 at
                ' 14:00:05, the next split is tomorrow at 14:00. Rescheduling happens whether or
                ' not the record was written.
                If Now > DateHeureArret01 Then
                    EnregistreMessageUDPDansBDD(0, "ScindeJournee", False, PubHeureArret01, Date.MinValue, Date.MinValue)
                    DateHeureArret01 = DateAdd(DateInterval.Hour, PubHeureArret01, Now.Date)

                    If DateHeureArret01 < Now Then
                        DateHeureArret01 = DateAdd(DateInterval.Day, 1, DateHeureArret01)
                    End If

                End If
            End If

            If PubHeureArret02 <> 0 Then
                If Now > DateHeureArret02 Then
                    EnregistreMessageUDPDansBDD(0, "ScindeJournee", False, PubHeureArret02, Date.MinValue, Date.MinValue)
                    DateHeureArret02 = DateAdd(DateInterval.Hour, PubHeureArret02, Now.Date)

                    If DateHeureArret02 < Now Then
                        DateHeureArret02 = DateAdd(DateInterval.Day, 1, DateHeureArret02)
                    End If

                End If
            End If

            If PubHeureArret03 <> 0 Then
                If Now > DateHeureArret03 Then
                    EnregistreMessageUDPDansBDD(0, "ScindeJournee", False, PubHeureArret03, Date.MinValue, Date.MinValue)
                    DateHeureArret03 = DateAdd(DateInterval.Hour, PubHeureArret03, Now.Date)

                    If DateHeureArret03 < Now Then
                        DateHeureArret03 = DateAdd(DateInterval.Day, 1, DateHeureArret03)
                    End If

                End If
            End If


            'Traitement des message ===============================================

            NomSuivi = "If PileMessageSync.IsSynchronized = False Then"

            ' The count is taken once, so items added to the queue after this line wait for the
            ' next tick.
            NbDePassage = PileMessageUDP.Count

            For NumCpt As Int16 = 1 To NbDePassage
                'Récupération du message et de ses informations:
                MsgToTreat = PileMessageUDP.Dequeue

                'on traite que si le message est la sortie de la pile
                If String.IsNullOrEmpty(TestVide2(MsgToTreat.Message)) = False Then
                    If MsgToTreat.TraiteON = False Then
                        ' Expected layout: code#type|counter|port|relay, with an optional third
                        ' "#" field. For example, "M01#CptPceConf|120|5000|2" gives machine M01,
                        ' type CptPceConf, counter 120, port 5000 and relay 2.
                        MsgTbInfoUDP = Split(MsgToTreat.Message, "|")
                        NomSuivi = "Message " & MsgToTreat.Message

                        'Détermination du type de message

                        TbInfoTmp = Split(MsgTbInfoUDP(0), "#")
                        ' Fewer than three pipe fields, or no "#" in the first one, is logged as
                        ' an unexpected message and skipped.
                        If UBound(MsgTbInfoUDP) < 2 OrElse UBound(TbInfoTmp) < 1 Then
                            EnregistreLesLogPrg("MsgPasPrevu", "Le type de message UDP : " & MsgToTreat.Message & " n'est pas prévu!")
                            MsgToTreat.TraiteON = True
                            Continue For
                        End If
                        ' Machine index used for every LsMachine access below.
                        NoMachine = VerifieLsMachine(TbInfoTmp(0), 3, 0, "", 0, 0, 0, 0)


                        'Si on a pas d'info sur en cour sur le relais, suppression des info sur le relais
                        LsMachine(NoMachine).NoRelaisBlocage = 0
                        ' Relay data is cleared on every message and set again only when both the
                        ' port and the relay number are positive, with the sender's address taken
                        ' from the message. A message ending in "|0" therefore clears it.
                        LsMachine(NoMachine).AdresseIP = ""
                        LsMachine(NoMachine).NoPortUdp = 0
                        If String.IsNullOrEmpty(MsgTbInfoUDP(2)) = False Then
                            If Val(MsgTbInfoUDP(2)) > 0 Then
                                If UBound(MsgTbInfoUDP) >= 3 AndAlso String.IsNullOrEmpty(MsgTbInfoUDP(3)) = False Then
                                    If Val(MsgTbInfoUDP(3)) > 0 Then
                                        LsMachine(NoMachine).NoRelaisBlocage = Val(MsgTbInfoUDP(3))
                                        LsMachine(NoMachine).NoPortUdp = Val(MsgTbInfoUDP(2))
                                        LsMachine(NoMachine).AdresseIP = MsgToTreat.AdresseIP
                                    End If
                                End If
                            End If

                        End If

                        ' A counter field that Val cannot read counts as 0, which is lower than
                        ' any stored positive counter and so goes through the reset path below.
                        ValCptM = Val(MsgTbInfoUDP(1))

                        ' Marked for saving for every accepted message, including unknown types.
                        LsMachine(NoMachine).CompteurAEnrON = True

                        Select Case UCase(TbInfoTmp(1))
                            Case UCase("CptPceConf"), UCase("BT01")

                                ' A counter lower than the stored one means the box restarted
                                ' counting. If the machine has had information since startup
                                ' (dates after the 2010 marker) and is in the working code, a
                                ' "FinProdDem" record closes the production with the old counts
                                ' first. The start counters are then zeroed; for example, stored
                                ' 500 and received 3 end with CptConfFin at 3.
                                If LsMachine(NoMachine).CptConfFin > ValCptM Then

                                    'Sauf au début de l'application
                                    If LsMachine(NoMachine).DateHeureDerniereInfo > CDate("01/01/2010") Then
                                        If LsMachine(NoMachine).CodeTRSEnCour = (CodeTRSTravail) Then
                                            'Dans le cas d'un redémarrage de carte
                                            EnregistreLesLogPrg("RedemCarte", "Message " & MsgToTreat.Message & " - CompteurEnCour =" & Str(ValCptM) & " - Compteur précédent, LsMachine(NoMachine).CptConfFin =" & Str(LsMachine(NoMachine).CptConfFin))
                                            If EnregistreMessageUDPDansBDD(NoMachine, "FinProdDem", False, 0, Date.MinValue, Date.MinValue) = False Then
                                                MsgBox("Problème dans l'enregistrement de la production!", vbCritical, "ERREUR")
                                            End If
                                        End If
                                    End If

                                    LsMachine(NoMachine).CptMacDeb = 0
                                    LsMachine(NoMachine).CptConfDeb = 0
                                    LsMachine(NoMachine).CptNCDeb = 0
                                    LsMachine(NoMachine).CptNCFin = 0 'en conf et début de semaine for, il se peut qu'il n'y ai pas pièce non conforme
                                    If LsMachine(NoMachine).ReglageEnCour = True Then
                                        LsMachine(NoMachine).NbPieceReglageDeSuite = 0
                                        LsMachine(NoMachine).DateHeureDebPieceReglage = CDate("01/01/2010")
                                    End If
                                End If
                                LsMachine(NoMachine).CptConfFin = ValCptM
                                ' During a setting, pieces add up as the difference from the
                                ' previous counter: previous 10 and now 14 add 4. When the counter
                                ' has dropped below the previous value, the previous value is
                                ' brought down to it first, so the step adds 0 rather than a
                                ' negative number.
                                If LsMachine(NoMachine).ReglageEnCour = True Then
                                    If LsMachine(NoMachine).CptConfFin < LsMachine(NoMachine).CptConfFinPrec Then
                                        '06/06/2024 - Demarrage d'un réglage apres un POOF Boitier on raffraichi la valeur comptuer
                                        LsMachine(NoMachine).CptConfFinPrec = LsMachine(NoMachine).CptConfFin
                                    End If
                                    'On fait le cumul de toutes les pièces du même réglage
                                    LsMachine(NoMachine).NbPieceReglageDeSuite = LsMachine(NoMachine).NbPieceReglageDeSuite + (LsMachine(NoMachine).CptConfFin - LsMachine(NoMachine).CptConfFinPrec)
                                    LsMachine(NoMachine).CptConfFinPrec = LsMachine(NoMachine).CptConfFin

                                    ' The 2010 date is the "not started" marker; the first counted
                                    ' setting piece takes the message's own time.
                                    If LsMachine(NoMachine).DateHeureDebPieceReglage = CDate("01/01/2010") Then
                                        'récupération Heure Du Message UPD
                                        LsMachine(NoMachine).DateHeureDebPieceReglage = MsgToTreat.DateHeureMessage
                                    End If
                                End If
                            Case UCase("CptPceNonConf")

                                ' Same reset as for conforming pieces, except that the conforming
                                ' end counter is zeroed here and the non-conforming one takes the
                                ' new value.
                                If LsMachine(NoMachine).CptNCFin > ValCptM Then

                                    'Sauf au démarrage de l'application
                                    If LsMachine(NoMachine).DateHeureDerniereInfo > CDate("01/01/2010") Then
                                        If LsMachine(NoMachine).CodeTRSEnCour = (CodeTRSTravail) Then
                                            'Dans le cas de redémarrage de carte
                                            EnregistreLesLogPrg("RedemCarte", "Message " & MsgToTreat.Message & " - CompteurEnCour =" & Str(ValCptM) & " - Compteur précédent, LsMachine(NoMachine).CptNCFin =" & Str(LsMachine(NoMachine).CptNCFin))
                                            If EnregistreMessageUDPDansBDD(NoMachine, "FinProdDem", False, 0, Date.MinValue, Date.MinValue) = False Then
                                                MsgBox("Problème dans l'enregistrement de la production!", vbCritical, "ERREUR")
                                            End If
                                        End If
                                    End If

                                    LsMachine(NoMachine).CptMacDeb = 0
                                    LsMachine(NoMachine).CptConfDeb = 0
                                    LsMachine(NoMachine).CptConfFin = 0 'en conf et début de semaine for, il se peut qu'il n'y ai pas pièce non conforme
                                    LsMachine(NoMachine).CptNCDeb = 0
                                    If LsMachine(NoMachine).ReglageEnCour = True Then
                                        LsMachine(NoMachine).NbPieceReglageDeSuite = 0
                                        LsMachine(NoMachine).DateHeureDebPieceReglage = CDate("01/01/2010")
                                    End If
                                End If
                                LsMachine(NoMachine).CptNCFin = ValCptM
                            Case UCase("PosRel")
                                ' Only a third "#" field equal to 10 is handled. It puts the
                                ' last-information date back to the 2010 marker, which makes the
                                ' machine loop below skip saving for that machine; any other value
                                ' is logged.
                                If UBound(TbInfoTmp) >= 2 AndAlso Val(TbInfoTmp(2)) = 10 Then
                                    'Message RAS
                                    LsMachine(NoMachine).DateHeureDerniereInfo = CDate("01/01/2010")
                                Else
                                    EnregistreLesLogPrg("RelaisPasPrevu", "Le relais du message UDP : " & MsgToTreat.Message & " n'est pas prévu!")
                                End If

                            Case Else
                                EnregistreLesLogPrg("MsgPasPrevu", "Le type de message UDP : " & MsgToTreat.Message & " n'est pas prévu!")
                        End Select

                        ' Total machine counter is the sum of the two end counters; for example,
                        ' 120 conforming and 5 non-conforming give 125.
                        LsMachine(NoMachine).CptMacFin = LsMachine(NoMachine).CptConfFin + LsMachine(NoMachine).CptNCFin

                        'Fin du traitement d'une ligne
                        MsgToTreat.TraiteON = True
                    End If
                End If

            Next

            'Parcours des machines
            NomSuivi = "BoucleMachine"

            ' Machines are 1-based. Saving and end-of-production checks apply only to machines
            ' whose last information is later than the 2010 marker.
            For NoMachine = 1 To NbMachine

                FinReglageON = False

                If LsMachine(NoMachine).DateHeureDerniereInfo > CDate("01/01/2010") Then
                    If LsMachine(NoMachine).CompteurAEnrON = True Then

                        If LsMachine(NoMachine).ReglageEnCour = True Then
                            ' The end-of-setting threshold is the machine's specific piece count
                            ' when positive, else its default. With a specific count of 0, a
                            ' default of 5 and 5 cumulative pieces, "FinReglage" is recorded and
                            ' the save flag is cleared, so no "EnrProd" follows in the same tick.
                            If LsMachine(NoMachine).NbPieceDemarrageSpecif > 0 Then
                                If LsMachine(NoMachine).NbPieceReglageDeSuite >= LsMachine(NoMachine).NbPieceDemarrageSpecif Then
                                    FinReglageON = True
                                End If
                            Else
                                If LsMachine(NoMachine).NbPieceReglageDeSuite >= LsMachine(NoMachine).NbPieceDemarrage Then
                                    FinReglageON = True
                                End If
                            End If
                            If FinReglageON = True Then
                                NomSuivi = "EnregistreMessageUDPDansBDD(NoMachine, 'FinReglage') - Machine n° " & Format(NoMachine, "0")
                                If EnregistreMessageUDPDansBDD(NoMachine, "FinReglage", False, 0, Date.MinValue, Date.MinValue) = False Then
                                    MsgBox("Problème dans l'enregistrement de la production!", vbCritical, "ERREUR")
                                End If
                                LsMachine(NoMachine).CompteurAEnrON = False
                            End If
                        End If

                        If LsMachine(NoMachine).CompteurAEnrON = True Then
                            ' Production is saved at most once every 10 seconds per machine. A
                            ' successful save closes any open non-planned stop file and arms the
                            ' end-of-production check.
                            If DateDiff(DateInterval.Second, LsMachine(NoMachine).DateHeureDernierEnr, Now) > 10 Then
                                NomSuivi = "EnregistreMessageUDPDansBDD(NoMachine, 'EnrProd') - Machine n° " & Format(NoMachine, "0")
                                If EnregistreMessageUDPDansBDD(NoMachine, "EnrProd", False, 0, Date.MinValue, Date.MinValue) = False Then
                                    MsgBox("Problème dans l'enregistrement de la production!", vbCritical, "ERREUR")
                                Else 'Si l'enregistrement c'est bien passé la production à bien ce fait !!!! ;-), donc le défaut n'existe plus !!!!!
                                    GestionFicArretNR(NoMachine, "FinARRETNR")
                                End If

                                LsMachine(NoMachine).CompteurAEnrON = False
                                LsMachine(NoMachine).DateHeureDernierEnr = Now
                                LsMachine(NoMachine).FinProdAEnrON = True

                            End If
                        End If
                    End If

                    NomSuivi = "If LsMachine(NoMachine).FinProdAEnrON = True Then"
                    If LsMachine(NoMachine).FinProdAEnrON = True Then

                        ' The silence limit is the machine's specific seconds when non-zero, else
                        ' its default. With a default of 60 and no information for 75 seconds, the
                        ' limit is passed.
                        Dim NbSecondeDernierInfo = DateDiff(DateInterval.Second, LsMachine(NoMachine).DateHeureDerniereInfo, Now)
                        If LsMachine(NoMachine).NbSecondeMachineSpecif = 0 Then
                            NbSecondeSpecif = LsMachine(NoMachine).NbSecondeMachineDef
                        Else
                            NbSecondeSpecif = LsMachine(NoMachine).NbSecondeMachineSpecif
                        End If


                        If NbSecondeDernierInfo > NbSecondeSpecif Then

                            ' A silent machine in setting only loses its cumulative piece count.
                            ' Otherwise "FinProd" is recorded and a non-planned stop file is
                            ' opened when the limit is positive, or closed when it is 0.
                            If LsMachine(NoMachine).ReglageEnCour = True Then
                                LsMachine(NoMachine).NbPieceReglageDeSuite = 0
                                LsMachine(NoMachine).DateHeureDebPieceReglage = CDate("01/01/2010")
                            Else
                                NomSuivi = "EnregistreMessageUDPDansBDD(NoMachine, 'FinProd') - Machine n° " & Format(NoMachine, "0")
                                If EnregistreMessageUDPDansBDD(NoMachine, "FinProd", False, 0, Date.MinValue, Date.MinValue) = False Then
                                    MsgBox("Problème dans l'enregistrement de la production!", vbCritical, "ERREUR")
                                Else
                                    If NbSecondeSpecif > 0 Then
                                        GestionFicArretNR(NoMachine, "DebutARRETNR")
                                    Else
                                        GestionFicArretNR(NoMachine, "FinARRETNR")
                                    End If

                                End If
                            End If

                            ' Cleared whether or not the record was written, so each run of
                            ' production ends at most once until the next save arms it again.
                            LsMachine(NoMachine).FinProdAEnrON = False
                        End If
                    End If
                End If

                NomSuivi = "Select Case LsMachine(NoMachine).CodeTRSEnCour - Machine n° " & Format(NoMachine, "0") & " sur " & Format(NbMachine, "0") & LsMachine(NoMachine).CodeMachine & " - OF " & Format(LsMachine(NoMachine).OfOPActu.NoOF, "0")

                ' Only machines in one of the three stop or setting codes get today's shift hours
                ' checked.
                Select Case LsMachine(NoMachine).CodeTRSEnCour
                    Case CodeTRSArretNormal, CodeTRSArret, CodeTRSReglage
                        ' Cases use the weekday constants, so the match does not depend on which
                        ' day Weekday counts as first.
                        Select Case Weekday(Now)
                            Case vbMonday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01LU, LsMachine(NoMachine).HeureFinEquipe01LU, LsMachine(NoMachine).HeureDebEquipe02LU, LsMachine(NoMachine).HeureFinEquipe02LU)
                            Case vbTuesday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01MA, LsMachine(NoMachine).HeureFinEquipe01MA, LsMachine(NoMachine).HeureDebEquipe02MA, LsMachine(NoMachine).HeureFinEquipe02MA)
                            Case vbWednesday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01ME, LsMachine(NoMachine).HeureFinEquipe01ME, LsMachine(NoMachine).HeureDebEquipe02ME, LsMachine(NoMachine).HeureFinEquipe02ME)
                            Case vbThursday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01JE, LsMachine(NoMachine).HeureFinEquipe01JE, LsMachine(NoMachine).HeureDebEquipe02JE, LsMachine(NoMachine).HeureFinEquipe02JE)
                            Case vbFriday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01VE, LsMachine(NoMachine).HeureFinEquipe01VE, LsMachine(NoMachine).HeureDebEquipe02VE, LsMachine(NoMachine).HeureFinEquipe02VE)
                            Case vbSaturday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01SA, LsMachine(NoMachine).HeureFinEquipe01SA, LsMachine(NoMachine).HeureDebEquipe02SA, LsMachine(NoMachine).HeureFinEquipe02SA)
                            Case vbSunday
                                VerifieHeureARRETEtARRETNR(NoMachine, LsMachine(NoMachine).CodeTRSEnCour, LsMachine(NoMachine).HeureDebEquipe01DI, LsMachine(NoMachine).HeureFinEquipe01DI, LsMachine(NoMachine).HeureDebEquipe02DI, LsMachine(NoMachine).HeureFinEquipe02DI)
                        End Select

                End Select


            Next


        End If
        NomSuivi = "Fin If CheminEtNomBaseDeDonneeTRS<> "
        NbPassageGestionFicEchange = NbPassageGestionFicEchange + 1

        ' Exchange files are processed on every tenth tick, while the timer and the watcher are
        ' still off.
        If NbPassageGestionFicEchange >= 10 Then
            NbPassageGestionFicEchange = 0
            TraiteFichierEchangeGPAOTRS(False)
        End If


        ' Turned back on before the resend and compaction steps, so a MsgBox or a long step there
        ' can let the next Tick start.
        Minuterie.Enabled = True


        If String.IsNullOrEmpty(DossierEchangeInfoGPAFC) = False Then
            'On vérifie que le dossier d'échange existe bien
            If My.Computer.FileSystem.DirectoryExists(DossierEchangeInfoGPAFC) = True Then
                ObservateurFichierEchangeGPAO.EnableRaisingEvents = True 'On réactive le scrutage du dossier contenant les infos en provenance de GPAO
            End If
        End If

        'Verification de la queue d'envoi
        If NbMessageUDPEnvoi > 0 Then
            ' Each send is logged, and each occupied slot in 1 to NbMessageUDPEnvoi is sent again
            ' on every tick. A slot is freed once its send count exceeds NbEssaiEnvoiMax; with a
            ' maximum of 3, the message is sent 4 times.
            For NumNEnvoi As Integer = 1 To NbMessageUDPEnvoi
                If LsMessageUDPEnvoi(NumNEnvoi).LigneDispoON = False Then
                    EnregistreLesLogSuiviJour(LsMessageUDPEnvoi(NumNEnvoi).CodeMachine, "EnvUDP", LsMessageUDPEnvoi(NumNEnvoi).CodeMachine & "-" & LsMessageUDPEnvoi(NumNEnvoi).AdresseIP & ":" & LsMessageUDPEnvoi(NumNEnvoi).Message)
                    EnvoiMessageUDP(LsMessageUDPEnvoi(NumNEnvoi).AdresseIP, LsMessageUDPEnvoi(NumNEnvoi).NoPortUdp, LsMessageUDPEnvoi(NumNEnvoi).Message)
                    LsMessageUDPEnvoi(NumNEnvoi).NbEssaiEnvoi += 1
                    If LsMessageUDPEnvoi(NumNEnvoi).NbEssaiEnvoi > LsMessageUDPEnvoi(NumNEnvoi).NbEssaiEnvoiMax Then
                        LsMessageUDPEnvoi(NumNEnvoi).LigneDispoON = True
                    End If
                End If
            Next
        End If
        'Pour gérer le compactage de la base de donnée
        If String.IsNullOrEmpty(LigneCommandeCompactage) = False Then
            ' Compaction is due from the configured hour, at most once per day, on days whose flag
            ' is on. With hour 2, the last compaction yesterday and the Tuesday flag on, a Tuesday
            ' tick at 02:00 or later triggers it.
            If Hour(Now) >= HeureCompactageBase Then
                If DateHeureDernierCompactage < Now.Date Then
                    Dim CompactageON As Boolean = False

                    If Weekday(Now) = vbSunday And CompactageDimancheON = True Then CompactageON = True
                    If Weekday(Now) = vbMonday And CompactageLundiON = True Then CompactageON = True
                    If Weekday(Now) = vbTuesday And CompactageMardiON = True Then CompactageON = True
                    If Weekday(Now) = vbWednesday And CompactageMercrediON = True Then CompactageON = True
                    If Weekday(Now) = vbThursday And CompactageJeudiON = True Then CompactageON = True
                    If Weekday(Now) = vbFriday And CompactageVendrediON = True Then CompactageON = True
                    If Weekday(Now) = vbSaturday And CompactageSamediON = True Then CompactageON = True

                    ' Only the request flag is written here. Load runs the command at the next
                    ' start, then stores the new date, which keeps this test false for the rest of
                    ' the day.
                    If CompactageON = True Then
                        'Mode Pause et redémarrage de l'application
                        ArretGestionTRS()
                        'Attente pour être sur de la fermeture
                        PauseEnSeconde(5)
                        'Enregistrement 
                        Registry.SetValue(PubNomClefParamTRS, "CompactageDemandeON", "1")
                        'Redémarrage de l'application
                        PubRedemAppliTRSON = True
                    End If

                End If
            End If
        End If

        ' A restart requested by the day split or by compaction happens here, at the end of the
        ' tick.
        If PubRedemAppliTRSON = True Then
            Application.Restart()
        End If

        Exit Sub

GestionErreur:

        ' The log names the step held in NomSuivi when there is one. The timer stays off and the
        ' application restarts.
        If String.IsNullOrEmpty(NomSuivi) = True Then
            EnregistreLesLogPrg("ERREUR", Me.Name & "Minuterie_Tick - Erreur suivante : " & Err.Description & " - Redémarrage de l'application")
        Else
            EnregistreLesLogPrg("ERREUR", Me.Name & "Minuterie_Tick - Erreur suivante : " & Err.Description & " avec l'élément suivant " & NomSuivi & " - Redémarrage de l'application")
        End If

        Application.Restart()

    End Sub

    ''' <summary>
    ''' Points the watcher at the exchange folder for .TXT files only, without sub-folders, and
    ''' starts it, returning True at once. Each failure is retried after a one-second pause, and the
    ''' function returns False on the fifth failure, which makes Load restart the application.
    ''' </summary>
    Public Function OuvrirObservateurFichierEchangeGPAO() As Boolean
        Dim VarNbErr As Integer
        Dim VarMsgErr As String

        ' The trap is re-armed on each pass, so every attempt in the loop is covered by it.
        Do
            If PubComInterceptionErrON = True Then
                On Error GoTo GestionErreur
            End If

            ' The watcher does not take "\" as a separator off Windows (the file API here does).
            ObservateurFichierEchangeGPAO.Path = DossierEchangeInfoGPAFC.Replace("\", IO.Path.DirectorySeparatorChar)
            ObservateurFichierEchangeGPAO.IncludeSubdirectories = False  'On ne regarde que le dossier source et ps les sous dossiers
            ObservateurFichierEchangeGPAO.Filter = "*.TXT"
            ' With LastAccess and Attributes in the filter, reading a file or changing only its
            ' attributes also raises change events.
            ObservateurFichierEchangeGPAO.NotifyFilter = NotifyFilters.FileName Or NotifyFilters.DirectoryName Or NotifyFilters.Attributes Or NotifyFilters.Size Or NotifyFilters.LastWrite Or NotifyFilters.LastAccess Or NotifyFilters.CreationTime
            ObservateurFichierEchangeGPAO.SynchronizingObject = Me 'Pour résoudre le problème de cross-thread operation not valid
            ObservateurFichierEchangeGPAO.EnableRaisingEvents = True
            Return True

GestionErreur:
            VarMsgErr = Err.Description
            ' Clears the error, so that the next failure is caught here again.
            On Error GoTo -1
            VarNbErr = VarNbErr + 1
            PauseEnSeconde(1)

            ' The fifth failure leaves the loop without its own log line; the first four are
            ' logged each time before retrying.
            If VarNbErr >= 5 Then
                Exit Do
            End If
            EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module " & Me.Name & ".OuvrirObservateurFichierEchangeGPAO : " & VarMsgErr)
        Loop

        EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module " & Me.Name & ".OuvrirObservateurFichierEchangeGPAO : " & VarMsgErr & " - Plus de 10 erreurs - Redémarrage de l'application")

        Return False
    End Function

    Private Sub SubQuitterApplication()
        If PubComInterceptionErrON = True Then
            On Error GoTo GestionErreur
        End If

        ' The exit flag is set before ArretGestionTRS runs, and Application.Exit comes last.
        SortiePrgEnCourON = True
        ArretGestionTRS()
        Application.Exit()
        Exit Sub
GestionErreur:
        MsgBox(Err.Description, vbCritical, Me.Name & ".BoutonQuitterApplication_Click")
    End Sub

    Private Sub QUITTERToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElementMenuQUITTER.Click
        SubQuitterApplication()
    End Sub


    Private Sub BtnAllume_Click(sender As Object, e As EventArgs) Handles BtnAllume.Click

        ' Asked only while empty; a cancelled InputBox returns "", so the question comes back on
        ' the next click. The same address serves both test buttons.
        If AdIpBoitTest = "" Then
            AdIpBoitTest = InputBox("Merci d'entrer l'adresse IP du boitier", "")
        End If

        ' Sends the text "1" to UDP port 8801 of the entered address; the Eteint button below
        ' sends "6" to the same port.
        EnvoiMessageUDP(AdIpBoitTest, 8801, "1")

    End Sub

    Private Sub BtnEteint_Click(sender As Object, e As EventArgs) Handles BtnEteint.Click

        If AdIpBoitTest = "" Then
            AdIpBoitTest = InputBox("Merci d'entrer l'adresse IP du boitier", "")
        End If

        EnvoiMessageUDP(AdIpBoitTest, 8801, "6")

    End Sub

    Private Sub BtnTestUnTruc_Click(sender As Object, e As EventArgs) Handles BtnTestUnTruc.Click

        Console.WriteLine("Debug Console")

        ' Fixed test arguments, run only from the test button, which is visible only when
        ' interception is off.
        AsENbLc("PortPat22", "123456-789-455787987", 2, 2)


    End Sub


End Class
