' Lets the user view and edit the application's settings, which live both in the registry key
' PubNomClefParamTRS and in public variables shared with the rest of the program. On load, the
' form copies those variables into its controls. Saving writes each control back to a registry
' value and to its variable, so the running code sees the change at once. The path fields are
' filled from file or folder dialogs, opened by a button or a double-click, and are only kept when
' the user saves. A separate button stores a compaction request and restarts the application.
Imports Microsoft.Win32
Public Class Form_ParametreApplication

    ''' <summary>
    ''' Refuses to run when no compaction command line is entered, because the request it stores
    ''' would have no command to execute. On confirmation it stops processing, waits five seconds,
    ''' stores the request flag, marks the restart, closes the form and restarts the application.
    ''' Answering No changes nothing.
    ''' </summary>
    Private Sub BoutonCompacter_Click(sender As Object, e As EventArgs) Handles BoutonCompacter.Click

        ' When PubComInterceptionErrON is False no handler is installed, so errors are raised
        ' normally; the GestionErr label is reached only through this jump, because both branches
        ' below end with Exit Sub.
        If PubComInterceptionErrON Then On Error GoTo GestionErr
        If LigneCdeCompactage.Text = "" Then
            MsgBox("Merci de renseigner la ligne de commande de compactage pour utiliser cette fonction!", vbCritical, "DESOLE")
            Exit Sub
        End If

        If MsgBox("Confirmez-vous le lancement du compactage de la base de données, l'application redémarrera après le compactage", vbCritical + vbQuestion + vbYesNo, "ATTENTION") = vbYes Then
            ArretGestionTRS()
            PauseEnSeconde(5)
            ' Boolean settings are kept as the strings "1" and "0" throughout this form; the
            ' request flag follows the same convention.
            Registry.SetValue(PubNomClefParamTRS, "CompactageDemandeON", "1")
            PubRedemAppliTRSON = True
            Me.Close()
            ' ArretGestionTRS has stopped the timer that carries out restart requests: the restart
            ' is made here, and the next start runs the compaction command.
            Application.Restart()
            Exit Sub
        Else
            Exit Sub
        End If

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".BoutonCompacter_Click")
    End Sub

    ''' <summary>
    ''' Uses the same dialog routine as a double-click on the NomBDDTRS box; nothing is stored until
    ''' the parameters are saved.
    ''' </summary>
    Private Sub BoutonDefinirBDDTRS_Click(sender As Object, e As EventArgs) Handles BoutonDefinirBDDTRS.Click

        DefinirCheminEtNomBaseDeDonneeTRS()
    End Sub

    Private Sub BoutonDefinirNomDossierEchangeInfoGPAFC_Click(sender As Object, e As EventArgs) Handles BoutonDefinirNomDossierEchangeInfoGPAFC.Click

        DefinirDossierEchangeInfoGPAFC()
    End Sub

    Private Sub BoutonDefinirNomDossierEchangeTabletteTRS_Click(sender As Object, e As EventArgs) Handles BoutonDefinirNomDossierEchangeTabletteTRS.Click

        DefinirDossierEchangeTabletteTRS()
    End Sub

    Private Sub BoutonFermerFormulaire_Click(sender As Object, e As EventArgs) Handles BoutonFermerFormulaire.Click

        If PubComInterceptionErrON Then On Error GoTo GestionErr

        FermerFormulaire()
        Exit Sub

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".BoutonFermerFormulaire_Click")
    End Sub

    ''' <summary>
    ''' Each click creates and shows a new, modeless Form_ParametreParDefaut, so several copies can
    ''' be open at once. Unlike the other handlers, an error here is written to the program log
    ''' instead of being shown in a message box.
    ''' </summary>
    Private Sub BtnParamParDef_Click(sender As Object, e As EventArgs) Handles BtnParamParDef.Click

        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Dim ObjForm As New Form_ParametreParDefaut
        ObjForm.Show()

        Exit Sub

GestionErr:
        With Err()
            EnregistreLesLogPrg("Erreur", Me.Name & ".BtnParamParDef_Click - Erreur suivante : " & .Description)
        End With
    End Sub

    ''' <summary>
    ''' Seeds the file dialog with the path already in the text box, so the dialog opens on the
    ''' current database. The result of ShowDialog is not checked, so the box takes whatever
    ''' FileName holds once the dialog closes, whichever button closed it. The choice only reaches
    ''' the registry and PubCheminEtNomBaseDeDonneeTRS when EnregistrerLesParametre runs.
    ''' </summary>
    Private Sub DefinirCheminEtNomBaseDeDonneeTRS()

        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Dim ObjOpenFileDialog As New OpenFileDialog
        Dim CheminEtNomBaseDeDonneeTRS As String

        CheminEtNomBaseDeDonneeTRS = NomBDDTRS.Text

        If Not String.IsNullOrEmpty(CheminEtNomBaseDeDonneeTRS) Then
            ObjOpenFileDialog.FileName = CheminEtNomBaseDeDonneeTRS
        End If

        ObjOpenFileDialog.ShowDialog()

        CheminEtNomBaseDeDonneeTRS = ObjOpenFileDialog.FileName

        NomBDDTRS.Text = CheminEtNomBaseDeDonneeTRS

        Exit Sub

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".DefinirCheminEtNomBaseDeDonneeTRS")
    End Sub

    ''' <summary>
    ''' Works like the database file picker but with a folder dialog: a non-empty box seeds
    ''' SelectedPath, and the box receives SelectedPath after the dialog closes, without checking
    ''' which button closed it.
    ''' </summary>
    Private Sub DefinirDossierEchangeInfoGPAFC()

        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Dim ObjFolderBrowserDialog As New FolderBrowserDialog
        Dim Chemin As String

        Chemin = NomDossierEchangeInfoGPAFC.Text
        If Not String.IsNullOrEmpty(Chemin) Then
            ObjFolderBrowserDialog.SelectedPath = Chemin
        End If

        ObjFolderBrowserDialog.ShowDialog()
        Chemin = ObjFolderBrowserDialog.SelectedPath
        NomDossierEchangeInfoGPAFC.Text = Chemin

        Exit Sub

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".DefinirDossierEchangeInfoGPAFC")
    End Sub

    ''' <summary>
    ''' Same folder-picking pattern as DefinirDossierEchangeInfoGPAFC, applied to the tablet
    ''' exchange folder box.
    ''' </summary>
    Private Sub DefinirDossierEchangeTabletteTRS()

        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Dim ObjFolderBrowserDialog As New FolderBrowserDialog
        Dim Chemin As String

        Chemin = NomDossierEchangeTabletteTRS.Text
        If Not String.IsNullOrEmpty(Chemin) Then
            ObjFolderBrowserDialog.SelectedPath = Chemin
        End If

        ObjFolderBrowserDialog.ShowDialog()
        Chemin = ObjFolderBrowserDialog.SelectedPath
        NomDossierEchangeTabletteTRS.Text = Chemin

        Exit Sub

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".DefinirDossierEchangeTabletteTRS")
    End Sub

    ''' <summary>
    ''' Closing the form raises FormClosed, whose handler logs the close reason.
    ''' </summary>
    Private Sub FermerFormulaire()

        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Me.Close()
        Exit Sub

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".FermerFormulaire")
    End Sub

    ''' <summary>
    ''' Persists every setting in a fixed order. Each setting is written to its registry value and
    ''' copied into its public variable, so the change takes effect in this session and is reloaded
    ''' at the next start. The texts are stored largely as entered, without further checks here.
    ''' </summary>
    Private Sub EnregistrerLesParametre_Click(sender As System.Object, e As System.EventArgs) Handles EnregistrerLesParametre.Click
        If PubComInterceptionErrON Then On Error GoTo GestionErr

        Dim ValeurTxt As String
        Dim ListeCodeCurrent() As String
        Dim ReponseBool As Boolean

        ValeurTxt = NomBDDTRS.Text
        EnregistreLesLogPrg("APPLICATION", "Enregistrement des paramètres")
        Registry.SetValue(PubNomClefParamTRS, "CheminEnNomBDDTrs", ValeurTxt)
        PubCheminEtNomBaseDeDonneeTRS = ValeurTxt

        ValeurTxt = NomDossierEchangeInfoGPAFC.Text
        Registry.SetValue(PubNomClefParamTRS, "DossierEchangeGPSuiviTRS", ValeurTxt)
        DossierEchangeInfoGPAFC = ValeurTxt

        ValeurTxt = NomDossierEchangeTabletteTRS.Text
        Registry.SetValue(PubNomClefParamTRS, "DossierEchangeTabletteTRS", ValeurTxt)
        DossierEchangeTabletteTRS = ValeurTxt

        ValeurTxt = NoDeSocketUDPPar.Text
        ' A zero or non-numeric entry (Val gives 0) skips this block, leaving both the registry
        ' and NoDeSocketUDP unchanged. Example: with the running value 5000, saving "5001" shows
        ' the restart warning and sets NoDeSocketUDP to 5001, so saving 5001 again shows no
        ' warning.
        If Val(ValeurTxt) <> 0 Then
            Registry.SetValue(PubNomClefParamTRS, "NoDeSocketUDP", ValeurTxt)
            'si on change le socket UDP et que ce numero est différent de celui chargé automatiquement, avertir l'utilisateur
            If NoDeSocketUDP <> Val(ValeurTxt) Then MsgBox("Il vous faudra redémarrer l'application pour activer le nouveau socket de communication", vbExclamation, "IMPORTANT")
            NoDeSocketUDP = Val(ValeurTxt)
        End If

        ValeurTxt = CodeTravail.Text
        CodeTRSTravail = ValeurTxt
        Registry.SetValue(PubNomClefParamTRS, "CodeTRSTravail", CodeTRSTravail)

        ValeurTxt = CodeArret.Text
        CodeTRSArret = ValeurTxt
        Registry.SetValue(PubNomClefParamTRS, "CodeTRSArret", CodeTRSArret)

        ValeurTxt = CodeArretNormal.Text
        CodeTRSArretNormal = ValeurTxt
        Registry.SetValue(PubNomClefParamTRS, "CodeTRSArretNormal", CodeTRSArretNormal)

        ValeurTxt = CodeReglage.Text
        CodeTRSReglage = ValeurTxt
        Registry.SetValue(PubNomClefParamTRS, "CodeTRSReglage", CodeTRSReglage)

        ' The variable receives the numeric value while the registry receives the raw text: "3"
        ' sets 3 and stores "3".
        ValeurTxt = HeureCompactage.Text
        HeureCompactageBase = Val(ValeurTxt)
        Registry.SetValue(PubNomClefParamTRS, "HeureCompactageBase", ValeurTxt)

        If CaseACocherPreRensCodeArret.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "PreRensCodeArretON", "1")
            PreRensCodeArretON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "PreRensCodeArretON", "0")
            PreRensCodeArretON = False
        End If

        If CaseACocherChgtCTrsArrReglON.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "ChgtCTrsArrReglON", "1")
            PubChgtCTrsArrReglON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "ChgtCTrsArrReglON", "0")
            PubChgtCTrsArrReglON = False
        End If

        If CaseACocherEnrLogCom.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "EnrLogComON", "1")
            PubEnrLogComON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "EnrLogComON", "0")
            PubEnrLogComON = False
        End If

        If CaseACocherCompactageLundi.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageLundiON", "1")
            CompactageLundiON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageLundiON", "0")
            CompactageLundiON = False
        End If
        If CaseACocherCompactageMardi.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageMardiON", "1")
            CompactageMardiON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageMardiON", "0")
            CompactageMardiON = False
        End If
        If CaseACocherCompactageMercredi.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageMercrediON", "1")
            CompactageMercrediON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageMercrediON", "0")
            CompactageMercrediON = False
        End If
        If CaseACocherCompactageJeudi.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageJeudiON", "1")
            CompactageJeudiON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageJeudiON", "0")
            CompactageJeudiON = False
        End If
        If CaseACocherCompactageVendredi.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageVendrediON", "1")
            CompactageVendrediON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageVendrediON", "0")
            CompactageVendrediON = False
        End If
        If CaseACocherCompactageSamedi.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageSamediON", "1")
            CompactageSamediON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageSamediON", "0")
            CompactageSamediON = False
        End If
        If CaseACocherCompactageDimanche.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "CompactageDimancheON", "1")
            CompactageDimancheON = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "CompactageDimancheON", "0")
            CompactageDimancheON = False
        End If

        ValeurTxt = LigneCdeCompactage.Text
        LigneCommandeCompactage = ValeurTxt
        Registry.SetValue(PubNomClefParamTRS, "LigneCommandeCompactage", LigneCommandeCompactage)

        AdresseIPRedirectionPub = AdresseIPRedirection.Text
        Registry.SetValue(PubNomClefParamTRS, "AdresseIPRedirection", AdresseIPRedirectionPub)

        ' Each stop hour is stored as a whole number formatted with "0", the same form the Load
        ' handler and the validators use.
        PubHeureArret01 = TestVideL(HeureArret01.Text)
        Registry.SetValue(PubNomClefParamTRS, "HeureArret01", Format(PubHeureArret01, "0"))
        PubHeureArret02 = TestVideL(HeureArret02.Text)
        Registry.SetValue(PubNomClefParamTRS, "HeureArret02", Format(PubHeureArret02, "0"))
        PubHeureArret03 = TestVideL(HeureArret03.Text)
        Registry.SetValue(PubNomClefParamTRS, "HeureArret03", Format(PubHeureArret03, "0"))

        ' Only reacts when the code list changed, ignoring case. The list is split on "|" into a
        ' 1-based array: "A|B|C" gives 3 parts (UBound 2), so the count is 3, ReDim makes indices
        ' 0 to 3, and slots 1 to 3 get A, B and C while slot 0 stays unused.
        If UCase(PubParamTpsTRSRec01) <> UCase(ParamTpsTRSRec01.Text) Then
            PubParamTpsTRSRec01 = ParamTpsTRSRec01.Text
            ' The variable keeps the raw text while the registry receives TestVide2 of it.
            Registry.SetValue(PubNomClefParamTRS, "ParamTpsTRSRec01", TestVide2(ParamTpsTRSRec01.Text))
            If Not String.IsNullOrEmpty(PubParamTpsTRSRec01) Then
                ListeCodeCurrent = Split(PubParamTpsTRSRec01, "|")
                PubNbCodeTRSRec01 = UBound(ListeCodeCurrent) + 1
                ReDim PubLsCodeTRSRec01(PubNbCodeTRSRec01)
                For i As Integer = 1 To PubNbCodeTRSRec01
                    PubLsCodeTRSRec01(i) = ListeCodeCurrent(i - 1)
                Next
            Else
                ' With an empty list only the count is reset; the array keeps its earlier
                ' contents, so readers must go by PubNbCodeTRSRec01.
                PubNbCodeTRSRec01 = 0
            End If
            ' A False result only produces a warning. The save carries on with the remaining
            ' settings and still ends with the success message.
            ReponseBool = CreatOuMAJTbCodeTRSRegr01()
            If Not ReponseBool Then MsgBox("Merci de traiter RAPIDEMENT le problème", vbExclamation, "IMPORTANT-IMPORTANT")
        End If

        ' Same parsing as the list above, except that the variable itself receives the TestVide2
        ' result, and the same CreatOuMAJTbCodeTRSRegr01 routine is called afterwards.
        If UCase(PubParamCodeTRSFinProd) <> UCase(ParamCodeTRSFinProd.Text) Then
            PubParamCodeTRSFinProd = TestVide2(ParamCodeTRSFinProd.Text)
            Registry.SetValue(PubNomClefParamTRS, "ParamCodeTRSFinProd", PubParamCodeTRSFinProd)
            If Not String.IsNullOrEmpty(PubParamCodeTRSFinProd) Then
                ListeCodeCurrent = Split(PubParamCodeTRSFinProd, "|")
                PubNbCodeTRSFinProd = UBound(ListeCodeCurrent) + 1
                ReDim PubLsCodeTRSFinProd(PubNbCodeTRSFinProd)
                For i As Integer = 1 To PubNbCodeTRSFinProd
                    PubLsCodeTRSFinProd(i) = ListeCodeCurrent(i - 1)
                Next
            Else
                PubNbCodeTRSFinProd = 0
            End If
            ReponseBool = CreatOuMAJTbCodeTRSRegr01()
            If Not ReponseBool Then MsgBox("Merci de traiter RAPIDEMENT le problème", vbExclamation, "IMPORTANT-IMPORTANT")
        End If

        If CaseACocherGererCodeTRSAvtArret.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "GererCodeTRSAvtArret", "1")
            GererCodeTRSAvtArret = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "GererCodeTRSAvtArret", "0")
            GererCodeTRSAvtArret = False
        End If

        If ChgtCTrsLieOFRepOfPrec.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "ChgtCTrsLieOFRepOfPrec", "1")
            PubChgtCTrsLieOFRepOfPrec = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "ChgtCTrsLieOFRepOfPrec", "0")
            PubChgtCTrsLieOFRepOfPrec = False
        End If

        If BloqFicChgtCTRSPasCorOP.Checked Then
            Registry.SetValue(PubNomClefParamTRS, "BloqFicChgtCTRSPasCorOP", "1")
            PubBloqFicChgtCTRSPasCorOP = True
        Else
            Registry.SetValue(PubNomClefParamTRS, "BloqFicChgtCTRSPasCorOP", "0")
            PubBloqFicChgtCTRSPasCorOP = False
        End If

        ' Non-numeric text becomes 0 through Val and is stored as "0".
        PubNbPceApBloqPassDPROD = Val(NbPceApBloqPassDPROD.Text)
        Registry.SetValue(PubNomClefParamTRS, "NbPceApBloqPassDPROD", Format(PubNbPceApBloqPassDPROD, "0"))

        If CaseACPrdreHCourSiArret.Checked Then
            ' The value name comes from PubPrdreHCourSiArretCLef rather than a literal, so it must
            ' match whatever name the loading code uses with that variable.
            Registry.SetValue(PubNomClefParamTRS, PubPrdreHCourSiArretCLef, "1")
            PubPrdreHCourSiArret = True
        Else
            Registry.SetValue(PubNomClefParamTRS, PubPrdreHCourSiArretCLef, "0")
            PubPrdreHCourSiArret = False
        End If

        PubProviderAccess = ProviderAccess.Text
        Registry.SetValue(PubNomClefParamTRS, PubProviderAccessClef, PubProviderAccess)

        'gestion d'un paramètre hérité de ParamLicEtVersTRS
        If MacSuiviONTbCdMac.Checked <> PubParamLicEtVersTRS.MacSuiviONTbCdMac Then
            PubParamLicEtVersTRS.MacSuiviONTbCdMac = MacSuiviONTbCdMac.Checked
            'enregistrement de la nouvelle valeur du paramètre s'il a été changé
            If PubParamLicEtVersTRS.MacSuiviONTbCdMac Then
                Registry.SetValue(PubNomClefParamTRS, "MacSuiviONTbCdMac", "1")
            Else
                Registry.SetValue(PubNomClefParamTRS, "MacSuiviONTbCdMac", "0")
            End If
        End If

        MsgBox("Paramètres enregistrés!", vbInformation, "POUR INFO")

        Exit Sub

