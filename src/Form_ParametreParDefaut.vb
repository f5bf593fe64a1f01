' Edits the default start and end times of two teams for each of the seven days. It loads them
' from PubHeureEquipDef into controls whose names end in a day suffix, and saves them back to that
' array and to the registry. In automatic setup mode (PubParAppAutoON), a change to a Monday time
' is copied to Tuesday through Friday, and the form will not close until the save button has been
' used since Load, as tracked by ParFrmEnrON. A hidden button, shown by a key combination on one
' time field, asks for a password, a client name and two counts, then passes them to EcFLC and
' AsENbLc.
Imports Microsoft.Win32

Public Class Form_ParametreParDefaut
    ''' <summary>
    ''' Set only by BtnEnrParametre_Click and cleared by Load in automatic mode; FormClosing reads
    ''' it to decide whether to cancel the close.
    ''' </summary>
    Private ParFrmEnrON As Boolean 'Si l'utilisateur à enregistré les paramètres avant de fermer le formulaire

    Private Sub BtnDefNoL_Click(sender As Object, e As EventArgs) Handles BtnDefNoL.Click

        ' When PubComInterceptionErrON is pFaux, errors propagate uncaught; otherwise they jump to
        ' InterceptErr, which logs and reports them. Every handler in the form begins with this
        ' same choice.
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr

        Dim SaisieDeff As String = DefAZ()

        Dim NomEntreprise As String
        Dim NomDuFichier As String = Nothing

        Dim NbBoitier As String
        Dim NbFlacon As String

        ' With interception off, the prompt is skipped by presetting the expected value, so the
        ' comparison below passes. Otherwise PubTxtDiff is set before the dialog and read back
        ' after it as the entered text, and an empty entry hides the button and stops.
        If PubComInterceptionErrON = pFaux Then
            PubTxtDiff = SaisieDeff
        Else
            PubTxtDiff = "Mot de passe"
            Dim SaisieDeff_FrmSaisieUU As New Formulaire_SaisieUU
            SaisieDeff_FrmSaisieUU.ShowDialog()
            If String.IsNullOrEmpty(PubTxtDiff) = True Then : BtnDefNoL.Visible = False : Exit Sub : End If
        End If


        ' An empty name or Cancel exits here without hiding the button, so the whole sequence can
        ' be started again.
        NomEntreprise = InputBox("Donner le nom de l'entreprise (client) : ", "OBLIGATOIRE")
        If String.IsNullOrEmpty(NomEntreprise) = True Then Exit Sub

        ' A wrong password skips generation but still falls through to hide the button.
        If PubTxtDiff = SaisieDeff Then

            PubTxtDiff = "Nombre de boîtier(s)"
            Dim Boitier_FrmSaisieUU As New Formulaire_SaisieUU
            Boitier_FrmSaisieUU.ShowDialog()
            If String.IsNullOrEmpty(PubTxtDiff) = True Then : BtnDefNoL.Visible = False : Exit Sub : End If
            ' The count is padded to six digits, so an entry of 12 becomes "000012". A non-numeric
            ' entry makes CInt raise an error, handled by the chosen error mode.
            NbBoitier = Format(CInt(PubTxtDiff), "000000")

            PubTxtDiff = "Nombre de capteurb(s)"
            Dim Capteur_FrmSaisieUU As New Formulaire_SaisieUU
            Capteur_FrmSaisieUU.ShowDialog()
            If String.IsNullOrEmpty(PubTxtDiff) = True Then : BtnDefNoL.Visible = False : Exit Sub : End If
            NbFlacon = Format(CInt(PubTxtDiff), "000000")

            ' NomDuFichier starts as Nothing and is passed to EcFLC before it is handed on to
            ' AsENbLc, which receives the padded counts converted back to integers.
            EcFLC(NbBoitier, NbFlacon, NomDuFichier)
            MsgBox("Le fichier est prêt et en place!", vbInformation, "POUR INFO")

            AsENbLc(NomEntreprise, NomDuFichier, CInt(NbBoitier), CInt(NbFlacon))

        End If

        BtnDefNoL.Visible = False
        Exit Sub
