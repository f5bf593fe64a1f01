Imports System.Data.OleDb

Public Class Form_OutilSysteme

    ''' <summary>
    ''' Stays Nothing until a button is first pressed. VB treats Nothing as equal to "", so a
    ''' press asks for the address until one is given, which is then kept while the form is open.
    ''' </summary>
    Private AdIpBoitTest As String

    Private Sub BoutonFermer_Click(sender As Object, e As EventArgs) Handles BoutonFermer.Click
        Me.Close()
    End Sub

    Private Sub BoutonRecalPointRecap_Click(sender As Object, e As EventArgs) Handles BoutonRecalPointRecap.Click
        'Gérer un traitement d'erreur
        If PubComInterceptionErrON = True Then On Error GoTo Erreur

        'Demander a l'utilisateur mot de passe pour lancer l'operation
        Dim MotPasse As String = "TRS" & Format(Now, "yyMMdd")
        ' The password is "TRS" followed by today's date as yyMMdd, so it changes every day.
        ' Cancel returns an empty string and is refused.
        If InputBox("Merci de donner le mot de passe pour utiliser cette fonction" & vbCrLf & vbCrLf & "ATTENTION, CETTE ACTION VA DURER TRES LONGTEMPS!!!!" & vbCrLf, "OBLIGATOIRE") <> MotPasse Then
            MsgBox("Mot de passe incorrect!", vbExclamation, "DESOLE")
            Exit Sub
        End If

        'Arreter la gestion
        Call ArretGestionTRS()

        'Charger la base temporaire (c'est celle utilisee pendant toute la gestion)
        Dim MaBaseTemp As String = RenvoiCheminEtNomFichier(RenvoiDossierPourUnCheminFichierComplet(PubCheminEtNomBaseDeDonneeTRS, "", ""), "System.Mdw")
        Dim MaBddAccess As OleDbConnection = Nothing
        If OuvreBaseDeDonneeAccess(PubCheminEtNomBaseDeDonneeTRS, "GestionnaireBDD", "MOT_DE_PASSE_BDD", MaBaseTemp, MaBddAccess, False, "") = False Then
            'Message d'erreur
            MsgBox("Impossible d'ouvrir la base de données" & PubCheminEtNomBaseDeDonneeTRS, MsgBoxStyle.Critical, "ERREUR")
            ' Management has already been stopped at this point: the application restarts to resume it.
            Application.Restart()
            Exit Sub
        End If

        'Supprimer le contenu des tables RECAP
        Call BDDAccessExecuteRequeteAction("DELETE Table_PointageTRSRecap.CodeMachine FROM Table_PointageTRSRecap;", MaBddAccess)
        ' Both RECAP tables are emptied before the rebuild. PointageTRSRecapCreation gets the
        ' workgroup file path, not this connection.
        Call BDDAccessExecuteRequeteAction("DELETE Table_PointageTRSCodeTRS.CompteurInfo FROM Table_PointageTRSCodeTRS;", MaBddAccess)
        MaBddAccess.Close()

        'Creer les nouvelles tables de recap
        If PointageTRSRecapCreation(MaBaseTemp) = False Then
            ' A failed rebuild is reported, but the application still exits below.
            MsgBox("Problème dans la création des tables RECAP", MsgBoxStyle.Critical, "ERREUR")
        End If

        'Message
        MsgBox("Opération terminée, merci de redémarrer l'application TRS", MsgBoxStyle.Exclamation, "OPERATION TERMINEE")

        'Killer l'appli
        Application.Exit()

        Exit Sub
Erreur:
        MsgBox(Err.Description, MsgBoxStyle.Critical, Me.Name & ".BoutonRecalPointRecap_Click")

    End Sub

    Private Sub BtnAllume_Click(sender As Object, e As EventArgs) Handles BtnAllume.Click
        If AdIpBoitTest = "" Then AdIpBoitTest = InputBox("Merci d'entrer l'adresse IP du boitier")

        EnvoiMessageUDP(AdIpBoitTest, 8801, "1")
    End Sub

    Private Sub BtnEteint_Click(sender As Object, e As EventArgs) Handles BtnEteint.Click
        If AdIpBoitTest = "" Then AdIpBoitTest = InputBox("Merci d'entrer l'adresse IP du boitier")

        EnvoiMessageUDP(AdIpBoitTest, 8801, "6")
    End Sub

End Class
