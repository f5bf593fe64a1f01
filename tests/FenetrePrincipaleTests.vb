''' <summary>
''' Calls the main form's tray handlers in turn on the running program, and checks in the journal
''' that each call shows or hides the window. Only the handler is switched between steps.
''' </summary>
Public Class FenetrePrincipaleTests
    <Fact>
    Public Sub AgrandirPuisReduire_MontreEtCacheLaFenetreAChaqueFois()
        Dim Essai As New Pilotage
        Essai.Demarrer({"Form_MessageInfo|clic=BtnOK"}, Essai.Installee())
        Assert.True(Essai.AttendreJournal("pret"))
        ' The window starts hidden in the tray; AGRANDIR shows it, REDUIRE hides it again.
        For Each Gestionnaire As String In {"ElementMenuAgrandir_Click", "BoutonReduireApplication_Click", "ElementMenuAgrandir_Click", "BoutonReduireApplication_Click", "ElementMenuAgrandir_Click"}
            ' The handler is posted to the form. Its visibility is therefore read in a separate
            ' command, which Pilote picks up on a later timer tick after the posted call.
            Essai.Commande("Formulaire_SuiviTRS." & Gestionnaire)
            Essai.Commande("visible=Formulaire_SuiviTRS")
        Next
        ' Quitting goes through the form's own button, so Attendre, not Quitter, waits for the
        ' processes to end.
        Essai.Commande("Formulaire_SuiviTRS.BoutonQuitterApplication_Click")
        Dim Journal As String = Essai.Attendre()
        ' Each visible= action journals "time|visible|Formulaire_SuiviTRS|True". The last field of
        ' the five such lines must alternate in command order.
        Assert.Equal({"True", "False", "True", "False", "True"}, Journal.Split({vbLf}, StringSplitOptions.None).Where(Function(Ligne) Ligne.Contains("|visible|")).Select(Function(Ligne) Ligne.Split("|"c).Last()))
    End Sub
End Class
