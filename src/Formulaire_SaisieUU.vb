''' <summary>
''' Passes text through the shared Module_Aide.PubTxtDiff: on load it shows the caller's prompt and
''' clears it, and pressing Enter stores the typed value there and closes.
''' </summary>
Public Class Formulaire_SaisieUU

    Private Sub Formulaire_SaisieUU_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelEntreeValeur.Text = Module_Aide.PubTxtDiff
        ' If the form closes without Enter, PubTxtDiff stays empty.
        Module_Aide.PubTxtDiff = ""
    End Sub

    Private Sub TextBoxValeur_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxValeur.KeyDown
        If e.KeyCode = Keys.Enter Then
            Module_Aide.PubTxtDiff = TextBoxValeur.Text
            Me.Close()
        End If
    End Sub
End Class