' An error part-way through leaves the settings handled before it already written to the registry
' and to their variables, while the ones after it keep their old values.
GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".EnregistrerLesParametre_Click")
    End Sub

    ''' <summary>
    ''' A value of 0, which includes an empty box or non-numeric text, exits without cancelling or
    ''' reformatting, so the box keeps its text and saving stores 0. Above 23 the change is
    ''' cancelled and focus stays in the box. Otherwise the text is rounded to a whole number: "7.6"
    ''' becomes "8".
    ''' </summary>
    Private Sub HeureArret01_Validating(sender As Object, Reponse As System.ComponentModel.CancelEventArgs) Handles HeureArret01.Validating
        If PubComInterceptionErrON Then On Error GoTo GestionErr
        If Val(HeureArret01.Text) = 0 Then Exit Sub

        If Val(HeureArret01.Text) > 23 Then
            MsgBox("Valeur incorrecte!", vbCritical, "ERREUR")
            Reponse.Cancel = True
            Exit Sub
        End If

        HeureArret01.Text = Format(Val(HeureArret01.Text), "0")
        Reponse.Cancel = False
        Exit Sub

GestionErr:
        Reponse.Cancel = True
        MsgBox(Err.Description, vbCritical, Me.Name & ".HeureArret01_KeyDown")
    End Sub

    Private Sub HeureArret02_Validating(sender As Object, Reponse As System.ComponentModel.CancelEventArgs) Handles HeureArret02.Validating
        If PubComInterceptionErrON Then On Error GoTo GestionErr
        If Val(HeureArret02.Text) = 0 Then Exit Sub

        If Val(HeureArret02.Text) > 23 Then
            MsgBox("Valeur incorrecte!", vbCritical, "ERREUR")
            Reponse.Cancel = True
            Exit Sub
        End If
        ' The second hour must not be earlier than the first, compared with the text currently in
        ' HeureArret01 rather than the saved value. When the first box is empty its Val is 0, so
        ' any hour from 1 to 23 is accepted.
        If Val(HeureArret02.Text) < Val(HeureArret01.Text) Then
            MsgBox("Valeur incorrecte!", vbCritical, "ERREUR")
            Reponse.Cancel = True
            Exit Sub
        End If

        HeureArret02.Text = Format(Val(HeureArret02.Text), "0")
        Reponse.Cancel = False
        Exit Sub