InterceptErr:
        EnregistreLesLogPrg("Erreur", "Sur form " & Name & ".BtnDefNoL_Click" _
                            & " - Erreur suivante : " & Err.Description)
        MsgBox(Err.Description, MsgBoxStyle.Critical, Name & ".BtnDefNoL_Click")
    End Sub

    Private Sub BtnEnrParametre_Click(sender As Object, e As EventArgs) Handles BtnEnrParametre.Click

        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr


        Dim LEnr As String = ""
        ' Index 1 to 7 maps to the suffixes LU to DI. The suffix builds control names such as
        ' HeureDebEquipe02ME, and the index selects the matching PubHeureEquipDef entry.
        For i As Integer = 1 To 7
            Select Case i
                Case = 1 : LEnr = "LU"
                Case = 2 : LEnr = "MA"
                Case = 3 : LEnr = "ME"
                Case = 4 : LEnr = "JE"
                Case = 5 : LEnr = "VE"
                Case = 6 : LEnr = "SA"
                Case = 7 : LEnr = "DI"
            End Select

            PubHeureEquipDef(i).HeureDebEquipe01 = Controls("HeureDebEquipe01" & LEnr).Text
            ' Each time goes both to the array and to the registry value of the same name under
            ' PubNomClefParamTRS\ParamDef\HeuresEquip, so the two hold the same text.
            Registry.SetValue(PubNomClefParamTRS & "\" & "ParamDef\HeuresEquip", "HeureDebEquipe01" & LEnr, Controls("HeureDebEquipe01" & LEnr).Text)
            PubHeureEquipDef(i).HeureFinEquipe01 = Controls("HeureFinEquipe01" & LEnr).Text
            Registry.SetValue(PubNomClefParamTRS & "\" & "ParamDef\HeuresEquip", "HeureFinEquipe01" & LEnr, Controls("HeureFinEquipe01" & LEnr).Text)
            PubHeureEquipDef(i).HeureDebEquipe02 = Controls("HeureDebEquipe02" & LEnr).Text
            Registry.SetValue(PubNomClefParamTRS & "\" & "ParamDef\HeuresEquip", "HeureDebEquipe02" & LEnr, Controls("HeureDebEquipe02" & LEnr).Text)
            PubHeureEquipDef(i).HeureFinEquipe02 = Controls("HeureFinEquipe02" & LEnr).Text
            Registry.SetValue(PubNomClefParamTRS & "\" & "ParamDef\HeuresEquip", "HeureFinEquipe02" & LEnr, Controls("HeureFinEquipe02" & LEnr).Text)
        Next

        ' Saving even once lets FormClosing accept the close in automatic mode.
        ParFrmEnrON = True

        Exit Sub
InterceptErr:
        EnregistreLesLogPrg("Erreur", "Sur form " & Name & ".BtnEnrParametre_Click" _
                            & " - Erreur suivante : " & Err.Description)
        MsgBox(Err.Description, MsgBoxStyle.Critical, Name & ".BtnEnrParametre_Click")
    End Sub

    Private Sub BtnFermerFormulaire_Click(sender As Object, e As EventArgs) Handles BtnFermerFormulaire.Click
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr
        Me.Close()
        Exit Sub
InterceptErr:
        EnregistreLesLogPrg("Erreur", "Sur form " & Name & ".BtnFermerFormulaire_Click" _
                            & " - Erreur suivante : " & Err.Description)
        MsgBox(Err.Description, MsgBoxStyle.Critical, Name & ".BtnFermerFormulaire_Click")
    End Sub


    Private Sub Form_ParametreParDefaut_FormClosing(sender As Object, Evt As FormClosingEventArgs) Handles Me.FormClosing
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr
        ' Outside automatic mode closing is never blocked.
        If PubParAppAutoON = pFaux Then Exit Sub

        ' Cancelling the event keeps the form open after the message, until the user saves.
        If ParFrmEnrON = pFaux Then
            Call MessageBox.Show(Form.ActiveForm, "En mode paramétrage auto, Merci d'enregistrer vos paramètres avant de fermer cette fenètre", "ERREUR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Evt.Cancel = pVrai
        End If

        Exit Sub

InterceptErr:
        ' The reported location is built at run time from the class and method names.
        PubComMessErrStandard24(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err, pVrai)
        Exit Sub
    End Sub

    Private Sub Form_ParametreParDefaut_Load(sender As Object, e As EventArgs) Handles Me.Load
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr

        Dim LEnr As String = ""
        ' The generation button always starts hidden and only the key combination on
        ' HeureDebEquipe01JE shows it.
        If BtnDefNoL.Visible = pVrai Then BtnDefNoL.Visible = pFaux

        For i As Integer = 1 To 7
            Select Case i
                Case = 1 : LEnr = "LU"
                Case = 2 : LEnr = "MA"
                Case = 3 : LEnr = "ME"
                Case = 4 : LEnr = "JE"
                Case = 5 : LEnr = "VE"
                Case = 6 : LEnr = "SA"
                Case = 7 : LEnr = "DI"
            End Select

            ' Setting a Monday field can raise its ValueChanged handler, which in automatic mode
            ' copies Monday to Tuesday through Friday. Because later iterations then write each of
            ' those days' own stored times, the stored values are what remain.
            Controls("HeureDebEquipe01" & LEnr).Text = PubHeureEquipDef(i).HeureDebEquipe01
            Controls("HeureFinEquipe01" & LEnr).Text = PubHeureEquipDef(i).HeureFinEquipe01
            Controls("HeureDebEquipe02" & LEnr).Text = PubHeureEquipDef(i).HeureDebEquipe02
            Controls("HeureFinEquipe02" & LEnr).Text = PubHeureEquipDef(i).HeureFinEquipe02
        Next

        ' Only automatic mode requires a save before closing, so only then is the flag cleared.
        If PubParAppAutoON = pFaux Then Exit Sub
        ParFrmEnrON = pFaux

        Exit Sub

InterceptErr:
        EnregistreLesLogPrg("Erreur", "Sur form " & Name & ".Form_ParametreParDefaut_Load" _
                            & " - Erreur suivante : " & Err.Description)
        MsgBox(Err.Description, MsgBoxStyle.Critical, Name & ".Form_ParametreParDefaut_Load")
    End Sub

    Private Sub HeureDebEquipe01JE_KeyDown(sender As Object, EvtKey As KeyEventArgs) Handles HeureDebEquipe01JE.KeyDown
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr

        ' Static locals keep their values between key presses and are never reset here, so Shift
        ' and Ctrl only need to have been pressed once at any point before F11.
        Static ShiftON As Boolean = pFaux
        Static CtrlON As Boolean = pFaux

        If EvtKey.KeyCode = Keys.ShiftKey Then ShiftON = pVrai
        If EvtKey.KeyCode = Keys.ControlKey Then CtrlON = pVrai

        ' All three conditions must hold for the button to appear: F11 now, with Shift and Ctrl
        ' seen earlier.
        If EvtKey.KeyCode = Keys.F11 Then If ShiftON = pVrai Then If CtrlON = pVrai Then BtnDefNoL.Visible = pVrai

        Exit Sub
InterceptErr:
        EnregistreLesLogPrg("Erreur", "Sur form " & Name & " Module HeureDebEquipe01JE_KeyDown" _
                            & " - Erreur suivante : " & Err.Description)
        MsgBox(Err.Description, MsgBoxStyle.Critical, Name & ".HeureDebEquipe01JE_KeyDown")
    End Sub

    Private Sub HeureDebEquipe01LU_ValueChanged(sender As Object, e As EventArgs) Handles HeureDebEquipe01LU.ValueChanged
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr

        ' Only Tuesday to Friday follow Monday; Saturday and Sunday keep their own values. Outside
        ' automatic mode each day is independent.
        If PubParAppAutoON = pFaux Then Exit Sub
        Me.HeureDebEquipe01MA.Value = Me.HeureDebEquipe01LU.Value
        Me.HeureDebEquipe01ME.Value = Me.HeureDebEquipe01LU.Value
        Me.HeureDebEquipe01JE.Value = Me.HeureDebEquipe01LU.Value
        Me.HeureDebEquipe01VE.Value = Me.HeureDebEquipe01LU.Value

        Exit Sub
InterceptErr:
        PubComMessErrStandard24(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err, pVrai)
        Exit Sub
    End Sub

    Private Sub HeureFinEquipe01LU_ValueChanged(sender As Object, e As EventArgs) Handles HeureFinEquipe01LU.ValueChanged
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr

        ' Same propagation as for the first team's start time, applied to its end time.
        If PubParAppAutoON = pFaux Then Exit Sub

        Me.HeureFinEquipe01MA.Value = Me.HeureFinEquipe01LU.Value
        Me.HeureFinEquipe01ME.Value = Me.HeureFinEquipe01LU.Value
        Me.HeureFinEquipe01JE.Value = Me.HeureFinEquipe01LU.Value
        Me.HeureFinEquipe01VE.Value = Me.HeureFinEquipe01LU.Value

        Exit Sub
InterceptErr:
        PubComMessErrStandard24(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err, pVrai)
        Exit Sub
    End Sub

    Private Sub HeureDebEquipe02LU_ValueChanged(sender As Object, e As EventArgs) Handles HeureDebEquipe02LU.ValueChanged
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr
        ' Same propagation for the second team's start time.
        If PubParAppAutoON = pFaux Then Exit Sub

        Me.HeureDebEquipe02MA.Value = Me.HeureDebEquipe02LU.Value
        Me.HeureDebEquipe02ME.Value = Me.HeureDebEquipe02LU.Value
        Me.HeureDebEquipe02JE.Value = Me.HeureDebEquipe02LU.Value
        Me.HeureDebEquipe02VE.Value = Me.HeureDebEquipe02LU.Value

        Exit Sub
InterceptErr:
        PubComMessErrStandard24(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err, pVrai)
        Exit Sub
    End Sub

    Private Sub HeureFinEquipe02LU_ValueChanged(sender As Object, e As EventArgs) Handles HeureFinEquipe02LU.ValueChanged
        If PubComInterceptionErrON = pFaux Then On Error GoTo 0 Else On Error GoTo InterceptErr

        ' Same propagation for the second team's end time.
        If PubParAppAutoON = pFaux Then Exit Sub

        Me.HeureFinEquipe02MA.Value = Me.HeureFinEquipe02LU.Value
        Me.HeureFinEquipe02ME.Value = Me.HeureFinEquipe02LU.Value
        Me.HeureFinEquipe02JE.Value = Me.HeureFinEquipe02LU.Value
        Me.HeureFinEquipe02VE.Value = Me.HeureFinEquipe02LU.Value

        Exit Sub
InterceptErr:
        PubComMessErrStandard24(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err, pVrai)
        Exit Sub
    End Sub
End Class
