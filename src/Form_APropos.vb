''' <summary>
''' Fills the "about" form when it loads: a version label, a licence and update-status text, and a
''' text showing how long the application has been running. The licence text comes from the shared
''' PubParamLicEtVersTRS settings, and the update status from the PubVAppRet string. The uptime is
''' built from the start time DateHeureDemApp. That time is split into days, hours and minutes by
''' advancing a local copy after each unit.
''' </summary>
Public Class Form_APropos

    Private Sub Form_APropos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim LicTmp As String
        Dim SuiviApp As String
        Dim DateHeureDemAppTmp As Date
        Dim NbJ As Long
        Dim NbHeur As Long
        Dim NbMin As Long

        ' The error handler is installed only when this flag is set; otherwise errors leave the
        ' handler.
        If PubComInterceptionErrON = True Then
            On Error GoTo ErrProc
        End If

        Version.Text = "Version " & PubParamLicEtVersTRS.NoVersionTRS

        ' Demo mode takes precedence, so the licence number and box count are not shown then.
        If PubParamLicEtVersTRS.DemoON = True Then
            LicTmp = "Licence de démo " & vbCrLf & "1 boîtier seulement!"
        Else
            If PubParamLicEtVersTRS.NbLicBoitDispo = 1 Then
                LicTmp = "Licence n° " & PubParamLicEtVersTRS.NoLicenceTRS & vbCrLf & "Pour 1 boîtier"
            Else
                LicTmp = "Licence n° " & PubParamLicEtVersTRS.NoLicenceTRS & vbCrLf & "Pour " & Format(PubParamLicEtVersTRS.NbLicBoitDispo, "0") & " boîtiers"
            End If
        End If

        ' An empty PubVAppRet or "VersionAbsente" adds no update line; otherwise it is compared as
        ' text with the running version.
        If String.IsNullOrEmpty(PubVAppRet) = False Then
            If PubVAppRet <> "VersionAbsente" Then
                If PubParamLicEtVersTRS.NoVersionTRS <> PubVAppRet Then
                    LicTmp = LicTmp & vbCrLf & "Version actuelle : " & PubVAppRet
                    LicTmp = LicTmp & vbCrLf & "Vous pouvez télécharger la mise à jour sur le site editeur.example"
                Else
                    LicTmp = LicTmp & vbCrLf & "Vous avez la dernière version"
                End If
            End If
        End If

        LabelNoLicenceGestionTRS.Text = LicTmp

        SuiviApp = ""

        DateHeureDemAppTmp = DateHeureDemApp

        NbJ = DateDiff(DateInterval.Day, DateHeureDemAppTmp, Now)
        If NbJ >= 1 Then
            If NbJ = 1 Then
                SuiviApp = "Un jour"
            Else
                SuiviApp = Format(NbJ, "0") & " jours"
            End If
            ' Advancing the copy by the whole days makes the hour count below only the remainder,
            ' e.g. 2 days 3 h 5 min gives "2 jours 3 heures 5 minutes".
            DateHeureDemAppTmp = DateAdd(DateInterval.Day, NbJ, DateHeureDemAppTmp)
        End If

        NbHeur = DateDiff(DateInterval.Hour, DateHeureDemAppTmp, Now)

        ' Zero hours are omitted.
        If NbHeur <> 0 Then
            If NbHeur = 1 Then
                If SuiviApp = "" Then
                    SuiviApp = "Une heure"
                Else
                    SuiviApp = SuiviApp & " une heure"
                End If
            Else
                If SuiviApp = "" Then
                    SuiviApp = Format(NbHeur, "0") & " heures"
                Else
                    SuiviApp = SuiviApp & " " & Format(NbHeur, "0") & " heures"
                End If
            End If
            DateHeureDemAppTmp = DateAdd(DateInterval.Hour, NbHeur, DateHeureDemAppTmp)
        End If

        NbMin = DateDiff(DateInterval.Minute, DateHeureDemAppTmp, Now)

        ' Minutes are always appended, so a run shorter than a minute reads "0 minutes".
        If NbMin = 1 Then
            If SuiviApp = "" Then
                SuiviApp = "Une minute"
            Else
                SuiviApp = SuiviApp & " une minute"
            End If
        Else
            If SuiviApp = "" Then
                SuiviApp = Format(NbMin, "0") & " minutes"
            Else
                SuiviApp = SuiviApp & " " & Format(NbMin, "0") & " minutes"
            End If
        End If

        ' The original start time is used here, not the advanced copy.
        SuiviApp = "Application démarrée le " & Format(DateHeureDemApp, "dddd dd/MM/yyyy") & " à " & Format(DateHeureDemApp, "HH:mm:ss") & vbCrLf & "Soit " & SuiviApp

        TextBoxSuiviApp.Text = SuiviApp

        Exit Sub

' Any error only replaces the version label; fields already set are kept.
ErrProc:
        Version.Text = "Version en cours de développement"
        Exit Sub

    End Sub

End Class
