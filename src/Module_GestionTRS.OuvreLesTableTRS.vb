Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Net.Mail
Imports MailKit.Net.Imap
Imports MailKit
Imports MailKit.Search
Imports MimeKit
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.HttpUtility
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Win32


Partial Module Module_GestionTRS

    ''' <summary>
    ''' Rebuilds the in-memory machine state and the availability calendar at startup. Returns True
    ''' only when every step succeeded.
    ''' </summary>
    Public Function OuvreLesTableTRS() As Boolean

        ' PARAMETRE EN SORTIE :

        ' -	 retourne vrai quand tout ce c'est bien passé


        Dim CBEC As Boolean, CCEC As Boolean, [CDEC] As Boolean, CEEC As Boolean, CFEC As Boolean, CGEC As Boolean, CHEC As Boolean

        Dim CDispoLundi As Boolean, CDispoMardi As Boolean, CDispoMercredi As Boolean, CDispoJeudi As Boolean
        Dim CDispoVendredi As Boolean, CDispoSamedi As Boolean, CDispoDimanche As Boolean

        Dim CDateDernierJourPlann As Date, CDateEnc As Date, CDateAjout As Date

        Dim PCSqlMaj As String

        Dim Qp As Short, SQL As String

        Dim CTrNet As String, CTrNum As Integer

        Dim Y As Integer

        Dim CptDispoAnOk As Integer
        Dim CIEEC As Integer
        Dim CTrANet2 As GestionTableAccess

        Dim ActElab As Boolean

        CTrANet2 = Nothing

        ' Initialisation des indicateurs de jour:

        CBEC = False : CCEC = False : [CDEC] = False : CEEC = False : CFEC = False : CGEC = False : CHEC = False
        CIEEC = 0

        ' Stays False unless every step up to the recap update succeeds.
        OuvreLesTableTRS = False

        ActElab = False

        Dim TmpTable2 As GestionTableAccess
        TmpTable2 = New GestionTableAccess
        Dim ch As OleDbConnection
        ch = Nothing


        If EnregistreMessageUDPDansBDDOuvertureBDD(ch, CTrANet2, TmpTable2, False) Then


            TmpTable2 = New GestionTableAccess
            If EnregistreMessageUDPDansBDD(0, "OuvertureConnexionBDD", False) Then

                ' Rows that carry an OF but no operation get NoOP = 0 because the later aggregate
                ' joins on NoOP equality, and a Null NoOP never matches in an SQL join. Those rows
                ' would otherwise drop out of the per-OF totals.
                SQL = "UPDATE Table_PointageTRS SET "
                SQL = SQL + "Table_PointageTRS.NoOP = 0"
                SQL = SQL + " WHERE (((Table_PointageTRS.NoOF) Is Not Null) And ((Table_PointageTRS.NoOP) Is Null));"

                BDDAccessExecuteRequeteAction(SQL, ch)

                ' Cloture automatique des enregistrements du jour ouverts au rechargement de GTRS :
                ' --------------------------------------------------------------------------------
                Dim i As Integer, CDateDuJour As Date
                Dim CTrA As GestionTableAccess
                Dim CDateEnregistrement As Date

                For i = 0 To CTrANet2.Table.Rows.Count - 1

                    CTrANet2.Enr = CTrANet2.Table.Rows(i)

                    ' Si l'enregistrement n'est pas fermé :

                    CDateEnregistrement = CTrANet2.Enr("DateHeureDebut")
                    ' Only records started before today are closed. Today's open records stay
                    ' open.
                    If CDateEnregistrement.Date < Now.Date Then

                        ' On calcule le Nombre de pce conf et NC et on correcte le TpsT :

                        If TestVideL(CTrANet2.Enr("CptPceConfFin")) - TestVideL(CTrANet2.Enr("CptPceConfDeb")) > 0 Then
                            CTrANet2.Enr("NbPceConf") = TestVideL(CTrANet2.Enr("CptPceConfFin")) - TestVideL(CTrANet2.Enr("CptPceConfDeb"))
                        Else
                            CTrANet2.Enr("NbPceConf") = 0
                        End If

                        If TestVideL(CTrANet2.Enr("CptPceNonConfFin")) - TestVideL(CTrANet2.Enr("CptPceNonConfDeb")) > 0 Then
                            CTrANet2.Enr("NbPceNonConf") = TestVideL(CTrANet2.Enr("CptPceNonConfFin")) - TestVideL(CTrANet2.Enr("CptPceNonConfDeb"))
                        Else
                            CTrANet2.Enr("NbPceNonConf") = 0
                        End If


                        CDateDuJour = CDateEnregistrement.Date
                        ' The record is closed at 23:59:59 on its own start day. The value is
                        ' built through a string, so CStr and CDate must agree on the current date
                        ' format.
                        CTrANet2.Enr("DateHeureFin") = CDate(CStr(CDateDuJour) + " " + CStr(CDate("23:59:59")))

                        ' Seconds divided by 3600 give hours. A record started at 08:00:00 lasts
                        ' 57599 s, about 16.00 h.
                        CTrANet2.Enr("TpsEnHeureT") = RenvoiNbSeconde(CTrANet2.Enr("DateHeureDebut"), CTrANet2.Enr("DateHeureFin")) / 3600

                        CTrANet2.Enr("ClotureAutoDemON") = True
                        CTrANet2.Enr("CodeMAJ") = "OuvTb"

                        BDDAccessModifieEnregistrement(CTrANet2, False)

                    End If

                    ' The ERP is queried for every row that has an OF, whether it was closed above
                    ' or not.
                    If Not String.IsNullOrEmpty(TestVide2(CTrANet2.Enr("CodeTypeOF"))) Then
                        If TestVideL(CTrANet2.Enr("NoOF")) > 0 Then
                            ConnexionGPouERPInterroge(CTrANet2.Enr("CodeTypeOF"), CTrANet2.Enr("NoOF"), CTrANet2.Enr("CodeMachine"), TestVideL(CTrANet2.Enr("NoOp")))
                        End If
                    End If

                Next

                ' The table is released before CTrANet2 is reused for the next queries.
                CTrANet2.Table.Dispose()


                SQL = "SELECT Table_PointageTRSDispoMacAn.* FROM Table_PointageTRSDispoMacAn ORDER BY Table_PointageTRSDispoMacAn.DateJour;"


                CTrA = New GestionTableAccess
                CTrA.NomTable = "Table_PointageTRSDispoMacAn"

                If Not OuvertureTableOuRequeteAccess2016(ch, CTrA, SQL) Then
                    EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.OuvreLesTableTRS, impossible d'ouvrir la table " + CTrA.NomTable + " avec le SQL suivant : " + SQL)
                End If

                PubNbDispoMac = CTrA.Table.Rows.Count
                ' Entries are stored from index 1, so index 0 is unused. PubNoJourPlanEnJour stays
                ' 0 when today is not in the calendar.
                ReDim PubLsDispoMac(PubNbDispoMac)

                PubNoJourPlanEnJour = 0

                For i = 0 To CTrA.Table.Rows.Count - 1

                    CTrA.Enr = CTrA.Table.Rows(i)

                    If CptDispoAnOk < 7 Then


                        ' The template week starts after the third Monday in the date-ordered
                        ' calendar. Until CIEEC reaches 3, only Mondays are counted. After that,
                        ' the first occurrence of each weekday is recorded once, until seven days
                        ' are collected.
                        If CIEEC < 3 Then
                            ' With Sunday as first day, 1 is Sunday, 2 is Monday and 7 is
                            ' Saturday.
                            Select Case Weekday(CTrA.Enr("DateJour"), FirstDayOfWeek.Sunday)
                                Case 2
                                    CIEEC = CIEEC + 1
                            End Select

                        Else

                            Select Case Weekday(CTrA.Enr("DateJour"), FirstDayOfWeek.Sunday)

                                Case 2
                                    CIEEC = CIEEC + 1
                                    If CBEC = True Then Exit Select
                                    CDispoLundi = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CBEC = True

                                Case 3
                                    If CCEC = True Then Exit Select
                                    CDispoMardi = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CCEC = True

                                Case 4
                                    If [CDEC] = True Then Exit Select
                                    CDispoMercredi = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    [CDEC] = True

                                Case 5
                                    If CEEC = True Then Exit Select
                                    CDispoJeudi = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CEEC = True
                                Case 6
                                    If CFEC = True Then Exit Select
                                    CDispoVendredi = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CFEC = True
                                Case 7
                                    If CGEC = True Then Exit Select
                                    CDispoSamedi = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CGEC = True
                                Case 1
                                    If CHEC = True Then Exit Select
                                    CDispoDimanche = CTrA.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CHEC = True
                            End Select

                        End If

                    End If


                    ' Rows are ordered by DateJour, so CDateEnc ends as the last planned day.
                    CDateEnc = CTrA.Enr("DateJour")

                    PubLsDispoMac(i + 1).DateJour = CTrA.Enr("DateJour")
                    PubLsDispoMac(i + 1).TravailON = CTrA.Enr("TravailON")

                    If PubLsDispoMac(i + 1).DateJour.Date = Now.Date Then PubNoJourPlanEnJour = i + 1

                Next

                ' Si la dernière date est inférieure à 180 jours à partir d'aujourd'hui, on ajoute 1 an
                ' An empty calendar (new base) starts today.
                If PubNbDispoMac = 0 Then CDateEnc = Now.Date.AddDays(-1)
                If DateDiff(DateInterval.Day, Now, CDateEnc, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 180 Then

                    CDateDernierJourPlann = DateAdd(DateInterval.Year, 1, CDateEnc)

                    ' 370 covers a leap year. The real bound is the same date one year after the
                    ' last planned day, inclusive.
                    For i = 1 To 370

                        CDateAjout = DateAdd(DateInterval.Day, i, CDateEnc)
                        If CDateAjout > CDateDernierJourPlann Then Exit For

                        CTrA.Enr = CTrA.Table.NewRow

                        CTrA.Enr("DateJour") = CDateAjout

                        Select Case Weekday(CDateAjout, FirstDayOfWeek.Sunday)

                            Case 2
                                CTrA.Enr("TravailON") = True
                            Case 3
                                CTrA.Enr("TravailON") = True
                            Case 4
                                CTrA.Enr("TravailON") = True
                            Case 5
                                CTrA.Enr("TravailON") = True
                            Case 6
                                CTrA.Enr("TravailON") = True
                            Case 7
                                ' Only the learned Saturday and Sunday values are reused. Monday
                                ' to Friday are always added as working days, whatever the
                                ' template week says. With fewer usable calendar rows, both stay
                                ' False.
                                CTrA.Enr("TravailON") = CDispoSamedi
                            Case 1
                                CTrA.Enr("TravailON") = CDispoDimanche

                        End Select

                        BDDAccessAjouteEnregistrement(CTrA, False)

                    Next

                End If

                CTrA.Table.Dispose()

                CTrA = Nothing

                ' The per-machine latest-record table is emptied and refilled. Only records that
                ' have a CodeTRS and started in the last 90 days count, so a machine idle longer
                ' than that is not restored.
                SQL = "DELETE Table_PointageTRSMaxNoPointParMac.CodeMachine "
                SQL = SQL + "FROM Table_PointageTRSMaxNoPointParMac;"

                BDDAccessExecuteRequeteAction(SQL, ch)

                SQL = "INSERT INTO Table_PointageTRSMaxNoPointParMac "
                SQL = SQL + "( CodeMachine, MaxDeCompteurInfo ) "
                SQL = SQL + "SELECT Table_PointageTRS.CodeMachine, Max(Table_PointageTRS.CompteurInfo) AS MaxDeCompteurInfo "
                SQL = SQL + "FROM Table_PointageTRS "
                SQL = SQL + "WHERE (((Table_PointageTRS.CodeTRS) Is Not Null) And ((Table_PointageTRS.DateHeureDebut)>=Now()-90)) "
                SQL = SQL + "GROUP BY Table_PointageTRS.CodeMachine;"

                BDDAccessExecuteRequeteAction(SQL, ch)


                PauseEnSeconde(1)

                ' Chargement au démarrage des derniers don\nes de pointage des machines dans la mémoire GTRS

                SQL = "Select Table_PointageTRS.* "
                SQL = SQL + "FROM Table_PointageTRSMaxNoPointParMac "
                SQL = SQL + "INNER JOIN Table_PointageTRS "
                ' The join uses CompteurInfo alone, so each CompteurInfo must identify a single
                ' record.
                SQL = SQL + "On Table_PointageTRSMaxNoPointParMac.MaxDeCompteurInfo = Table_PointageTRS.CompteurInfo;"

                If OuvertureTableOuRequeteAccess2016(ch, CTrANet2, SQL) Then


                    For i = 0 To CTrANet2.Table.Rows.Count - 1

                        CTrANet2.Enr = CTrANet2.Table.Rows(i)

                        Qp = VerifieLsMachine(CTrANet2.Enr("CodeMachine"), 4, CTrANet2.Enr("CompteurMachine"), TestVide2(CTrANet2.Enr("CodeTypeOF")), TestVideL(CTrANet2.Enr("NoOF")), TestVideL(CTrANet2.Enr("CptPceConfFin")), TestVideL(CTrANet2.Enr("CptPceNonConfFin")), TestVideL(CTrANet2.Enr("NoOP")))


                        If PubChgtCTrsLieOFRepOfPrec Then

                            ' These registry values are only applied when the stored NoOF is
                            ' numeric and nonzero. Val returns 0 for text, so text is skipped.
                            PCSqlMaj = PubNomClefParamTRS + "\" + LsMachine(Qp).CodeMachine + "\NoOFAvtNoOFLieCTrs"
                            CTrNet = TestVide2(Registry.GetValue(PCSqlMaj, "NoOF", ""))

                            If Not String.IsNullOrEmpty(CTrNet) Then
                                CTrNum = Val(CTrNet)
                                If CTrNum <> 0 Then
                                    ' Néousr renseignons les infos enregistrées en Regis

                                    ' Récupérons puis déclarons le type De l'OF
                                    CTrNet = TestVide2(Registry.GetValue(PCSqlMaj, "CodeTypeOF", ""))
                                    LsMachine(Qp).CdTpOFAvtChgtLieCTrs = CTrNet
                                    ' Récupérons puis déclarons le NoOF
                                    LsMachine(Qp).NoOFAvtChgtLieCTrs = CTrNum


                                    'Récupérons puis déclarons le NoLancemement
                                    CTrNet = TestVide2(Registry.GetValue(PCSqlMaj, "NoLancement", ""))
                                    LsMachine(Qp).NoLancAvtChgtLieCTrs = Val(CTrNet)


                                    ' Récupérons puis déclarons le NoOP
                                    CTrNet = TestVide2(Registry.GetValue(PCSqlMaj, "NoOP", ""))
                                    LsMachine(Qp).NoOPAvtChgtLieCTrs = Val(CTrNet)

                                    CTrNet = TestVide2(Registry.GetValue(PCSqlMaj, "CptDynTbOFRecap", ""))
                                    ' An empty value leaves CptDynRecChgtLieCTrs unchanged.
                                    If Not String.IsNullOrEmpty(CTrNet) Then LsMachine(Qp).CptDynRecChgtLieCTrs = Val(CTrNet)
                                End If
                            End If
                        End If

                        LsMachine(Qp).CptConfDeb = TestVideL(CTrANet2.Enr("CptPceConfDeb"))
                        LsMachine(Qp).CptNCDeb = TestVideL(CTrANet2.Enr("CptPceNonConfDeb"))
                        LsMachine(Qp).DateHeureDebut = CTrANet2.Enr("DateHeureDebut")


                        ' Any code other than work, setting or normal stop is restored as a stop.
                        ' The client code from the record is kept when present.
                        Select Case CTrANet2.Enr("CodeTRS")
                            Case CodeTRSTravail
                                LsMachine(Qp).CodeTRSEnCour = CodeTRSTravail
                                ' Only a machine restored in work gets FinProdAEnrON.
                                LsMachine(Qp).FinProdAEnrON = True
                                LsMachine(Qp).CodeTRSClient = CodeTRSTravail
                            Case CodeTRSReglage
                                LsMachine(Qp).CodeTRSEnCour = CodeTRSReglage
                                LsMachine(Qp).CodeTRSClient = CodeTRSReglage
                            Case CodeTRSArretNormal
                                LsMachine(Qp).CodeTRSEnCour = CodeTRSArretNormal
                                LsMachine(Qp).CodeTRSClient = CodeTRSArretNormal
                            Case Else
                                LsMachine(Qp).CodeTRSEnCour = CodeTRSArret
                                If Not String.IsNullOrEmpty(TestVide2(CTrANet2.Enr("CodeTRSClient"))) Then
                                    LsMachine(Qp).CodeTRSClient = CTrANet2.Enr("CodeTRSClient")
                                Else
                                    LsMachine(Qp).CodeTRSClient = CodeTRSArret
                                End If
                        End Select

                        LsMachine(Qp).CodeTRSMAP = ""
                        If NbCodeTRSMAP > 0 Then
                            For Y = 1 To NbCodeTRSMAP
                                ' The match ignores case, and the code is stored in upper case.
                                ' LsCodeTRSMAP is read from index 1.
                                If UCase(CTrANet2.Enr("CodeTRS")) = UCase(LsCodeTRSMAP(Y)) Then
                                    LsMachine(Qp).CodeTRSMAP = UCase(CTrANet2.Enr("CodeTRS"))
                                    Exit For
                                End If
                            Next
                        End If

                        ' This is the record's position in this result, starting at 0.
                        LsMachine(Qp).CptPointDynamique = i


                        ' ReglageEnCour is only set to True here, never reset.
                        If TestVideL(CTrANet2.Enr("TypePointageEnCour")) = 1 Then LsMachine(Qp).ReglageEnCour = True

                        LsMachine(Qp).DateHeureDerniereInfo = Now

                        LsMachine(Qp).NbSecondeMachineDef = TestVideL(CTrANet2.Enr("NbSecMacDef"))
                        LsMachine(Qp).NbSecondeMachineSpecif = TestVideL(CTrANet2.Enr("NbSecMacSpe"))
                        LsMachine(Qp).NbPieceDemarrageSpecif = TestVideL(CTrANet2.Enr("NbPceDemSpecif"))

                        LsMachine(Qp).OfOPActu.NoLancementOF = TestVideL(CTrANet2.Enr("NoLancement"))
                        LsMachine(Qp).NbPieceEnMemeTps = CTrANet2.Enr("NbPieceEnMemeTps")

                        If GererCodeTRSAvtArret Then

                            ' Without a saved previous code, the current CodeTRS is used.
                            If Not String.IsNullOrEmpty(TestVide2(CTrANet2.Enr("CodeTRSAvtArret"))) Then
                                LsMachine(Qp).CodeTRSAvtArNor = CTrANet2.Enr("CodeTRSAvtArret")
                            Else
                                LsMachine(Qp).CodeTRSAvtArNor = CTrANet2.Enr("CodeTRS")
                            End If

                        End If

                        ActElab = True

                    Next


                    SQL = "Select SrOfPnt90J.CodeMachine, SrOfPnt90J.CodeTypeOF, SrOfPnt90J.NoOF, SrOfPnt90J.NoLancement, SrOfPnt90J.NoOP, "
                    SQL = SQL + "Sum(SrOfPnt90J.NbPceConfCal) As SommeDeNbPceConf, Sum(SrOfPnt90J.NbPceNonConfCal) As SommeDeNbPceNonConf, Sum(SrOfPnt90J.NbPceReglCal) As SommeDeNbPceRegl, SrOfPnt90J.CodeTRSActu, "
                    SQL = SQL + "Min(SrOfPnt90J.DateHeureDebut) As MinDeDateHeureDebut, Sum(SrOfPnt90J.TpsEnHeureT) As SommeDeTpsEnHeureT, Sum(SrOfPnt90J.TpsDProd) As SommeDeTpsDProd, Sum(SrOfPnt90J.TpsArret) As SommeDeTpsArret, Sum(SrOfPnt90J.TpsRegl) As SommeDeTpsRegl, Sum(SrOfPnt90J.TpsReg01) As SommeDeTpsReg01, Max(SrOfPnt90J.DateHeureDebut) As MaxDeDateHeureDebut "


                    ' Piece counts are multiplied by NbPieceEnMemeTps, and a Null or 0 multiplier
                    ' counts as 1. A Null count counts as 0. Example: NbPceConf 50 with
                    ' NbPieceEnMemeTps 4 gives 200; with 0 it gives 50.
                    SQL = SQL + "FROM (Select SrDenierPoint.CodeMachine, SrDenierPoint.CodeTypeOF, SrDenierPoint.NoOF, SrDenierPoint.NoLancement, SrDenierPoint.NoOP, SrDenierPoint.CodeTRSActu, Table_PointageTRS.NbPceConf, Table_PointageTRS.NbPceNonConf, Table_PointageTRS.NbPceRegl, IIf([NbPceConf] Is Null,0,IIf([NbPieceEnMemeTps] Is Null,1,IIf([NbPieceEnMemeTps]=0,1,[NbPieceEnMemeTps]))*[NbPceConf]) AS NbPceConfCal, IIf([NbPceNonConf] Is Null,0,IIf([NbPieceEnMemeTps] Is Null,1,IIf([NbPieceEnMemeTps]=0,1,[NbPieceEnMemeTps]))*[NbPceNonConf]) AS NbPceNonConfCal, IIf([NbPceRegl] Is Null,0,IIf([NbPieceEnMemeTps] Is Null,1,IIf([NbPieceEnMemeTps]=0,1,[NbPieceEnMemeTps]))*[NbPceRegl]) AS NbPceReglCal, Table_PointageTRS.DateHeureDebut, Table_PointageTRS.DateHeureFin, Table_PointageTRS.CodeTRS, Table_PointageTRS.TpsEnHeureT, "
                    ' Hours go into buckets by CodeTRS. Quotes in the codes are doubled so they
                    ' stay valid Access string literals.
                    SQL = SQL + "IIf([CodeTRS] ='" + Replace(CodeTRSTravail, "'", "''") + "',[TpsEnHeureT],0) AS TpsDProd, IIf([CodeTRS]='" + Replace(CodeTRSArretNormal, "'", "''") + "',[TpsEnHeureT],0) AS TpsArret, IIf([CodeTRS]='" + Replace(CodeTRSReglage, "'", "''") + "',[TpsEnHeureT],0) AS TpsRegl, IIf([CodeTRS]=[CodeTrsReg],[TpsEnHeureT],0) AS TpsReg01 "
                    ' SrDenierPoint keeps each machine's latest record only when it has an OF and
                    ' a nonzero NoLancement. All records with the same machine, OF type, OF,
                    ' launch and operation are then summed. The RIGHT JOIN keeps records with no
                    ' match in Table_CodeTRSRegr01; their TpsReg01 is 0.
                    SQL = SQL + "From Table_CodeTRSRegr01 RIGHT JOIN ((SELECT Table_PointageTRSMaxNoPointParMac.CodeMachine, Table_PointageTRS.CodeTypeOF, Table_PointageTRS.NoOF, Table_PointageTRS.NoOP, Table_PointageTRS.NoLancement, Table_PointageTRS.CodeTRS AS CodeTRSActu FROM Table_PointageTRS INNER JOIN Table_PointageTRSMaxNoPointParMac ON Table_PointageTRS.CompteurInfo = Table_PointageTRSMaxNoPointParMac.MaxDeCompteurInfo WHERE (((Table_PointageTRS.NoOF) Is Not Null) AND ((Table_PointageTRS.NoLancement)<>0)))  AS SrDenierPoint INNER JOIN Table_PointageTRS ON (SrDenierPoint.NoOP = Table_PointageTRS.NoOP) AND (SrDenierPoint.NoLancement = Table_PointageTRS.NoLancement) AND (SrDenierPoint.NoOF = Table_PointageTRS.NoOF) AND (SrDenierPoint.CodeTypeOF = Table_PointageTRS.CodeTypeOF) AND (SrDenierPoint.CodeMachine = Table_PointageTRS.CodeMachine)) ON Table_CodeTRSRegr01.CodeTrsReg = Table_PointageTRS.CodeTRS "
                    SQL = SQL + "WHERE (((Table_PointageTRS.DateHeureDebut)>=Now()-90)))  AS SrOfPnt90J "
                    SQL = SQL + "GROUP BY SrOfPnt90J.CodeMachine, SrOfPnt90J.CodeTypeOF, SrOfPnt90J.NoOF, SrOfPnt90J.NoLancement, SrOfPnt90J.NoOP, SrOfPnt90J.CodeTRSActu;"

                    ' If the aggregate cannot be opened, the function returns False before the
                    ' recap update.
                    If Not OuvertureTableOuRequeteAccess2016(ch, CTrANet2, SQL) Then Return False


                    For i = 0 To CTrANet2.Table.Rows.Count - 1

                        CTrANet2.Enr = CTrANet2.Table.Rows(i)

                        For Y = 1 To NbMachine

                            ' Modification 1.0.18

                            If UCase(Dimen(LsMachine(Y).CodeMachine)) = UCase(Dimen(CTrANet2.Enr("CodeMachine"))) Then

                                If LsMachine(Y).OfOPActu.NoOF <> 0 Then

                                    ' NoLancementOF was loaded from the latest record above. A
                                    ' zero launch stops the search for this row without cumulating
                                    ' anything.
                                    If LsMachine(Y).OfOPActu.NoLancementOF = 0 Then
                                        ' Si  le lancement offrecap est nul
                                        Exit For
                                    End If

                                    ' on cumule provisoireemnt les NbPceConf et le NonConf dans LsMachine(Y)

                                    LsMachine(Y).NbPceConfCum += TestVideL(CTrANet2.Enr("SommeDeNbPceConf"))
                                    LsMachine(Y).NbPceNonConfCum += TestVideL(CTrANet2.Enr("SommeDeNbPceNonConf"))
                                    LsMachine(Y).NbPceReglCum += TestVideL(CTrANet2.Enr("SommeDeNbPceRegl"))

                                    LsMachine(Y).DateHeureDebOF = CTrANet2.Enr("MinDeDateHeureDebut")

                                    LsMachine(Y).TpsTotEnHSurOF = CTrANet2.Enr("SommeDeTpsEnHeureT")
                                    LsMachine(Y).TpsDPRODEnHSurOF = CTrANet2.Enr("SommeDeTpsDProd")
                                    LsMachine(Y).TpsARRETEnHSurOF = CTrANet2.Enr("SommeDeTpsARRET")
                                    LsMachine(Y).TpsREGLEnHSurOF = CTrANet2.Enr("SommeDeTpsREGL")
                                    LsMachine(Y).TpsReg01EnHSurOF = CTrANet2.Enr("SommeDeTpsReg01")

                                    Exit For

                                End If
                            End If

                        Next

                    Next

                    CTrANet2.Table.Dispose()

                    ' RecalculeIndex is only requested when at least one machine record was
                    ' restored.
                    If ActElab Then EnregistreMessageUDPDansBDD(0, "RecalculeIndex", False)

                    EnregistreMessageUDPDansBDD(0, "MiseAjourDonneeMacEtPlan", False)

                    ' The function returns True only when this last recap update succeeds.
                    If Not MAJTbOFRecapRoutine(0, "IniDonnees", False) Then
                        Return False
                    Else
                        OuvreLesTableTRS = True
                    End If

                Else
                    Return False
                End If
            End If

        End If

    End Function

End Module