GestionErr:
        Reponse.Cancel = True
        MsgBox(Err.Description, vbCritical, Me.Name & ".HeureArret02_KeyDown")
    End Sub

    Private Sub HeureArret03_Validating(sender As Object, Reponse As System.ComponentModel.CancelEventArgs) Handles HeureArret03.Validating
        If PubComInterceptionErrON Then On Error GoTo GestionErr
        If Val(HeureArret03.Text) = 0 Then Exit Sub

        If Val(HeureArret03.Text) > 23 Then
            MsgBox("Valeur incorrecte!", vbCritical, "ERREUR")
            Reponse.Cancel = True
            Exit Sub
        End If

        ' Keeps the third hour no earlier than the second: with "10" in HeureArret02, entering "9"
        ' is refused and "10" is accepted.
        If Val(HeureArret03.Text) < Val(HeureArret02.Text) Then
            MsgBox("Valeur incorrecte!", vbCritical, "ERREUR")
            Reponse.Cancel = True
            Exit Sub
        End If

        HeureArret03.Text = Format(Val(HeureArret03.Text), "0")
        Reponse.Cancel = False
        Exit Sub

GestionErr:
        Reponse.Cancel = True
        MsgBox(Err.Description, vbCritical, Me.Name & ".HeureArret03_KeyDown")
    End Sub

    ''' <summary>
    ''' Fills every control from the public variables loaded elsewhere, so the form always shows the
    ''' values currently in force rather than reading the registry again.
    ''' </summary>
    Private Sub Form_ParametreApplication_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If PubComInterceptionErrON Then On Error GoTo GestionErr
        EnregistreLesLogPrg("APPLICATION", "Ouverture du formulaire " & Me.Name)

        NomBDDTRS.Text = PubCheminEtNomBaseDeDonneeTRS
        NoDeSocketUDPPar.Text = Format(NoDeSocketUDP, "0")
        NomDossierEchangeInfoGPAFC.Text = DossierEchangeInfoGPAFC
        NomDossierEchangeTabletteTRS.Text = DossierEchangeTabletteTRS
        CodeTravail.Text = CodeTRSTravail
        CodeArret.Text = CodeTRSArret
        CodeArretNormal.Text = CodeTRSArretNormal
        CodeReglage.Text = CodeTRSReglage
        HeureCompactage.Text = Format(HeureCompactageBase, "0")
        CaseACocherPreRensCodeArret.Checked = PreRensCodeArretON
        CaseACocherChgtCTrsArrReglON.Checked = PubChgtCTrsArrReglON
        CaseACocherEnrLogCom.Checked = PubEnrLogComON
        CaseACocherCompactageLundi.Checked = CompactageLundiON
        CaseACocherCompactageMardi.Checked = CompactageMardiON
        CaseACocherCompactageMercredi.Checked = CompactageMercrediON
        CaseACocherCompactageJeudi.Checked = CompactageJeudiON
        CaseACocherCompactageVendredi.Checked = CompactageVendrediON
        CaseACocherCompactageSamedi.Checked = CompactageSamediON
        CaseACocherCompactageDimanche.Checked = CompactageDimancheON
        LigneCdeCompactage.Text = LigneCommandeCompactage
        AdresseIPRedirection.Text = AdresseIPRedirectionPub
        ' A stop hour of 0 counts as unset: its box keeps whatever text it already had, in line
        ' with the validators, which let 0 through.
        If PubHeureArret01 <> 0 Then HeureArret01.Text = Format(PubHeureArret01, "0")
        If PubHeureArret02 <> 0 Then HeureArret02.Text = Format(PubHeureArret02, "0")
        If PubHeureArret03 <> 0 Then HeureArret03.Text = Format(PubHeureArret03, "0")
        ParamTpsTRSRec01.Text = PubParamTpsTRSRec01
        ParamCodeTRSFinProd.Text = PubParamCodeTRSFinProd
        CaseACocherGererCodeTRSAvtArret.Checked = GererCodeTRSAvtArret

        If PubChgtCTrsLieOFRepOfPrec Then
            ChgtCTrsLieOFRepOfPrec.Checked = True
        Else
            ChgtCTrsLieOFRepOfPrec.Checked = False
        End If
        BloqFicChgtCTRSPasCorOP.Checked = PubBloqFicChgtCTRSPasCorOP
        NbPceApBloqPassDPROD.Text = Format(PubNbPceApBloqPassDPROD, "0")
        CaseACPrdreHCourSiArret.Checked = PubPrdreHCourSiArret
        MacSuiviONTbCdMac.Checked = PubParamLicEtVersTRS.MacSuiviONTbCdMac
        ProviderAccess.Text = PubProviderAccess

        Exit Sub

GestionErr:
        MsgBox(Err.Description, vbCritical, Me.Name & ".Form_ParametreApplication_Load")
    End Sub

    Private Sub Form_ParametreApplication_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Logs CloseReason when the form closes.
        EnregistreLesLogPrg("APPLICATION", "Sortie du formulaire " & Me.Name & " pour la raison suivante : " & e.CloseReason.ToString)
    End Sub

    ''' <summary>
    ''' Double-clicking a path box opens the same dialog as its Define button, with the current text
    ''' as the starting point.
    ''' </summary>
    Private Sub NomBDDTRS_DoubleClick(sender As Object, e As EventArgs) Handles NomBDDTRS.DoubleClick
        DefinirCheminEtNomBaseDeDonneeTRS()
    End Sub

    Private Sub NomDossierEchangeInfoGPAFC_DoubleClick(sender As Object, e As EventArgs) Handles NomDossierEchangeInfoGPAFC.DoubleClick
        DefinirDossierEchangeInfoGPAFC()
    End Sub

    Private Sub NomDossierEchangeTabletteTRS_DoubleClick(sender As Object, e As EventArgs) Handles NomDossierEchangeTabletteTRS.DoubleClick
        DefinirDossierEchangeTabletteTRS()
    End Sub

End Class
