Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Partial Module Module_GestionTRS


    '---------------------------------------------
    'Codes TRS : début 
    '---------------------------------------------

    '---------------------------------------------
    'Codes TRS : fin 
    '---------------------------------------------

    Function PointageTRSRecapCreation(ByVal CheminEtNomBaseDeDonneeSystem As String) As Boolean

        '---------------------------------------------
        'Cette fonction met à jour les tables TRS nécessaire pour les différentes formes
        '---------------------------------------------

        Dim CodeTRS(25) As String
        ' Slot 0 stays unused. Slots 1 to 4 hold the fixed codes in this order, which the Select
        ' Case below depends on. Codes found in the data go from slot 5 up to the array bound 25;
        ' further codes are not kept.
        Dim Index As Byte

        Index = 0

        Index = Index + 1 : CodeTRS(Index) = CodeTRSArretNormal
        Index = Index + 1 : CodeTRS(Index) = CodeTRSTravail
        Index = Index + 1 : CodeTRS(Index) = CodeTRSArret
        Index = Index + 1 : CodeTRS(Index) = CodeTRSReglage

        Dim BaseTRSBDD As OleDbConnection = Nothing

        'les tables temporaires
        Dim TableRecap As New GestionTableAccess
        Dim TablePointageTRS As New GestionTableAccess

        'la base de donnée existe t-elle ?
        '----------------------------------
        Dim MessErreur As String = ""
        ' On failure nothing has been opened yet, and the caller gets False.
        If OuvreBaseDeDonneeAccess(PubCheminEtNomBaseDeDonneeTRS, "<DB_USER>", "<DB_PASSWORD>", CheminEtNomBaseDeDonneeSystem, BaseTRSBDD, False, MessErreur) = False Then
            MsgBox("Impossible d'ouvrir la base de données" & PubCheminEtNomBaseDeDonneeTRS, MsgBoxStyle.Critical, "ERREUR")
            PointageTRSRecapCreation = False
            Exit Function
        End If

        '###############################################################################
        'Fabrication de la table des CodeTRS  
        '###############################################################################

        'création de la table des CodeTRS en utilisant les codes existants
        '----------------------------------------------------------------------------
        'première requete vers la table Table_PointageTRS
        TableRecap.NomTable = "Table_PointageTRS"
        TableRecap.Table = Nothing
        TableRecap.Adaptateur = Nothing
        TableRecap.DataSetRetour = Nothing

        Dim Sql As String

        Sql = "SELECT Table_PointageTRS.CodeTRS " _
              & "FROM Table_PointageTRS " _
              & "GROUP BY Table_PointageTRS.CodeTRS " _
              & "ORDER BY Table_PointageTRS.CodeTRS;"

        If OuvertureTableOuRequeteAccess(TableRecap.NomTable, BaseTRSBDD, TableRecap.Table, TableRecap.Adaptateur, TableRecap.DataSetRetour, Sql) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TableRecap.NomTable, MsgBoxStyle.Critical, "ERREUR")
            BaseTRSBDD.Close()
            PointageTRSRecapCreation = False
            Exit Function
        End If

        Dim IND1 As Integer
        Dim ChampTRSTemp As String
        Dim TrouveOK As Boolean
        Dim IndexRec As Byte

        For IND1 = 0 To TableRecap.Table.Rows.Count - 1
            TableRecap.Enr = TableRecap.Table.Rows(IND1)
            ' Rows without a code get no column in the crosstab below either.
            If IsDBNull(TableRecap.Enr("CodeTRS")) Then Continue For
            TrouveOK = True
            ' The match ignores case, so a code already present in any case is not added again.
            ' The GROUP BY already returns each code once.
            For IndCode As Integer = 1 To Index
                If UCase(CodeTRS(IndCode)) = UCase(TableRecap.Enr("CodeTRS")) Then
                    TrouveOK = False
                    Exit For
                End If
            Next
            If TrouveOK = True And Index < UBound(CodeTRS) Then
                Index = Index + 1
                CodeTRS(Index) = TableRecap.Enr("CodeTRS")
            End If
        Next

        'fermeture de la table 
        TableRecap.Table.Dispose()

        'création de la table des CodeTRS
        '----------------------------------------------------------------------------

        'première requete vers la table Table_PointageTRSCodeTRS
        TableRecap.NomTable = "Table_PointageTRSCodeTRS"
        TableRecap.Table = Nothing
        TableRecap.Adaptateur = Nothing
        TableRecap.DataSetRetour = Nothing

        If OuvertureTableOuRequeteAccess(TableRecap.NomTable, BaseTRSBDD, TableRecap.Table, TableRecap.Adaptateur, TableRecap.DataSetRetour, "") = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TableRecap.NomTable, MsgBoxStyle.Critical, "ERREUR")
            BaseTRSBDD.Close()
            PointageTRSRecapCreation = False
            Exit Function
        End If

        TableRecap.Enr = TableRecap.Table.NewRow

        TableRecap.Enr("CompteurInfo") = 1
        TableRecap.Enr(CodeTRSArretNormalClef) = CodeTRSArretNormal
        TableRecap.Enr(CodeTRSTravailClef) = CodeTRSTravail
        TableRecap.Enr(CodeTRSArretClef) = CodeTRSArret
        TableRecap.Enr(CodeTRSReglageClef) = CodeTRSReglage

        ' Only slots 5 to 24 are stored, so a code in slot 25 gets no column here.
        TableRecap.Enr("CodeTRS01") = CodeTRS(5)
        TableRecap.Enr("CodeTRS02") = CodeTRS(6)
        TableRecap.Enr("CodeTRS03") = CodeTRS(7)
        TableRecap.Enr("CodeTRS04") = CodeTRS(8)
        TableRecap.Enr("CodeTRS05") = CodeTRS(9)
        TableRecap.Enr("CodeTRS06") = CodeTRS(10)
        TableRecap.Enr("CodeTRS07") = CodeTRS(11)
        TableRecap.Enr("CodeTRS08") = CodeTRS(12)
        TableRecap.Enr("CodeTRS09") = CodeTRS(13)
        TableRecap.Enr("CodeTRS10") = CodeTRS(14)
        TableRecap.Enr("CodeTRS11") = CodeTRS(15)
        TableRecap.Enr("CodeTRS12") = CodeTRS(16)
        TableRecap.Enr("CodeTRS13") = CodeTRS(17)
        TableRecap.Enr("CodeTRS14") = CodeTRS(18)
        TableRecap.Enr("CodeTRS15") = CodeTRS(19)
        TableRecap.Enr("CodeTRS16") = CodeTRS(20)
        TableRecap.Enr("CodeTRS17") = CodeTRS(21)
        TableRecap.Enr("CodeTRS18") = CodeTRS(22)
        TableRecap.Enr("CodeTRS19") = CodeTRS(23)
        TableRecap.Enr("CodeTRS20") = CodeTRS(24)

        'ajout de l'enregistrement

        BDDAccessAjouteEnregistrement(TableRecap, False)

        'fermeture de la table 
        TableRecap.Table.Dispose()

        '###############################################################################
        'parcours de la table des pointages TRS
        '###############################################################################

        TableRecap.NomTable = "Table_PointageTRSRecap"
        TableRecap.Table = Nothing
        TableRecap.Adaptateur = Nothing
        TableRecap.DataSetRetour = Nothing

        'ouverture de la table
        If OuvertureTableOuRequeteAccess(TableRecap.NomTable, BaseTRSBDD, TableRecap.Table, TableRecap.Adaptateur, TableRecap.DataSetRetour, "") = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TableRecap.NomTable, MsgBoxStyle.Critical, "ERREUR")
            BaseTRSBDD.Close()
            PointageTRSRecapCreation = False
            Exit Function
        End If

        TablePointageTRS.NomTable = "Table_PointageTRS"
        TablePointageTRS.Table = Nothing
        TablePointageTRS.Adaptateur = Nothing
        TablePointageTRS.DataSetRetour = Nothing

        'la fabrication de la table requetage peut prendre quelques instants
        'requete crosstab

        Sql = "TRANSFORM Sum(Table_PointageTRS.TpsEnHeureT) AS SommeDeTpsEnHeureT " _
              & "SELECT Table_PointageTRS.PeriodeJourT, Int([DateHeureDebut]) AS DateDeb, Table_PointageTRS.CodeMachine, Sum(Table_PointageTRS.TpsEnHeureT) AS TotalDeTpsEnHeureT " _
              & "FROM Table_PointageTRS " _
              & "WHERE (((Table_PointageTRS.CodeMachine) Is Not Null) AND ((Table_PointageTRS.DateHeureDebut) Is Not Null) AND ((Table_PointageTRS.DateHeureFin) Is Not Null) AND ((Table_PointageTRS.CodeTRS) Is Not Null)) " _
              & "GROUP BY Table_PointageTRS.PeriodeJourT, Int([DateHeureDebut]), Table_PointageTRS.CodeMachine PIVOT Table_PointageTRS.CodeTRS;"

        If OuvertureTableOuRequeteAccess(TablePointageTRS.NomTable, BaseTRSBDD, TablePointageTRS.Table, TablePointageTRS.Adaptateur, TablePointageTRS.DataSetRetour, Sql) = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & TablePointageTRS.NomTable, MsgBoxStyle.Critical, "ERREUR")
            BaseTRSBDD.Close()
            PointageTRSRecapCreation = False
            Exit Function
        End If

        Form_SuiviProgression.Show()
        Form_SuiviProgression.TextBoxSuiviProgression.Text = "Mise à jour de la Table_PointageTRSRecap"
        Form_SuiviProgression.BarreDeProgres.Value = 0
        Form_SuiviProgression.BarreDeProgres.Minimum = 0
        ' Value runs from 0 to Count - 1, which stays within Maximum, and an empty result gives a
        ' 0 to 0 bar.
        Form_SuiviProgression.BarreDeProgres.Maximum = TablePointageTRS.Table.Rows.Count

        For IND1 = 0 To TablePointageTRS.Table.Rows.Count - 1

            Form_SuiviProgression.BarreDeProgres.Value = IND1

            'preparer d'abord le nouveau tableau

            TablePointageTRS.Enr = TablePointageTRS.Table.Rows(IND1)

            TableRecap.Enr = TableRecap.Table.NewRow

            TableRecap.Enr("CodeMachine") = TablePointageTRS.Enr("CodeMachine")
            TableRecap.Enr("DateJour") = TablePointageTRS.Enr("DateDeb")
            TableRecap.Enr("PeriodeJourT") = Format(TablePointageTRS.Enr("DateDeb"), "yyyy-MM-dd")
            ' The week key is the calendar year of the day joined with the week number padded to
            ' two digits, so week 3 gives "-03".
            TableRecap.Enr("PeriodeSemaineT") = Format(TablePointageTRS.Enr("DateDeb"), "yyyy") & "-" & Format(DefiniNoSemaine(TablePointageTRS.Enr("DateDeb")), "00")
            TableRecap.Enr("PeriodeMoisT") = Format(TablePointageTRS.Enr("DateDeb"), "yyyy-MM")
            TableRecap.Enr("TpsJour") = TestVide1(TablePointageTRS.Enr("TotalDeTpsEnHeureT"))

            Dim TotalTpsTRSRec01 As Single

            ' A Dim inside a loop keeps its value between iterations in VB, so this reset is what
            ' starts each machine-day total at zero.
            TotalTpsTRSRec01 = 0

            ' All crosstab columns are scanned. PeriodeJourT, DateDeb, CodeMachine and the total
            ' only match if a code has the same name.
            For ind2 As Integer = 0 To TablePointageTRS.Table.Columns.Count - 1

                TrouveOK = False
                IndexRec = 0

                For IndCode As Integer = 1 To Index
                    If UCase(CodeTRS(IndCode)) = UCase(TablePointageTRS.Table.Columns.Item(ind2).ColumnName) Then
                        TrouveOK = True
                        IndexRec = IndCode
                        Exit For
                    End If
                Next

                If TrouveOK Then

                    'ici quand on a trouvé un code TRS
                    'on prepare le champ suivant ou on met la valeur correspondante
                    'suivant l'index du code TRS

                    Select Case IndexRec
                        Case 1
                            ChampTRSTemp = "TpsTRSArretNormal"
                        Case 2
                            ChampTRSTemp = "TpsTRSTravail"
                        Case 3
                            ChampTRSTemp = "TpsTRSArret"
                        Case 4
                            ChampTRSTemp = "TpsTRSReglage"
                        ' Slot 5 gives TpsTRS01 and slot 24 gives TpsTRS20. Only slot 25 can fall
                        ' to TpsTRSAutre.
                        Case 5 To 24
                            ChampTRSTemp = "TpsTRS" & Format(IndexRec - 4, "00")
                        Case Else
                            ChampTRSTemp = "TpsTRSAutre"
                    End Select

                    'calcul de total récupération 1

                    If PubNbCodeTRSRec01 > 0 Then

                        ' The list is read from index 1, so entry 0 is ignored. A code listed
                        ' twice adds its time twice.
                        For IndRec01 As Integer = 1 To PubNbCodeTRSRec01

                            If UCase(CodeTRS(IndexRec)) = UCase(PubLsCodeTRSRec01(IndRec01)) Then
                                TotalTpsTRSRec01 = TotalTpsTRSRec01 + TestVide1(TablePointageTRS.Enr(ind2))
                            End If

                        Next

                    End If

                    TableRecap.Enr(ChampTRSTemp) = TestVide1(TablePointageTRS.Enr(ind2))

                End If

            Next

            TableRecap.Enr("TpsTRSRec01") = TotalTpsTRSRec01

            'ajout de l'enregistrement

            BDDAccessAjouteEnregistrement(TableRecap, False)

        Next IND1

        Form_SuiviProgression.Close()

        'fermeture de la table 
        TablePointageTRS.Table.Dispose()
        TableRecap.Table.Dispose()

        'fermeture de la base PROD=> c'est les tables qui vont servir à lire les données 
        'et faire les traitements sauvegardes, suppression ....
        '-------------------------------------------------------

        BaseTRSBDD.Close()
        ' Cleared after the close so the flag matches the connection state.
        BaseDeDonneeOuverteON = False

        PointageTRSRecapCreation = True

    End Function

    '#############################################################################################################
    'le programme demarre ici avec Main
    '#############################################################################################################

    '-------------------------------------------------------
    'les zones pour la réception UDP
    '-------------------------------------------------------

    Sub OuvreThreadDeReception()

        ' The client listens on NoDeSocketUDP on every local address. Opening fails if that port
        ' is already bound.
        ClientDeReceptionUDP = New UdpClient(NoDeSocketUDP)

        ClientDeReceptionUDPOuvertON = True

        ThreadDeReception = New Thread(AddressOf ReceptionMessageUDP)
        ThreadDeReception.Start()

        ThreadDeReceptionOuvertON = True

    End Sub

    '-------------------------------------------------------
    'Les zones Pub
    '-------------------------------------------------------



    Sub ReceptionMessageUDP()

        ' Without this handler, an exception here is unhandled on a worker thread, which ends the
        ' whole process. Closing the client while Receive waits raises one.
        If PubComInterceptionErrON Then On Error GoTo ErrorHand

        Dim ByteReception() As Byte
        Dim StReception As String
        Dim BitReception As System.Collections.BitArray
        ' This thread's own message: TexteRecu is rewritten by the next receive thread.
        Dim TexteMessage As String = ""

        ' Receive blocks until one datagram arrives and writes the sender into PointIPDistant.
        ByteReception = ClientDeReceptionUDP.Receive(PointIPDistant)
        BitReception = New System.Collections.BitArray(ByteReception)

        'ici pour voir si éventuellement le message sera affichable sous forme de texte

        StReception = Encoding.Unicode.GetString(ByteReception)

        'conversion en ASCII ici mais il aurait été possible de traiter la conversion à partir
        'du tableau de BYTE ByteReception

        TexteRecu = New String(System.Text.Encoding.ASCII.GetChars(ByteReception))
        TexteMessage = TexteRecu

        'ajout dans la file d'attente des messages message reçus
        '------------------------------------------------------------

        EnregistreMessageUDPDansFileAttente(TexteRecu, PointIPDistant.Address.ToString)
        NouvelleDonneeON = True

        ' A new receive thread is started before forwarding, so reception resumes at once and an
        ' error while forwarding does not stop it. An error raised above this line ends reception
        ' for good, since no further thread is then started.
        ReceptionMessageUDPInitialisationReception()

        'on reboucle sur une autre machine sur reseau si nécessaire
        '----------------------------------------------------------
        If String.IsNullOrEmpty(AdresseIPRedirectionPub) Then Exit Sub

        ' Addresses are separated by ";". Without one, the whole value is taken as a single
        ' address.
        If InStr(AdresseIPRedirectionPub, ";") > 0 Then
            Dim LsAdresseIPClient() As String
            LsAdresseIPClient = Split(AdresseIPRedirectionPub, ";")
            ' IndAdr is a Byte, so the list holds at most 256 addresses. Every address gets the
            ' message on the same port it was received on.
            For IndAdr As Byte = 0 To UBound(LsAdresseIPClient)
                EnvoiMessageUDP(LsAdresseIPClient(IndAdr), NoDeSocketUDP, TexteMessage)

            Next

        Else
            EnvoiMessageUDP(AdresseIPRedirectionPub, NoDeSocketUDP, TexteMessage)
        End If

        Exit Sub

