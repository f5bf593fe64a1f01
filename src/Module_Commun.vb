Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Routines, variables et structures communes à tous les modules et formulaires de l'application.
''' </summary>
Public Module Module_Commun

    ''' <summary>
    ''' True arme les interceptions d'erreur (On Error GoTo); False = mode débogage.
    ''' </summary>
    Public PubComInterceptionErrON As Boolean
    Public Const pVrai As Boolean = True
    Public Const pFaux As Boolean = False
    ''' <summary>
    ''' Dernière version publiée de l'application : "" tant qu'elle n'est pas connue, "VersionAbsente" si introuvable.
    ''' </summary>
    Public PubVAppRet As String = ""

    ''' <summary>
    ''' Une table ou une requête ouverte : la DataTable, son adaptateur, le DataSet qui la porte et l'enregistrement en cours.
    ''' Structure (copie par valeur) : les modules se la passent, ou passent ses membres, ByRef.
    ''' </summary>
    Public Structure GestionTableAccess
        Public NomTable As String
        Public Table As DataTable
        Public Adaptateur As OleDbDataAdapter
        Public DataSetRetour As DataSet
        Public Enr As DataRow
    End Structure

    '*************************************************************************************
    'Valeurs
    '*************************************************************************************
    ''' <summary>Nombre d'une valeur de base ou du registre; Nothing, Null, vide ou non numérique donnent 0.</summary>
    Public Function TestVide1(ByVal Valeur As Object) As Double
        If IsNothing(Valeur) OrElse IsDBNull(Valeur) OrElse Not IsNumeric(Valeur) Then Return 0
        Return CDbl(Valeur)
    End Function

    ''' <summary>Texte d'une valeur de base ou du registre; Nothing ou Null donnent "".</summary>
    Public Function TestVide2(ByVal Valeur As Object) As String
        If IsNothing(Valeur) OrElse IsDBNull(Valeur) Then Return ""
        Return CStr(Valeur)
    End Function

    ''' <summary>Entier d'une valeur de base ou du registre; Nothing, Null, vide ou non numérique donnent 0.</summary>
    Public Function TestVideL(ByVal Valeur As Object) As Long
        If IsNothing(Valeur) OrElse IsDBNull(Valeur) OrElse Not IsNumeric(Valeur) Then Return 0
        Return CLng(Valeur)
    End Function

    ''' <summary>Date ou heure ("HH:mm") d'une valeur de base; Nothing, Null ou vide donnent 00:00 (heure non définie).</summary>
    Public Function TestVideDate(ByVal Valeur As Object) As Date
        If IsNothing(Valeur) OrElse IsDBNull(Valeur) OrElse Not IsDate(Valeur) Then Return Date.MinValue
        Return CDate(Valeur)
    End Function

    ''' <summary>
    ''' Texte d'une valeur sans changer la casse. SupEspaces ôte les espaces autour du texte,
    ''' SupCtrl ôte aussi les retours à la ligne et tabulations qui l'entourent (valeurs XML indentées).
    ''' </summary>
    Public Function Dimen(ByVal Texte As Object, Optional ByVal SupEspaces As Boolean = True, Optional ByVal SupCtrl As Boolean = True) As String
        Dim Resultat As String = TestVide2(Texte)
        If SupCtrl Then Resultat = Resultat.Trim(" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab)
        If SupEspaces Then Resultat = Trim(Resultat)
        Return Resultat
    End Function

    '*************************************************************************************
    'Dates
    '*************************************************************************************
    Public Function RenvoiNbSeconde(ByVal DateDebut As Object, ByVal DateFin As Object) As Long
        Return DateDiff(DateInterval.Second, CDate(DateDebut), CDate(DateFin))
    End Function

    ''' <summary>Numéro de semaine (1 à 53), semaine commençant le lundi, première semaine de 4 jours.</summary>
    Public Function DefiniNoSemaine(ByVal LaDate As Object) As Integer
        Return DatePart(DateInterval.WeekOfYear, CDate(LaDate), FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays)
    End Function

    '*************************************************************************************
    'Fichiers
    '*************************************************************************************
    ''' <summary>
    ''' Dossier d'un chemin complet (sans "\" final); NomFichier reçoit le nom avec son extension, Extension l'extension sans le point.
    ''' </summary>
    Public Function RenvoiDossierPourUnCheminFichierComplet(ByVal CheminComplet As String, ByRef NomFichier As String, ByRef Extension As String) As String
        If String.IsNullOrEmpty(CheminComplet) Then Return ""
        Dim PosSep As Integer = Math.Max(InStrRev(CheminComplet, "\"), InStrRev(CheminComplet, "/"))
        NomFichier = Mid(CheminComplet, PosSep + 1)
        Dim PosPoint As Integer = InStrRev(NomFichier, ".")
        Extension = If(PosPoint > 0, Mid(NomFichier, PosPoint + 1), "")
        Return If(PosSep > 0, Left(CheminComplet, PosSep - 1), "")
    End Function

    Public Function RenvoiCheminEtNomFichier(ByVal Dossier As String, ByVal NomFichier As String) As String
        If Right(Dossier, 1) = "\" Then Return Dossier & NomFichier
        Return Dossier & "\" & NomFichier
    End Function

    ''' <summary>True si le fichier ne peut pas être ouvert en exclusif (encore en cours d'écriture).</summary>
    Public Function VerifieSiFichierEnCourUtil(ByVal CheminFichier As String) As Boolean
        Try
            Using Flux As New FileStream(CheminFichier, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
            Return False
        Catch Ex As IOException
            Return True
        End Try
    End Function

    Public Sub PauseEnSeconde(ByVal NbSecondes As Double)
        Threading.Thread.Sleep(CInt(NbSecondes * 1000))
    End Sub

    Public Function ConvertirTexteEnHTML(ByVal Texte As String) As String
        Return System.Web.HttpUtility.HtmlEncode(Texte)
    End Function

    '*************************************************************************************
    'Messages, suivi et erreurs
    '*************************************************************************************
    Public Function BoiteMessageVELDANIA(ByVal Message As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Titre As String = "") As MsgBoxResult
        Return MsgBox(Message, Style, Titre)
    End Function

    ''' <summary>Affiche Form_MessageInfo, qui se ferme seul après TpsAffEnMs millisecondes (0 = attend Valider).</summary>
    Public Sub MsgBoxVELDANIAGestionTRS(ByVal Titre As String, ByVal Message As String, ByVal TpsAffEnMs As Integer)
        PubMessInfo.TitreMess = Titre
        PubMessInfo.Mess = Message
        PubMessInfo.TpsAffEnMs = TpsAffEnMs
        Using FormMessage As New Form_MessageInfo
            FormMessage.ShowDialog()
        End Using
    End Sub

    ''' <summary>Trace de suivi de l'application (écouteurs System.Diagnostics.Trace); appelée aussi du thread de réception.</summary>
    Public Sub SuiviAppliVELDANIARoutine22(ByVal Origine As String, ByVal Message As String)
        Trace.WriteLine(Format(Now, "dd/MM/yyyy HH:mm:ss") & "|" & Origine & "|" & Message)
    End Sub

    ''' <summary>Message d'erreur standard : journal du programme, et boîte de message si AfficherON.</summary>
    Public Sub PubComMessErrStandard24(ByVal Origine As String, ByVal ErrObj As ErrObject, ByVal AfficherON As Boolean)
        EnregistreLesLogPrg("ERREUR", Origine & " - Erreur " & ErrObj.Number & " : " & ErrObj.Description)
        If AfficherON Then BoiteMessageVELDANIA(Origine & vbCrLf & ErrObj.Description, MsgBoxStyle.Critical, "ERREUR")
    End Sub

    '*************************************************************************************
    'Base de données Access
    '*************************************************************************************
    ''' <summary>
    ''' Ouvre la base Access avec le compte et le fichier de groupe de travail (System.Mdw) donnés.
    ''' Un fournisseur non inscrit sur l'ordinateur remonte à l'appelant; toute autre erreur renvoie False avec MessErreur.
    ''' </summary>
    Public Function OuvreBaseDeDonneeAccess(ByVal CheminEtNomBDD As String, ByVal Utilisateur As String, ByVal MotDePasse As String, ByVal CheminEtNomSystemMdw As String, ByRef Connexion As OleDbConnection, ByVal ExclusifON As Boolean, ByRef MessErreur As String) As Boolean
        Dim Fournisseur As String = If(String.IsNullOrEmpty(PubProviderAccess), "Microsoft.ACE.OLEDB.12.0", PubProviderAccess)
        Try
            Connexion = New OleDbConnection("Provider=" & Fournisseur & ";Data Source=" & CheminEtNomBDD & ";User ID=" & Utilisateur & ";Password=" & MotDePasse & ";Jet OLEDB:System database=" & CheminEtNomSystemMdw & If(ExclusifON, ";Mode=Share Exclusive", ""))
            Connexion.Open()
            Return True
        Catch Ex As Exception When InStr(Ex.Message, "inscrit") = 0
            MessErreur = Ex.Message
            EnregistreLesLogPrg("ERREUR", "OuvreBaseDeDonneeAccess - " & CheminEtNomBDD & " : " & Ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Remplit Table avec la requête SQL, ou toute la table NomTable si SQL est vide; Adaptateur et DataSetRetour
    ''' restent liés à la table pour les mises à jour.
    ''' </summary>
    Public Function OuvertureTableOuRequeteAccess(ByVal NomTable As String, ByVal Connexion As OleDbConnection, ByRef Table As DataTable, ByRef Adaptateur As OleDbDataAdapter, ByRef DataSetRetour As DataSet, ByVal SQL As String) As Boolean
        Try
            If String.IsNullOrEmpty(SQL) Then SQL = "SELECT * FROM [" & NomTable & "]"
            Adaptateur = New OleDbDataAdapter(SQL, Connexion)
            DataSetRetour = New DataSet
            Adaptateur.Fill(DataSetRetour, NomTable)
            Table = DataSetRetour.Tables(NomTable)
            Return True
        Catch Ex As Exception
            EnregistreLesLogPrg("ERREUR", "Impossible d'ouvrir la table " & NomTable & " : " & Ex.Message)
            Return False
        End Try
    End Function

    Public Function OuvertureTableOuRequeteAccess2016(ByVal Connexion As OleDbConnection, ByRef Tb As GestionTableAccess, ByVal SQL As String) As Boolean
        Return OuvertureTableOuRequeteAccess(Tb.NomTable, Connexion, Tb.Table, Tb.Adaptateur, Tb.DataSetRetour, SQL)
    End Function

End Module
