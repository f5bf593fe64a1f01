Public Class Form_MessageInfo

    ''' <summary>
    ''' The form has no control box, so this button and the timer are the only ways to close it.
    ''' </summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        'Gérer un traitement d'erreur
        If PubComInterceptionErrON = True Then On Error GoTo Erreur

        Me.Close()
        Exit Sub
' Errors are caught and logged only when PubComInterceptionErrON is set. Otherwise they reach the
' caller.
Erreur:
        Call EnregistreLesLogPrg("Erreur", "Sur form " & Me.Name & ".BtnOK_Click - Erreur suivante : " & Err.Description)
    End Sub

    ''' <summary>
    ''' PubMessInfo must be filled in before the form is shown. A delay of zero waits for Valider,
    ''' and a negative delay makes Timer.Interval throw.
    ''' </summary>
    Private Sub Form_MessageInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Gérer un traitement d'erreur
        If PubComInterceptionErrON = True Then On Error GoTo Erreur

        'Mettre le titre et le message ds la form
        Me.Text = PubMessInfo.TitreMess
        Me.LabelMessage.Text = PubMessInfo.Mess

        'Si le temps d'affichage est ? alors la minuterie n'est mise en route que sur action manuelle de validation 
        If PubMessInfo.TpsAffEnMs = 0 Then
            'Tempo manuelle
        Else
            'Tempo automatique
            Me.MinuterieFormulaire.Interval = PubMessInfo.TpsAffEnMs

            'Mettre la minuterie en route => Attendre que la tempo se finisse pour aller ds l'evnt : private sub MinuterieFormulaire_Tick pour cloturer la form
            Me.MinuterieFormulaire.Enabled = True
        End If

        Exit Sub
Erreur:
        Call EnregistreLesLogPrg("Erreur", "Sur form " & Me.Name & ".Form_MessageInfo_Load - Erreur suivante : " & Err.Description)
    End Sub

    Private Sub MinuterieFormulaire_Tick(sender As Object, e As EventArgs) Handles MinuterieFormulaire.Tick
        'Gérer un traitement d'erreur
        If PubComInterceptionErrON = True Then On Error GoTo Erreur

        'Fermer la page MessageBox si on est arrivé ici sans appui sur Valider par l'utilisateur
        Me.Close()

        Exit Sub
Erreur:
        Call EnregistreLesLogPrg("Erreur", "Sur form " & Me.Name & ".MinuterieFormulaire_Tick - Erreur suivante : " & Err.Description)
    End Sub

End Class