ErrorHand:
        '----------------------------------------------------------------------------------------------------
        'déclenchement de l'erreur lors de la fermeture de l'application
        '----------------------------------------------------------------------------------------------------

        '----------------------
        'Error 10004 lié à UDPclient.close
        '----------------------
        '----------------------
        'Error 995 lié à UDPclient.close
        '----------------------

        If Not SortiePrgEnCourON Then
            EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module Module_GestionTRS.ReceptionMessageUDP " & Err.Description & " avec le message " & TexteMessage)
        End If

    End Sub

    Public Sub ReceptionMessageUDPInitialisationReception()

        'Thread de réception 
        '-------------------------------------
        ThreadDeReception = New Thread(AddressOf ReceptionMessageUDP)
        ThreadDeReception.Start()

    End Sub

    '-------------------------------------------------------
    'les zones Pub
    '-------------------------------------------------------

    Private Function RenvNoLcTRS() As PubStNoLcTRS

        If PubComInterceptionErrON Then On Error GoTo ErrorHand

        '---------------------------------------------
        'Cette fonction renvoie le numéro de licence Windows et le numéro de licence TRS
        '---------------------------------------------

        Dim NoLWin As String
        Dim StLet As String
        Dim IndStLetTempDec As Integer
        Dim Valeur As Byte

        ' Static values survive between calls, so the registry is read once per process. The error
        ' path never sets the flag, so a failed call is retried on the next call.
        Static FoncRencNoLcTRSLancerON As Boolean
        Static NoLTRS As PubStNoLcTRS

        If FoncRencNoLcTRSLancerON = False Then

            'Récupération du numéro d'ID dans la base de registre de Windows
            '-------------------------------------------------------------------------------------------
            NoLWin = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\MICROSOFT\WINDOWS NT\CURRENTVERSION", "ProductID", "")
            ' GetValue returns Nothing when the key is missing and "" when the value is missing.
            ' Both lead to demo mode.
            If String.IsNullOrEmpty(NoLWin) Then
                'Licence inconnue donc on est en mode demo
                '-------------------------------------------------------------------------------------------
                PubParamLicEtVersTRS.NoLicenceTRS = "VERSION DE DEMO"
                PubParamLicEtVersTRS.DemoON = True
                PubParamLicEtVersTRS.NbLicBoitDispo = 1
                NoLTRS.NoLWin = "Inconnu"
                NoLTRS.NoLTRS = "VERSION DE DEMO"
                NoLTRS.NoLTRSST = "VERSION DE DEMO"
                Call EnregistreLesLogPrg("LICENCE", "Impossible de trouver le numéro de licence Windows!")
                NoLTRS.NoLOKON = False
            Else
                NoLTRS.NoLWin = NoLWin

                'Décodage du numéro de licence windows qui sera demandé par la suite pour le télécodage des clés
                '-------------------------------------------------------------------------------------------
                NoLTRS.NoLTRS = ""
                ' NoLTRS keeps the dashes, while NoLTRSST holds the same digits without them.
                NoLTRS.NoLTRSST = ""
                IndStLetTempDec = 0
                For IndStLet As Integer = 1 To Len(NoLWin)
                    StLet = Mid(NoLWin, IndStLet, 1)
                    If StLet = "-" Then
                        NoLTRS.NoLTRS = NoLTRS.NoLTRS & "-"
                    Else
                        Valeur = Asc(StLet)
                        IndStLetTempDec -= 1
                        ' The shift cycles -1, -2, -3, -4, 4, 3, 2, 1, 0 and then repeats,
                        ' advancing only on non-dash characters. "00" pads to two digits, and a
                        ' wider result stays wider.
                        If IndStLetTempDec < -4 Then IndStLetTempDec = 4
                        StLet = Format(FonctionDecalageArithmetique(Valeur, IndStLetTempDec), "00")
                        NoLTRS.NoLTRS = NoLTRS.NoLTRS & StLet
                        NoLTRS.NoLTRSST = NoLTRS.NoLTRSST & StLet
                    End If
                Next IndStLet
                NoLTRS.NoLOKON = True
            End If
            FoncRencNoLcTRSLancerON = True
        End If

        ' Return here keeps the normal path out of the handler below.
        Return (NoLTRS)

ErrorHand:
        'Si pas de licence alors on quitte en mode Déconnecté, on force la dégradation en mode déconnecté
        '----------------------------------------------------------------------------
        Call EnregistreLesLogPrg("ERREUR", "Erreur suivante dans le module Module_GestionTRS.RenvNoLcTRS : " & Err.Description)
        ' This path sets only the return value, not PubParamLicEtVersTRS.
        RenvNoLcTRS.NoLWin = "Inconnu"
        RenvNoLcTRS.NoLTRS = "VERSION DE DEMO"
        RenvNoLcTRS.NoLTRSST = "VERSION DE DEMO"
        RenvNoLcTRS.NoLOKON = False

    End Function

End Module
