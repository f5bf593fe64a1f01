Option Strict On
Option Explicit On

Namespace My

    'Démarrage de l'application : l'instance par défaut de Formulaire_SuiviTRS est le formulaire principal,
    'les modules pilotent sa Minuterie à travers cette même instance.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.GESTION_TRS_VELDANIA_2016.Formulaire_SuiviTRS
        End Sub
    End Class
End Namespace
