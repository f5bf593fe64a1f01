Imports System.Data.OleDb
Imports System.IO
Imports System.Math


Partial Module Module_GestionTRS


#Region "LOG PRIORITAIRE (ERREURS, LANCEMENT, INFOS ...)"

    ''' <summary>
    ''' Permet d'enregistrer dans un fichier log prg (pas un log ETAT) tout type de message
    ''' non long potentiellement (Cf pub)
    ''' </summary>
    ''' <param name="TypeMessage">ERREUR, INFO ...</param>
    ''' <param name="Message">Le Message à enregistrer dans les LOG</param>
    ''' <remarks>Variable Globales
    ''' -PubNomFicLogPRG
    '''</remarks>
    Public Sub EnregistreLesLogPrg(TypeMessage As String, Message As String)
        ' The error trap is armed only when PubComInterceptionErrON is set; otherwise any IO
        ' exception reaches the caller, and ProblemeCheminON stays unchanged.
        If PubComInterceptionErrON Then
            On Error GoTo PROBLEME
        End If
        Dim Ligne As String = ""
        Dim Dossier As String
        Dim CheminStruct As String
        Dim Extension As String = ""
        Dim FichierDeLog As StreamWriter

        ' Renvoi juste le chemin
        ' Aucun controle d'existance
        Dossier = RenvoiDossierPourUnCheminFichierComplet(PubCheminEtNomBaseDeDonneeTRS, Ligne, Extension)

        ' Vérification du chemin, pas vraiment de l'Existance
        If String.IsNullOrEmpty(Dossier) Then
            ' An empty folder returns silently, with no message and ProblemeCheminON left as it
            ' was.
            Exit Sub
        End If

        'Vérifie si le chemoin se termine par "\"
        If Right(Dossier, 1) = "\" Then
            ' Both branches give the same layout, for example "D:\TRS" or "D:\TRS\" becomes
            ' "D:\TRS\LOGS\yy\MM\".
            CheminStruct = Dossier & "LOGS\" & Format(Now, "yy") & "\" & Format(Now, "MM") & "\"
        Else
            CheminStruct = Dossier & "\LOGS\" & Format(Now, "yy") & "\" & Format(Now, "MM") & "\"
        End If

        ' Si le chemin existe déjà, il ne fait rien en cas d'erreur
        If Not Directory.Exists(CheminStruct) Then
            Directory.CreateDirectory(CheminStruct)
        End If

        ' Nom du fichier LOG
        PubNomFicLogPRG = CheminStruct & "SuiviAppTRS" & Format(Now, "yyMM") & ".Log"

        ' Ecriture dans le fichier log
        FichierDeLog = New StreamWriter(PubNomFicLogPRG, True)
        ' Fields are separated by "|", so a "|" inside Message reads as an extra field.
        Ligne = Format(Now, "dd/MM/yyyy HH:mm:ss") & "|" & TypeMessage & "|" & Message
        FichierDeLog.WriteLine(Ligne)

        FichierDeLog.Close()

        Exit Sub

PROBLEME:
        ' This flag is set to True only by the two log routines, and never reset.
        ProblemeCheminON = True
        MsgBox("Module_GestionTRS.EnregistreLesLogPrg : Problème d'enregistrement des LOG, vérifier les chemins vers la base de données", MsgBoxStyle.Critical, "ERREUR")
        Exit Sub
    End Sub



    ''' <summary>
    ''' Enregistre un message dans le fichier log de suivi du jour (global),
    ''' puis dans le fichier log de suivi du jour propre au code machine s'il est renseigné
    ''' </summary>
    ''' <param name="CodeMac">Code machine (facultatif)</param>
    ''' <param name="TypeMessage">ERREUR, INFO ...</param>
    ''' <param name="Message">Le Message à enregistrer dans les LOG</param>
    ''' <remarks>Variable globale :
    ''' -PubCheminEtNomBaseDeDonneeTRS
    ''' </remarks>
    Public Sub EnregistreLesLogSuiviJour(CodeMac As String, TypeMessage As String, Message As String)
        If PubComInterceptionErrON Then
            On Error GoTo PROBLEME
        End If
        Dim Ligne As String = ""
        Dim Dossier As String
        Dim CheminStruct As String
        Dim Extension As String = ""
        Dim FichierDeLog As StreamWriter

        ' Renvoi juste le chemin
        ' Aucun controle d'existance
        Dossier = RenvoiDossierPourUnCheminFichierComplet(PubCheminEtNomBaseDeDonneeTRS, Ligne, Extension)

        ' Vérification du chemin, pas vraiment de l'Existance
        If String.IsNullOrEmpty(Dossier) Then
            Exit Sub
        End If

        'Vérifie si le chemoin se termine par "\"
        If Right(Dossier, 1) = "\" Then
            CheminStruct = Dossier & "LOGS\" & Format(Now, "yy") & "\" & Format(Now, "MM") & "\"
        Else
            CheminStruct = Dossier & "\LOGS\" & Format(Now, "yy") & "\" & Format(Now, "MM") & "\"
        End If

        ' Création du chemin si il n'existe pas
        If Not Directory.Exists(CheminStruct) Then
            Directory.CreateDirectory(CheminStruct)
        End If

        ' Nom du fichier LOG
        PubNomFicLogJPRGGlob = CheminStruct & "SuiviJour" & Format(Now, "yyyyMMdd") & ".Log"

        ' Ecriture dans le fichier log pour du global
        FichierDeLog = New StreamWriter(PubNomFicLogJPRGGlob, True)
        Ligne = Format(Now, "dd/MM/yyyy HH:mm:ss") & "|" & TypeMessage & "|" & Message
        FichierDeLog.WriteLine(Ligne)
        FichierDeLog.Close()

        ' vérification du code Mac pour gérer les LOGS par code mac
        If String.IsNullOrEmpty(CodeMac) Then Exit Sub
        ' Each machine gets a subfolder of the monthly folder, holding a daily file with the same
        ' name as the global one.
        CheminStruct = CheminStruct & CodeMac & "\"
        If Not Directory.Exists(CheminStruct) Then
            Directory.CreateDirectory(CheminStruct)
        End If

        PubNomFicLogJPRGMac = CheminStruct & "SuiviJour" & Format(Now, "yyyyMMdd") & ".Log"
        ' Ecriture dans le fichier log pour du codemac
        FichierDeLog = New StreamWriter(PubNomFicLogJPRGMac, True)
        Ligne = Format(Now, "dd/MM/yyyy HH:mm:ss") & "|" & TypeMessage & "|" & Message
        FichierDeLog.WriteLine(Ligne)
        FichierDeLog.Close()

        Exit Sub

PROBLEME:
        ProblemeCheminON = True
        MsgBox("Module_GestionTRS.EnregistreLesLogSuiviJour : Problème d'enregistrement des LOG, vérifier les chemins vers la base de données", MsgBoxStyle.Critical, "ERREUR")
        Exit Sub
    End Sub

#End Region


End Module
