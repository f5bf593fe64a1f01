''' <summary>
''' Lists the entries of the shared PubLsMessSuivi array in a grid and refreshes it every 100 ms
''' through MinuterieAff. Loading registers the form in PubFormSuiviComEnCour and sets
''' PubSuiviComEnCour to 2, and closing stops the timer and resets both.
''' </summary>
Public Class Form_SuiviComFiltre

    Private Sub BoutonFermerFormulaire_Click(sender As Object, e As EventArgs) Handles BoutonFermerFormulaire.Click
        PubSuiviComEnCour = 0
        Me.Close()
    End Sub

    Private Sub Form_SuiviComFiltre_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MinuterieAff.Enabled = False
        PubSuiviComEnCour = 0
        PubFormSuiviComEnCour = Nothing
    End Sub

    Private Sub Form_SuiviComFiltre_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PubSuiviComEnCour = 2
        PubFormSuiviComEnCour = Me
        MinuterieAff.Interval = 100
        MinuterieAff.Enabled = True
    End Sub

    Private Sub MinuterieAff_Tick(sender As Object, e As EventArgs) Handles MinuterieAff.Tick
        ''Si la communication entre le PC et la BASE est interrompu alors
        ''on redémarre le programme
        If PubComInterceptionErrON Then
            ' A failure is logged and the application restarted only when PubComInterceptionErrON
            ' is set.
            On Error GoTo ErrLabel
        End If

        ListeDenierMessage.Rows.Clear()

        ' The loop runs from PubNbMessSuivi down to 1, so a count of 3 shows entries 3, 2, 1 and
        ' index 0 is skipped.
        For nLigne As Int32 = PubNbMessSuivi To 1 Step -1
            ListeDenierMessage.Rows.Add(PubLsMessSuivi(nLigne).Message, PubLsMessSuivi(nLigne).DateHeureMessageVu, PubLsMessSuivi(nLigne).AdresseIP)
        Next nLigne
        Exit Sub

ErrLabel:
        EnregistreLesLogPrg("ERREUR", Me.Name & "MinuterieAff_Tick - Erreur suivante : " & Err.Description & " - Redémarrage de l'application")
        Application.Restart()

    End Sub
End Class
