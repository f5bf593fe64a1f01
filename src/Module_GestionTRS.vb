Imports System.Data.OleDb
Partial Module Module_GestionTRS


    Private DebugNoMacSuivi As Integer
    Public ExecuterMinuteriePrinON As Boolean

    Public DateHeureDemApp As DateTime
    Public PubNomFicLogPRG As String

    Public PubNomFicLogJPRGMac As String
    Public PubNomFicLogJPRGGlob As String
    Public PubNomClefParamTRS As String
    Public PubCheminEtNomBaseDeDonneeTRS As String
    Public Const PubCheminEtNomBaseDeDonneeTRSClef As String = "CheminEnNomBDDTrs"
    Public PubConnexionBDD As OleDbConnection
    ''' <summary>
    ''' Open rows of Table_PointageTRS (DateHeureFin Null) on PubConnexionBDD, indexed by LsMachine().CptPointDynamique.
    ''' </summary>
    Public PubBDDTable As GestionTableAccess
    ''' <summary>
    ''' Table_SuiviCpt01, where sensor values are added.
    ''' </summary>
    Public PubBDDTableRecap As GestionTableAccess
    Public PubProviderAccess As String
    Public Const PubProviderAccessClef As String = "ProviderAccess"
    Public DossierEchangeInfoGPAFC As String

    Public Const DossierEchangeInfoGPAFCClef As String = "DossierEchangeGPSuiviTRS"
    Public WithEvents ObservateurFichierEchangeGPAO As New System.IO.FileSystemWatcher

    Public DossierEchangeTabletteTRS As String
    Public Const DossierEchangeTabletteTRSClef As String = "DossierEchangeTabletteTRS"
    Public CodeTRSTravail As String
    Public Const CodeTRSTravailClef As String = "CodeTRSTravail"
    Public CodeTRSArret As String
    Public Const CodeTRSArretClef As String = "CodeTRSArret"
    Public CodeTRSArretNormal As String
    Public Const CodeTRSArretNormalClef As String = "CodeTRSArretNormal"
    Public CodeTRSReglage As String
    Public Const CodeTRSReglageClef As String = "CodeTRSReglage"
    Public PubParamTpsTRSRec01 As String
    Public Const PubParamTpsTRSRec01Clef As String = "ParamTpsTRSRec01"
    Public PubLsCodeTRSRec01() As String
    Public PubNbCodeTRSRec01 As Byte
    Public PubParamCodeTRSFinProd As String
    Public Const PubParamCodeTRSFinProdClef As String = "ParamCodeTRSFinProd"
    Public PubLsCodeTRSFinProd() As String 'Liste des codes TRS de fin de production
    Public PubNbCodeTRSFinProd As Byte

    Public PreRensCodeArretON As Boolean
    Public Const PreRensCodeArretONClef As String = "PreRensCodeArretON"
    Public PubChgtCTrsArrReglON As Boolean
    Public Const PubChgtCTrsArrReglONClef As String = "ChgtCTrsArrReglON"


    'Interdit aux opérateurs de changer le code TRS d'un arrêt ou d'un réglage, si ce dernier est lié à un OF, qui est passé à un autre transfert machine pour poursuivre  la production
    Public PubChgtCTrsLieOFRepOfPrec As Boolean
    Public Const PubChgtCTrsLieOFRepOfPrecClef As String = "ChgtCTrsLieOFRepOfPrec"
    Public PubBloqFicChgtCTRSPasCorOP As Boolean
    Public Const PubBloqFicChgtCTRSPasCorOPClef As String = "BloqFicChgtCTRSPasCorOP"
    Public PubEnrLogComON As Boolean
    Public Const PubEnrLogComONClef As String = "EnrLogComON"
    Public PubNbPceApBloqPassDPROD As Byte
    Public Const PubNbPceApBloqPassDPRODClef As String = "NbPceApBloqPassDPROD"

    Public HeureCompactageBase As Short
    Public Const HeureCompactageBaseClef As String = "HeureCompactageBase"
    Public CompactageLundiON As Boolean
    Public Const CompactageLundiONClef As String = "CompactageLundiON"
    Public CompactageMardiON As Boolean
    Public Const CompactageMardiONClef As String = "CompactageMardiON"
    Public CompactageMercrediON As Boolean
    Public Const CompactageMercrediONClef As String = "CompactageMercrediON"
    Public CompactageJeudiON As Boolean
    Public Const CompactageJeudiONClef As String = "CompactageJeudiON"
    Public CompactageVendrediON As Boolean
    Public Const CompactageVendrediONClef As String = "CompactageVendrediON"
    Public CompactageSamediON As Boolean
    Public Const CompactageSamediONClef As String = "CompactageSamediON"
    Public CompactageDimancheON As Boolean
    Public Const CompactageDimancheONClef As String = "CompactageDimancheON"
    Public LigneCommandeCompactage As String
    Public Const LigneCommandeCompactageClef As String = "LigneCommandeCompactage"
    Public DateHeureDernierCompactage As DateTime  'Date de compactage de la base de données
    Public Const DateHeureDernierCompactageClef As String = "DateHeureDernierCompactage"
    Public GererCodeTRSAvtArret As Boolean
    Public Const GererCodeTRSAvtArretClef As String = "GererCodeTRSAvtArret"
    Public CompactageDemandeON As Boolean
    Public Const CompactageDemandeONClef As String = "CompactageDemandeON"
    Public AdresseIPRedirectionPub As String 'Redirection des messages sur l'adresse suivante
    Public Const AdresseIPRedirectionClef As String = "AdresseIPRedirection"
    Public PubHeureArret01 As Byte
    Public Const PubHeureArret01Clef As String = "HeureArret01"
    Public PubHeureArret02 As Byte
    Public Const PubHeureArret02Clef As String = "HeureArret02"
    Public PubHeureArret03 As Byte
    Public Const PubHeureArret03Clef As String = "HeureArret03"
    Public ValeurBarreProgres As Double
    Public CptPointageMax As Long
    Public PubCptPointDynamiqueMax As Long
    Public BaseDeDonneeOuverteON As Boolean
    Public NoDeSocketUDP As Integer 'Contient le numéro du socket UDP pour communiquer avec le FRAMEWORK de l'ESP32
    Public Const NoDeSocketUDPClef As String = "NoDeSocketUDP"
    Public ProblemeCheminON As Boolean
    Public ClientDeReceptionUDP As System.Net.Sockets.UdpClient
    Public ClientDeReceptionUDPOuvertON As Boolean
    Public ThreadDeReception As System.Threading.Thread
    Public ThreadDeReceptionOuvertON As Boolean
    Public TexteRecu As String 'Contient le message récu dans le thread de carte UDP
    Public SortiePrgEnCourON As Boolean 'Contient TRUE si la sortie du programme est en cours
    Public NouvelleDonneeON As Boolean
    Public PointIPDistant As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)

    Public PubRedemAppliTRSON As Boolean
    Public PubSuiviComEnCour As Byte 'Indique s'il y a un suivi de communication en cour et sur quel machine
    Public PubFormSuiviComEnCour As Form_SuiviComFiltre
    Public PubPileMessSuivi As New Queue
    Public PubLsMessSuivi() As PubMessUDPSuivi
    Public PubNbMessSuivi As Integer
    Public ModHTMLMac As ModFicHTML
    Public NbAtHTML As Byte
    Public LsAtHTML() As ModFicHTML
    Public DonneeGPouERP() As TypeDonneeGPouERP
    Public NbDonneeGPouERP As Integer
    ''' <summary>
    ''' One-based send list. Slots with LigneDispoON True are free for reuse.
    ''' </summary>
    Public NbMessageUDPEnvoi As Short
    Public LsMessageUDPEnvoi() As MessageUDPEnvoi

    ''' <summary>
    ''' Une ligne de la liste d'envoi UDP vers les boîtiers (LigneDispoON True = ligne libre).
    ''' </summary>
    Public Structure MessageUDPEnvoi
        Public LigneDispoON As Boolean
        Public AdresseIP As String
        Public NoPortUdp As Short
        Public NoRelais As Byte
        Public NbEssaiEnvoi As Integer
        Public NbEssaiEnvoiMax As Integer
        Public CodeMachine As String
        Public Action As String
        Public Message As String
    End Structure

    ''' <summary>
    ''' Un message reçu, affiché par le suivi des communications.
    ''' </summary>
    Public Structure PubMessUDPSuivi
        Public Message As String
        Public DateHeureMessageVu As Date
        Public AdresseIP As String
    End Structure

    ''' <summary>
    ''' Un modèle HTML (entête et fin de fichier) et, pour une page d'atelier, le fichier produit et ses machines.
    ''' </summary>
    Public Structure ModFicHTML
        Public ExisteOn As Boolean
        Public EnteteFic As String
        Public FinFic As String
        Public CheminEtNomFicHTML As String
        Public NoTxtAffTab As Byte
        Public NbMac As Byte
        Public LsMac() As MacFicHTML
    End Structure

    Public Structure MacFicHTML
        Public CodeMac As String
    End Structure

    ''' <summary>
    ''' Données d'un OF et de son opération lues dans l'ERP (cache DonneeGPouERP).
    ''' </summary>
    Public Structure TypeDonneeGPouERP
        Public DonneeOK As Boolean
        Public CodeTypeOF As String
        Public NoOF As Integer
        Public NoOP As Integer
        Public CodeArticle As String
        Public Designation As String
        Public CodeMachineGamme As String
        Public NbPceEnMemeTps As Integer
        Public NbSecArretTRS As Integer
        Public QuantPrevOF As Long
        Public TpsCyclePrevEnS As Single
    End Structure


    Public Sub AjouteMessageUDPEnvoi(ByVal NoMachine As Short, ByVal ActionMessage As String) 'Ajoute un message UDP dans messagerie
        Dim IndexMessageChoisie As Short = 0
        ' The list is one-based, so slot 0 is never used, and NbMessageUDPEnvoi is its highest
        ' index. The first call creates slot 1 directly.
        If NbMessageUDPEnvoi = 0 Then
            NbMessageUDPEnvoi += 1
            IndexMessageChoisie = NbMessageUDPEnvoi
            ReDim Preserve LsMessageUDPEnvoi(NbMessageUDPEnvoi)

        Else
            ' A slot with LigneDispoON True is reused first. The list only grows when every slot
            ' is busy.
            For ICL01 = 1 To NbMessageUDPEnvoi
                If LsMessageUDPEnvoi(ICL01).LigneDispoON = True Then
                    IndexMessageChoisie = ICL01
                    Exit For
                End If
            Next
        End If

        If IndexMessageChoisie = 0 Then
            NbMessageUDPEnvoi += 1
            IndexMessageChoisie = NbMessageUDPEnvoi
            ReDim Preserve LsMessageUDPEnvoi(NbMessageUDPEnvoi)

        End If

        ' The slot is marked busy before it is filled, so the next call cannot pick the same slot.
        LsMessageUDPEnvoi(IndexMessageChoisie).LigneDispoON = False

        ' NoMachine must be a valid index into LsMachine. The address, port, relay and code are
        ' taken from that machine when the message is queued.
        LsMessageUDPEnvoi(IndexMessageChoisie).AdresseIP = LsMachine(NoMachine).AdresseIP
        LsMessageUDPEnvoi(IndexMessageChoisie).NoPortUdp = LsMachine(NoMachine).NoPortUdp
        LsMessageUDPEnvoi(IndexMessageChoisie).NoRelais = LsMachine(NoMachine).NoRelaisBlocage
        LsMessageUDPEnvoi(IndexMessageChoisie).NbEssaiEnvoi = 0
        ' The tick sends each message up to NbEssaiEnvoiMax + 1 times.
        LsMessageUDPEnvoi(IndexMessageChoisie).NbEssaiEnvoiMax = 2
        LsMessageUDPEnvoi(IndexMessageChoisie).CodeMachine = LsMachine(NoMachine).CodeMachine

        LsMessageUDPEnvoi(IndexMessageChoisie).Action = ActionMessage

        ' Only BLOCAGE and DEBLOCAGE map to a message code. Any other action shows an error box,
        ' and the slot stays queued all the same.
        Select Case ActionMessage

            Case "BLOCAGE"

                LsMessageUDPEnvoi(IndexMessageChoisie).Message = "1"

            Case "DEBLOCAGE"

                LsMessageUDPEnvoi(IndexMessageChoisie).Message = "6"

            Case Else

                MsgBox("Cas pas prévu!", MsgBoxStyle.Critical, "ERREUR")

        End Select

    End Sub


    Public Function ApplicationRenvoiNom() As String

        '*************************************************************************            VSTTRANS                *
        '*                                                                                                                      *
        '* Fonction  :    ApplicationRenvoiNom                                                                                  *
        '* Objet        :    Renvoie le nom de l'application en cours                                                                *
        '* Entrée        :                                                                                                                       *
        '* Sortie        :    Nom de l'application en cours                                                                          *
        '* Créé le       :    06/01/2011                                                                                                *
        '*************************************************************************

        If PubComInterceptionErrON = True Then

            On Error GoTo ErrorHandler

        End If

        ' Static keeps the name for the life of the process, so the process is only queried on the
        ' first call.
        Static PrStApplicationRenvoiNom As String = ""

        If String.IsNullOrEmpty(PrStApplicationRenvoiNom) Then

            PrStApplicationRenvoiNom = Process.GetCurrentProcess().ProcessName

        End If

        Return PrStApplicationRenvoiNom

' If an error is intercepted, the function ends without a Return and gives Nothing.
ErrorHandler:

    End Function

    Public Sub ArretGestionTRS()

        EnregistreLesLogPrg("Application", "Fermeture application demandée par l'utilisateur")

        ' The timer and the watcher are stopped first. This way no new tick or file event can
        ' start while the receive thread and the database are being closed.
        Formulaire_SuiviTRS.Minuterie.Enabled = False
        Formulaire_SuiviTRS.IconeNotification.Visible = False

        ' The watcher is only disabled when an exchange folder is configured.
        If Not String.IsNullOrEmpty(DossierEchangeInfoGPAFC) Then

            ObservateurFichierEchangeGPAO.EnableRaisingEvents = False

        End If

        PauseEnSeconde(1)

        If ThreadDeReceptionOuvertON = True Then

            ' The thread is aborted before the client is closed. Each flag is reset, so a second
            ' call skips whatever is already shut down.
            ThreadDeReception.Abort()

            ThreadDeReceptionOuvertON = False

        End If

        If ClientDeReceptionUDPOuvertON = True Then 'Il faut bien protéger cet instruction, si il y a un problème dans la ThreadDeReception, cette ligne génèrera une erreur


            ClientDeReceptionUDP.Close()

            ClientDeReceptionUDPOuvertON = False

        End If

        PauseEnSeconde(1)

        If BaseDeDonneeOuverteON = True Then

            ' The database is closed through EnregistreMessageUDPDansBDD with the "FermetureBDD"
            ' action. A False return is only reported, and the procedure still ends normally.
            If EnregistreMessageUDPDansBDD(0, "FermetureBDD", False, 0, Nothing, Nothing) = False Then

                MsgBox("Il y a eu un problème dans la fermeture de la base de donnéees!", MsgBoxStyle.Critical, "ERREUR")

            End If

        End If

    End Sub

    Public Sub EcFLC(ByVal BvNbB As String, ByVal BvNbC As String, ByRef BrNoLSatRet As String)
        'Cette procédure prend en argument BvNbB (numéro d'ensemble contenant la version chiffré de NoB), son nom de champ en BDD NomCh
        'Elle se charge d'inscrire dans le fichier de lancement de chaque tablette le numéro de lancement renvoyé en BrNoLSatRt et le numéro de lancement est aussi crypté.
        Dim PrStNomPrc As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()


        '       **************************************************************************************************
        '       *                                                               EcFLC                                                                        *
        '       * Fonction             : 'Cette procédure se charge d'inscrire dans le fichier de lancement de chaque tablette    *
        '       *                              le numéro de lancement trouvé dans la BDD (Et crypté) ET (NoB,NoC)                           *
        '       *  Entrée                : BvNbB = Résultat de la requête du champ contenant le No B                                           *
        '       *                              BvNbC = Résultat de la requête du champ contenant le No C                                      *
        '       *                          BrNoLSatRet = Contient le code du lançement créée                                                  *
        '       *  Sortie                :                                                                                                                             *
        '       *************************************************************************************************
        '
        '

        If PubComInterceptionErrON = True Then

            On Error GoTo ErrorHandler

        End If

        Dim PrLgFLSCr As String 'contient le fichier de lançement à crypter
        Dim PrLgFLNoCr As String 'Coontient le fichier de lançement non cryypté
        Dim PrLgCompAct As String
        Dim PrDBNb As String 'Contient le nom base pour crypter une donnée
        Dim PrCptFonc As Integer 'Contient l'indexe du caractère en cours et doit être initialisé pour chaque caractère à crypter
        Dim PrTxtC As String 'Contient le fichier entier sans les ":"
        Dim PrFonDecal As String
        Dim PrChpVerRC As String
        Dim PrDwLnCmd As String
        Dim PrCarC As String 'Stocke le caractère en cours
        Dim PrVerRez As String
        Dim PrChmAcc As String
        Dim PrIdProduit As String 'Contient l'identifiant produit de Windows

        PrLgFLSCr = ""
        PrLgCompAct = ""
        PrCptFonc = 0
        PrTxtC = ""
        PrDwLnCmd = ""
        PrDBNb = DefAZ() 'Définie le caractère à aditionner dans la BDD / 24/10 : L'ajout est désormais fait en fonction du caractère suivant
        PrCarC = ""
        PrVerRez = FedLivIcl()
        ' This base folder has no version segment, so the launch file path does not change when
        ' the application version changes.
        PrChmAcc = CheminAccessDonneeAppliUtil(True)

        PrIdProduit = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\MICROSOFT\WINDOWS NT\CURRENTVERSION", "ProductID", "")

        ' This avoids a doubled backslash when the folder already ends with one.
        If Right(PrChmAcc, 1) = "\" Then

            PrChmAcc += PrVerRez

        Else

            PrChmAcc = PrChmAcc & "\" & PrVerRez

        End If

        ' If ProductID is missing, the loop runs zero times. PrTxtC then stays empty, and so do
        ' the first line of the file and BrNoLSatRet.
        For PrICL02 = 1 To Len(PrIdProduit)

            PrCarC = Mid(PrIdProduit, PrICL02, 1)

            If PrCarC = "-" Then

                PrLgFLSCr += "-"
                PrLgCompAct += "-"

            Else

                'Ajoute le décalage arithmétique au fichier
                Dim PrCodeCar As Byte = Asc(PrCarC)

                ' The shift counter steps down before each character that is not a dash, and it
                ' wraps from -4 to 4. The shifts therefore run -1, -2, -3, -4, 4, 3, 2, 1, 0, -1
                ' and repeat every nine characters. Dashes are copied unchanged and do not advance
                ' the counter.
                PrCptFonc -= 1

                If PrCptFonc < -4 Then

                    PrCptFonc = 4

                End If

                ' Format pads the shifted code to at least two digits, so 7 becomes "07" and each
                ' character becomes a digit group in PrTxtC.
                PrCarC = Format(FonctionDecalageArithmetique(PrCodeCar, PrCptFonc), "00")

                PrLgFLSCr += PrCarC
                PrTxtC += PrCarC

            End If

        Next

        PrCptFonc = 0

        PrDwLnCmd = FicLsLn(PrTxtC)

        PrLgFLSCr = CryptDecTexte(BvNbB, PrDBNb, False)

        PrCarC = FicLsLn(PrLgFLSCr)

        ' The launch file holds three lines joined by CRLF: the shifted product ID, the encoded B
        ' number and the encoded C number. Each one passes through FicLsLn.
        PrDwLnCmd = PrDwLnCmd + vbCrLf + PrCarC

        PrLgFLSCr = CryptDecTexte(BvNbC, PrDBNb, False)

        PrCarC = FicLsLn(PrLgFLSCr)

        PrDwLnCmd = PrDwLnCmd + vbCrLf + PrCarC

        ' This StreamWriter constructor overwrites any file already at that path.
        Dim PrMonFicE As New System.IO.StreamWriter(PrChmAcc)

        PrMonFicE.Write(PrDwLnCmd)

        PrMonFicE.Close()

        ' This is set only after the file is written. If an intercepted error occurs, the caller's
        ' value is left unchanged.
        BrNoLSatRet = PrTxtC

        Exit Sub

ErrorHandler:

        EnregistreLesLogPrg("ERREUR", PrStNomPrc.ReflectedType.Name & "." & PrStNomPrc.Name & " - Erreur suivante : " & Err.Description)


    End Sub

    Public Function CalculCheckSum43(ByVal Codebar As String) As String

        '*************************************************************************
        '*    EXECUTABLE CALQ                                                                                                     *
        '*                                                                                                                                *
        '* Fonction  :          CalculCheckSum43                                                                              *
        '* Objet        :          Calcul le check sum d'un code barre sous le codage 3 de 9                   *
        '* Entrée        :          Codebar = Code barre dont il faut calculer la cléf de sécurité             *
        '* Sortie        :          PrRtnErr = Clef de sécurité                                                                  *
        '* Créé le       :          09/03/2004                                                                                            *
        '*************************************************************************

        Dim PrRtnErr As String
        Dim PrCdSmInt As Integer
        Dim PrChMbvSr As String

        PrChMbvSr = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"

        For PrICL02 = 1 To Len(Codebar)

            ' Adds the zero-based position of each character in the table. For example, "A1" gives
            ' 10 + 1 = 11.
            PrCdSmInt = InStr(PrChMbvSr, Mid(Codebar, PrICL02, 1)) - 1 + PrCdSmInt

        Next

        ' Mod 43 brings the sum back onto the 43-character table. A sum of 11 gives "B", and an
        ' empty code gives "0".
        PrRtnErr = Mid(PrChMbvSr, (PrCdSmInt Mod 43) + 1, 1)

        Return PrRtnErr

    End Function

    Public Function CheminAccessDonneeAppliUtil(Optional ByVal BvSansVers As Boolean = False) As String

        If PubComInterceptionErrON = True Then

            On Error GoTo ErrorHandler

        End If
        '*************************************************************************
        '*    EXECUTABLE VSTTRANS
        '*
        '* Fonction  :    CheminAccessDonneeAppliUtil
        '* Objet        :    Renvoie le chemin d'accès aux données de l'application utilisateur
        '* Entrée        :    BvSansVers = Signifie si True que le répertoire de versionnement ne doit pas apparaître
        '* Sortie        :    PrRtnChmAcc=Chemin d'accès
        '* Créé le       :    06/01/2011
        '*************************************************************************

        Dim PrRtnChmAcc As String
        Dim PrRcVers As String
        Dim PrPlVcDC() As String

        PrRtnChmAcc = ""
        PrRtnChmAcc = Application.UserAppDataPath

        If BvSansVers = True Then

            PrPlVcDC = Split(PrRtnChmAcc, IO.Path.DirectorySeparatorChar)

            PrRcVers = PrPlVcDC(UBound(PrPlVcDC))

            PrRtnChmAcc = Left(PrRtnChmAcc, Len(PrRtnChmAcc) - Len(PrRcVers) - 1)

        End If

        Return PrRtnChmAcc

ErrorHandler:

        ' On error, the full path is returned with the version folder still included.
        CheminAccessDonneeAppliUtil = Application.UserAppDataPath

        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.CheminAccessDonneeAppliUtil - Erreur suivante : " & Err.Description)

    End Function

    Public Sub CompactageBDDTRS()

        If String.IsNullOrEmpty(LigneCommandeCompactage) = True Then

            MsgBox("Vous devez renseigner la ligne de commande de compactage pour utiliser cette fonction!", MsgBoxStyle.Critical, "ERREUR")

            Exit Sub

        End If

        ' The services and the database are shut down before the compaction command runs. Shell
        ' returns at once without waiting, and nothing here starts them again.
        Call ArretGestionTRS()

        Call Shell(LigneCommandeCompactage, AppWinStyle.MinimizedFocus)

    End Sub

    Public Sub ConnexionGPOuERPCreatFic(ByVal BvCycle30SON As Boolean)
        'Ce sousprogramme créer les fichiers textes et HTML à envoyer à la GPAO ou à l'ERP
        If PubComInterceptionErrON = True Then

            On Error GoTo PrGstErr

        End If

        Dim PrContenuFicHTML As String
        Dim PrMacTrouveeON As Boolean

        For PrICL02 = 1 To NbMachine

            ConnexionGPOuERPCreatFicTexteSuivi(PrICL02, BvCycle30SON, Nothing)

        Next

        ' Text files are written for every machine first. The HTML pages are built only when
        ' FicHTMOuiNon is set.
        If ParLiaisonGPERP.FicHTMOuiNon = True Then 'Créer les fichiers HTML à publier

            For PrICL02 = 1 To NbAtHTML

                ' Each page file is rewritten in full on every call.
                Dim PrMonFicE As New System.IO.StreamWriter(LsAtHTML(PrICL02).CheminEtNomFicHTML)

                PrContenuFicHTML = LsAtHTML(PrICL02).EnteteFic

                For PrICL03 = 1 To LsAtHTML(PrICL02).NbMac

                    PrMacTrouveeON = False

                    ' The first machine whose code matches is used. NoTxtAffTab chooses which of
                    ' its HTML texts is shown.
                    For PrICL04 = 1 To NbMachine

                        If LsAtHTML(PrICL02).LsMac(PrICL03).CodeMac = LsMachine(PrICL04).CodeMachine Then

                            PrContenuFicHTML += "<div>"
                            PrContenuFicHTML += LsMachine(PrICL04).TexteHTML(LsAtHTML(PrICL02).NoTxtAffTab)
                            PrContenuFicHTML += "</div>"
                            PrMacTrouveeON = True


                            Exit For

                        End If

                    Next

                    ' A listed code with no matching machine still gets a div holding just the
                    ' code, so the page keeps one block per listed entry.
                    If PrMacTrouveeON = False Then

                        PrContenuFicHTML += "<div>" & LsAtHTML(PrICL02).LsMac(PrICL03).CodeMac & "</div>"

                    End If

                Next

                PrContenuFicHTML += LsAtHTML(PrICL02).FinFic
                PrMonFicE.Write(PrContenuFicHTML)
                PrMonFicE.Close()

            Next

            ' The publishing script runs hidden, only after all pages are written and only if the
            ' file exists. Shell does not wait for it to finish.
            If String.IsNullOrEmpty(ParLiaisonGPERP.ScriptMAJSiteWeb) = False Then

                If My.Computer.FileSystem.FileExists(ParLiaisonGPERP.ScriptMAJSiteWeb) = True Then

                    Shell(ParLiaisonGPERP.ScriptMAJSiteWeb, AppWinStyle.Hide)

                End If

            End If

        End If


        Exit Sub


PrGstErr:

        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.ConnexionGPOuERPCreatFic - Erreur suivante : " & Err.Description)

    End Sub

    ''' <summary>
    ''' A file written into the GPAO exchange folder is processed at once; the tick goes on polling the folder.
    ''' </summary>
    Private Sub ObservateurFichierEchangeGPAO_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles ObservateurFichierEchangeGPAO.Changed

        TraiteFichierEchangeGPAOTRS(False)

    End Sub

    Public Const PubAdresseVersionAppliClef As String = "AdresseVersionAppli"

    ''' <summary>
    ''' Looks up, in the background, the latest published version of NomAppli: the registry value AdresseVersionAppli
    ''' under ParamTRS gives a file path or an http address of a text whose line "NomAppli=version" holds it.
    ''' PubVAppRet receives the version, or "VersionAbsente" when there is no address or anything fails.
    ''' </summary>
    Public Sub VerifierVersionAppli(ByVal NomAppli As String)
        Dim Recherche As New System.Threading.Thread(
            Sub()
                Dim Version As String = "VersionAbsente"
                Try
                    Dim Adresse As String = TestVide2(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Veldania Info\ParamTRS", PubAdresseVersionAppliClef, ""))
                    If Adresse <> "" Then
                        Dim Texte As String = If(System.IO.File.Exists(Adresse), System.IO.File.ReadAllText(Adresse), New System.Net.WebClient().DownloadString(Adresse))
                        For Each Ligne As String In Split(Replace(Texte, vbCr, ""), vbLf)
                            If Ligne.StartsWith(NomAppli & "=") AndAlso Trim(Mid(Ligne, Len(NomAppli) + 2)) <> "" Then Version = Trim(Mid(Ligne, Len(NomAppli) + 2))
                        Next
                    End If
                Catch
                End Try
                PubVAppRet = Version
            End Sub)
        Recherche.IsBackground = True
        Recherche.Start()
    End Sub

End Module
