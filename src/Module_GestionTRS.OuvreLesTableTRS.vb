' Rebuilds the machine state and the availability calendar when the application starts, and
' returns True only when the final recap update succeeds. It opens the connection and the pointing
' table, then closes every record that started on an earlier day and queries the GP or ERP system
' for each record that has an order. It loads the calendar into the shared PubLsDispoMac array and
' extends it by one year when it ends within 180 days. It rebuilds the table of the last record
' per machine, which both later joins rely on. Each machine in LsMachine is then restored from its
' last record, from the registry and from 90-day order totals.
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
    ''' when the base opens, the latest records load and the final recap update succeeds.
    ''' </summary>
    Public Function OuvreLesTableTRS() As Boolean

        ' PARAMETRE EN SORTIE :

        ' -	 retourne vrai quand tout ce c'est bien passé


        Dim CLundiLuON As Boolean, CMardiLuON As Boolean, CMercrediLuON As Boolean, CJeudiLuON As Boolean, CVendrediLuON As Boolean, CSamediLuON As Boolean, CDimancheLuON As Boolean

        ' Availability taken from the template week, one flag per weekday, read from the TravailON
        ' column.
        Dim CDispoLundi As Boolean, CDispoMardi As Boolean, CDispoMercredi As Boolean, CDispoJeudi As Boolean
        Dim CDispoVendredi As Boolean, CDispoSamedi As Boolean, CDispoDimanche As Boolean

        ' CDateEnc ends as the last calendar date read, and CDateAjout is the date of each day
        ' added after it.
        Dim CDateDernierJourPlann As Date, CDateEnc As Date, CDateAjout As Date

        Dim Clef As String

        Dim NoMachine As Short, SQL As String

        Dim ValeurLue As String, NoOFLu As Integer

        Dim Y As Integer

        ' Number of distinct weekdays captured so far for the template week; capture stops at 7.
        Dim CptDispoAnOk As Integer
        ' Counts Mondays met in the date-ordered calendar; the template week starts only after the
        ' third one.
        Dim CptLundi As Integer
        ' Left as Nothing here; the opening call at 71 receives it and the loop at 88 reads its
        ' Table, so that call must fill it.
        Dim TablePointageTRS As GestionTableAccess

        Dim MachineRestaureeON As Boolean

        TablePointageTRS = Nothing

        ' Initialisation des indicateurs de jour:

        CLundiLuON = False : CMardiLuON = False : CMercrediLuON = False : CJeudiLuON = False : CVendrediLuON = False : CSamediLuON = False : CDimancheLuON = False
        CptLundi = 0

        ' Stays False unless the final recap update is reached and succeeds.
        OuvreLesTableTRS = False

        ' Set once any machine is restored, so that RecalculeIndex is sent only when LsMachine
        ' actually changed.
        MachineRestaureeON = False

        Dim TbCpt01 As GestionTableAccess
        TbCpt01 = New GestionTableAccess
        Dim ConnexionBDD As OleDbConnection
        ConnexionBDD = Nothing


        ' Opens ConnexionBDD and the pointing table; if it fails, the function returns its initial
        ' False.
        If EnregistreMessageUDPDansBDDOuvertureBDD(ConnexionBDD, TablePointageTRS, TbCpt01, False) Then


            If EnregistreMessageUDPDansBDD(0, "OuvertureConnexionBDD", False) Then

                ' Gives order zero to every record that has an order number but no operation
                ' number, so later joins and TestVideL reads on NoOP find a value.
                SQL = "UPDATE Table_PointageTRS SET "
                SQL = SQL + "Table_PointageTRS.NoOP = 0"
                SQL = SQL + " WHERE (((Table_PointageTRS.NoOF) Is Not Null) And ((Table_PointageTRS.NoOP) Is Null));"

                BDDAccessExecuteRequeteAction(SQL, ConnexionBDD)

                ' Cloture automatique des enregistrements du jour ouverts au rechargement de GTRS :
                ' --------------------------------------------------------------------------------
                Dim i As Integer
                Dim TableDispoMacAn As GestionTableAccess
                Dim CDateEnregistrement As Date

                ' Walks every row loaded by the opening call, whether or not it is still open.
                For i = 0 To TablePointageTRS.Table.Rows.Count - 1

                    TablePointageTRS.Enr = TablePointageTRS.Table.Rows(i)

                    ' Si l'enregistrement n'est pas fermé :

                    CDateEnregistrement = TablePointageTRS.Enr("DateHeureDebut")
                    ' Only the start date is tested: any row that started before today is closed
                    ' again at the end of its own start day, and rows from today are left as they
                    ' are.
                    If CDateEnregistrement.Date < Now.Date Then

                        ' On calcule le Nombre de pce conf et NC et on correcte le TpsT :

                        If TestVideL(TablePointageTRS.Enr("CptPceConfFin")) - TestVideL(TablePointageTRS.Enr("CptPceConfDeb")) > 0 Then
                            ' The conforming count is the counter difference, for example 150 at
                            ' the end minus 120 at the start gives 30; a zero or negative
                            ' difference is stored as 0.
                            TablePointageTRS.Enr("NbPceConf") = TestVideL(TablePointageTRS.Enr("CptPceConfFin")) - TestVideL(TablePointageTRS.Enr("CptPceConfDeb"))
                        Else
                            TablePointageTRS.Enr("NbPceConf") = 0
                        End If

                        ' Same rule for non-conforming parts: the end counter minus the start
                        ' counter, floored at 0.
                        If TestVideL(TablePointageTRS.Enr("CptPceNonConfFin")) - TestVideL(TablePointageTRS.Enr("CptPceNonConfDeb")) > 0 Then
                            TablePointageTRS.Enr("NbPceNonConf") = TestVideL(TablePointageTRS.Enr("CptPceNonConfFin")) - TestVideL(TablePointageTRS.Enr("CptPceNonConfDeb"))
                        Else
                            TablePointageTRS.Enr("NbPceNonConf") = 0
                        End If


                        ' Rebuilds the end as the start date followed by 23:59:59 through string
                        ' conversion, so parsing depends on the current culture's date format.
                        TablePointageTRS.Enr("DateHeureFin") = CDate(CStr(CDateEnregistrement.Date) + " " + CStr(CDate("23:59:59")))

                        ' Total time is in hours: a start at 14:00:00 closed at 23:59:59 gives
                        ' 35999 divided by 3600, about 9.9997 h.
                        TablePointageTRS.Enr("TpsEnHeureT") = RenvoiNbSeconde(TablePointageTRS.Enr("DateHeureDebut"), TablePointageTRS.Enr("DateHeureFin")) / 3600

                        ' Marks the row as closed automatically, and CodeMAJ records that the
                        ' change came from this opening routine.
                        TablePointageTRS.Enr("ClotureAutoDemON") = True
                        TablePointageTRS.Enr("CodeMAJ") = "OuvTb"

                        ' Each closed row is written back at once, inside the loop.
                        BDDAccessModifieEnregistrement(TablePointageTRS, False)

                    End If

                    ' Runs for every row, closed or not, when it has an order type and an order
                    ' number above 0.
                    If Not String.IsNullOrEmpty(TestVide2(TablePointageTRS.Enr("CodeTypeOF"))) Then
                        If TestVideL(TablePointageTRS.Enr("NoOF")) > 0 Then
                            ConnexionGPouERPInterroge(TablePointageTRS.Enr("CodeTypeOF"), TablePointageTRS.Enr("NoOF"), TablePointageTRS.Enr("CodeMachine"), TestVideL(TablePointageTRS.Enr("NoOp")))
                        End If
                    End If

                Next

                ' The table is released before TablePointageTRS is reused for the next queries.
                TablePointageTRS.Table.Dispose()


                ' The date ordering is needed: the Monday counting below relies on it, and it
                ' makes CDateEnc end on the latest date.
                SQL = "SELECT Table_PointageTRSDispoMacAn.* FROM Table_PointageTRSDispoMacAn ORDER BY Table_PointageTRSDispoMacAn.DateJour;"


                TableDispoMacAn = New GestionTableAccess
                TableDispoMacAn.NomTable = "Table_PointageTRSDispoMacAn"

                ' On failure only a log entry is written; the code goes on and reads
                ' TableDispoMacAn.Table.
                If Not OuvertureTableOuRequeteAccess2016(ConnexionBDD, TableDispoMacAn, SQL) Then
                    EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.OuvreLesTableTRS, impossible d'ouvrir la table " + TableDispoMacAn.NomTable + " avec le SQL suivant : " + SQL)
                End If

                PubNbDispoMac = TableDispoMacAn.Table.Rows.Count
                ' Sizes the array 0..N while entries are stored from index 1, so slot 0 is unused;
                ' 365 rows fill indices 1 to 365.
                ReDim PubLsDispoMac(PubNbDispoMac)

                ' Stays 0 when today's date is not in the calendar.
                PubNoJourPlanEnJour = 0

                For i = 0 To TableDispoMacAn.Table.Rows.Count - 1

                    TableDispoMacAn.Enr = TableDispoMacAn.Table.Rows(i)

                    ' Once seven weekdays are captured, the rest of the rows only fill the array.
                    If CptDispoAnOk < 7 Then


                        ' The template week starts after the third Monday in the date-ordered
                        ' calendar. Until CptLundi reaches 3, only Mondays are counted. After that,
                        ' the first occurrence of each weekday is recorded once, until seven days
                        ' are collected.
                        If CptLundi < 3 Then
                            ' With Sunday as the first day, Weekday gives 1 for Sunday, 2 for
                            ' Monday and so on up to 7 for Saturday.
                            Select Case Weekday(TableDispoMacAn.Enr("DateJour"), FirstDayOfWeek.Sunday)
                                Case 2
                                    ' The third Monday is itself counted here and not recorded, so
                                    ' the template runs from the Tuesday after it through the
                                    ' fourth Monday.
                                    CptLundi = CptLundi + 1
                            End Select

                        Else

                            Select Case Weekday(TableDispoMacAn.Enr("DateJour"), FirstDayOfWeek.Sunday)

                                ' Mondays are still counted here, but only the first one met in
                                ' this branch sets CDispoLundi.
                                Case 2
                                    CptLundi = CptLundi + 1
                                    ' Exit Select skips a weekday already captured, so a later
                                    ' date of the same weekday cannot overwrite the template
                                    ' value.
                                    If CLundiLuON = True Then Exit Select
                                    CDispoLundi = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CLundiLuON = True

                                Case 3
                                    If CMardiLuON = True Then Exit Select
                                    CDispoMardi = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CMardiLuON = True

                                Case 4
                                    If CMercrediLuON = True Then Exit Select
                                    CDispoMercredi = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CMercrediLuON = True

                                Case 5
                                    If CJeudiLuON = True Then Exit Select
                                    CDispoJeudi = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CJeudiLuON = True
                                Case 6
                                    If CVendrediLuON = True Then Exit Select
                                    CDispoVendredi = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CVendrediLuON = True
                                Case 7
                                    If CSamediLuON = True Then Exit Select
                                    CDispoSamedi = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CSamediLuON = True
                                Case 1
                                    If CDimancheLuON = True Then Exit Select
                                    CDispoDimanche = TableDispoMacAn.Enr("TravailON")
                                    CptDispoAnOk = CptDispoAnOk + 1
                                    CDimancheLuON = True
                            End Select

                        End If

                    End If


                    ' Because rows are date-ordered, this ends as the latest calendar date.
                    CDateEnc = TableDispoMacAn.Enr("DateJour")

                    ' Copies the row into the 1-based array, so row i goes to slot i + 1.
                    PubLsDispoMac(i + 1).DateJour = TableDispoMacAn.Enr("DateJour")
                    PubLsDispoMac(i + 1).TravailON = TableDispoMacAn.Enr("TravailON")

                    ' Remembers the array index of today, used as the current planning day.
                    If PubLsDispoMac(i + 1).DateJour.Date = Now.Date Then PubNoJourPlanEnJour = i + 1

                Next

                ' Si la dernière date est inférieure à 180 jours à partir d'aujourd'hui, on ajoute 1 an
                ' An empty calendar (new base) starts today.
                If PubNbDispoMac = 0 Then CDateEnc = Now.Date.AddDays(-1)
                ' Extends the calendar when its last date is less than 180 days ahead; for
                ' example, a last date 100 days ahead adds days up to one year after that date.
                If DateDiff(DateInterval.Day, Now, CDateEnc, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 180 Then

                    ' Added days stop one year after the last existing date, which is 365 or 366
                    ' days.
                    CDateDernierJourPlann = DateAdd(DateInterval.Year, 1, CDateEnc)

                    ' The 370 limit exceeds any one-year span, so the loop always ends through the
                    ' date test at 236.
                    For i = 1 To 370

                        CDateAjout = DateAdd(DateInterval.Day, i, CDateEnc)
                        If CDateAjout > CDateDernierJourPlann Then Exit For

                        ' New rows are built on the open table and inserted one by one; they are
                        ' not copied into PubLsDispoMac during this call.
                        TableDispoMacAn.Enr = TableDispoMacAn.Table.NewRow

                        TableDispoMacAn.Enr("DateJour") = CDateAjout

                        Select Case Weekday(CDateAjout, FirstDayOfWeek.Sunday)

                            ' Monday to Friday are always set as working days; only Saturday and
                            ' Sunday take the template values, which stay False if the template
                            ' week was never completed.
                            Case 2
                                TableDispoMacAn.Enr("TravailON") = True
                            Case 3
                                TableDispoMacAn.Enr("TravailON") = True
                            Case 4
                                TableDispoMacAn.Enr("TravailON") = True
                            Case 5
                                TableDispoMacAn.Enr("TravailON") = True
                            Case 6
                                TableDispoMacAn.Enr("TravailON") = True
                            Case 7
                                TableDispoMacAn.Enr("TravailON") = CDispoSamedi
                            Case 1
                                TableDispoMacAn.Enr("TravailON") = CDispoDimanche

                        End Select

                        ' Each new day is inserted on its own as it is built.
                        BDDAccessAjouteEnregistrement(TableDispoMacAn, False)

                    Next

                End If

                TableDispoMacAn.Table.Dispose()

                TableDispoMacAn = Nothing

                ' Empties the per-machine maximum table before it is filled again below.
                SQL = "DELETE Table_PointageTRSMaxNoPointParMac.CodeMachine "
                SQL = SQL + "FROM Table_PointageTRSMaxNoPointParMac;"

                BDDAccessExecuteRequeteAction(SQL, ConnexionBDD)

                ' Stores, for each machine, the highest CompteurInfo among records with a CodeTRS
                ' that started within the last 90 days; a machine with no such record gets no row
                ' and is not restored below.
                SQL = "INSERT INTO Table_PointageTRSMaxNoPointParMac "
                SQL = SQL + "( CodeMachine, MaxDeCompteurInfo ) "
                SQL = SQL + "SELECT Table_PointageTRS.CodeMachine, Max(Table_PointageTRS.CompteurInfo) AS MaxDeCompteurInfo "
                SQL = SQL + "FROM Table_PointageTRS "
                ' In the database's date arithmetic, Now()-90 means 90 days before now.
                SQL = SQL + "WHERE (((Table_PointageTRS.CodeTRS) Is Not Null) And ((Table_PointageTRS.DateHeureDebut)>=Now()-90)) "
                SQL = SQL + "GROUP BY Table_PointageTRS.CodeMachine;"

                BDDAccessExecuteRequeteAction(SQL, ConnexionBDD)


                PauseEnSeconde(1)

                ' Chargement au démarrage des dernières données de pointage des machines dans la mémoire GTRS

                SQL = "Select Table_PointageTRS.* "
                ' Joining on CompteurInfo alone returns the single latest record of each machine
                ' listed in the maximum table.
                SQL = SQL + "FROM Table_PointageTRSMaxNoPointParMac "
                SQL = SQL + "INNER JOIN Table_PointageTRS "
                SQL = SQL + "On Table_PointageTRSMaxNoPointParMac.MaxDeCompteurInfo = Table_PointageTRS.CompteurInfo;"

                ' If this query fails, the Else at 468 returns False.
                If OuvertureTableOuRequeteAccess2016(ConnexionBDD, TablePointageTRS, SQL) Then


                    For i = 0 To TablePointageTRS.Table.Rows.Count - 1

                        TablePointageTRS.Enr = TablePointageTRS.Table.Rows(i)

                        ' VerifieLsMachine returns the LsMachine index for the record's machine
                        ' and is given its last counters and order fields.
                        NoMachine = VerifieLsMachine(TablePointageTRS.Enr("CodeMachine"), 4, TablePointageTRS.Enr("CompteurMachine"), TestVide2(TablePointageTRS.Enr("CodeTypeOF")), TestVideL(TablePointageTRS.Enr("NoOF")), TestVideL(TablePointageTRS.Enr("CptPceConfFin")), TestVideL(TablePointageTRS.Enr("CptPceNonConfFin")), TestVideL(TablePointageTRS.Enr("NoOP")))


                        ' Values saved in the registry before a linked change are restored only
                        ' when PubChgtCTrsLieOFRepOfPrec is set.
                        If PubChgtCTrsLieOFRepOfPrec Then

                            ' One registry key per machine, under the TRS parameter key, holds the
                            ' saved order fields.
                            Clef = PubNomClefParamTRS + "\" + LsMachine(NoMachine).CodeMachine + "\NoOFAvtNoOFLieCTrs"
                            ' Registry.GetValue returns the default "" when the value is absent,
                            ' and Nothing when the key itself is absent; TestVide2 is applied to
                            ' the result.
                            ValeurLue = TestVide2(Registry.GetValue(Clef, "NoOF", ""))

                            If Not String.IsNullOrEmpty(ValeurLue) Then
                                NoOFLu = Val(ValeurLue)
                                ' Val reads the leading number; a zero or unreadable order number
                                ' restores nothing from the key.
                                If NoOFLu <> 0 Then
                                    ' Néousr renseignons les infos enregistrées en Regis

                                    ' Récupérons puis déclarons le type De l'OF
                                    ValeurLue = TestVide2(Registry.GetValue(Clef, "CodeTypeOF", ""))
                                    LsMachine(NoMachine).CdTpOFAvtChgtLieCTrs = ValeurLue
                                    ' Récupérons puis déclarons le NoOF
                                    LsMachine(NoMachine).NoOFAvtChgtLieCTrs = NoOFLu


                                    'Récupérons puis déclarons le NoLancemement
                                    ValeurLue = TestVide2(Registry.GetValue(Clef, "NoLancement", ""))
                                    LsMachine(NoMachine).NoLancAvtChgtLieCTrs = Val(ValeurLue)


                                    ' Récupérons puis déclarons le NoOP
                                    ValeurLue = TestVide2(Registry.GetValue(Clef, "NoOP", ""))
                                    LsMachine(NoMachine).NoOPAvtChgtLieCTrs = Val(ValeurLue)

                                    ValeurLue = TestVide2(Registry.GetValue(Clef, "CptDynTbOFRecap", ""))
                                    ' An empty value leaves the current dynamic counter unchanged
                                    ' instead of setting it to 0.
                                    If Not String.IsNullOrEmpty(ValeurLue) Then LsMachine(NoMachine).CptDynRecChgtLieCTrs = Val(ValeurLue)
                                End If
                            End If
                        End If

                        ' The start counters and the start time come from the last record, so the
                        ' counts that follow continue from it.
                        LsMachine(NoMachine).CptConfDeb = TestVideL(TablePointageTRS.Enr("CptPceConfDeb"))
                        LsMachine(NoMachine).CptNCDeb = TestVideL(TablePointageTRS.Enr("CptPceNonConfDeb"))
                        LsMachine(NoMachine).DateHeureDebut = TablePointageTRS.Enr("DateHeureDebut")


                        ' Work, setting and normal stop are kept as they are; work also sets
                        ' FinProdAEnrON.
                        Select Case TablePointageTRS.Enr("CodeTRS")
                            Case CodeTRSTravail
                                LsMachine(NoMachine).CodeTRSEnCour = CodeTRSTravail
                                LsMachine(NoMachine).FinProdAEnrON = True
                                LsMachine(NoMachine).CodeTRSClient = CodeTRSTravail
                            Case CodeTRSReglage
                                LsMachine(NoMachine).CodeTRSEnCour = CodeTRSReglage
                                LsMachine(NoMachine).CodeTRSClient = CodeTRSReglage
                            Case CodeTRSArretNormal
                                LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArretNormal
                                LsMachine(NoMachine).CodeTRSClient = CodeTRSArretNormal
                            ' Any other code becomes a plain stop, while the client code keeps the
                            ' stored CodeTRSClient, or falls back to the stop code when that is
                            ' empty.
                            Case Else
                                LsMachine(NoMachine).CodeTRSEnCour = CodeTRSArret
                                If Not String.IsNullOrEmpty(TestVide2(TablePointageTRS.Enr("CodeTRSClient"))) Then
                                    LsMachine(NoMachine).CodeTRSClient = TablePointageTRS.Enr("CodeTRSClient")
                                Else
                                    LsMachine(NoMachine).CodeTRSClient = CodeTRSArret
                                End If
                        End Select

                        ' Cleared first, then set only when the stored CodeTRS matches an entry of
                        ' LsCodeTRSMAP 1..NbCodeTRSMAP, with case ignored.
                        LsMachine(NoMachine).CodeTRSMAP = ""
                        If NbCodeTRSMAP > 0 Then
                            For Y = 1 To NbCodeTRSMAP
                                If UCase(TablePointageTRS.Enr("CodeTRS")) = UCase(LsCodeTRSMAP(Y)) Then
                                    LsMachine(NoMachine).CodeTRSMAP = UCase(TablePointageTRS.Enr("CodeTRS"))
                                    Exit For
                                End If
                            Next
                        End If

                        ' The row index from the query becomes the machine's dynamic counter, so
                        ' the first restored machine gets 0.
                        LsMachine(NoMachine).CptPointDynamique = i


                        ' Only sets the setting flag; a record of another type leaves the existing
                        ' value untouched.
                        If TestVideL(TablePointageTRS.Enr("TypePointageEnCour")) = 1 Then LsMachine(NoMachine).ReglageEnCour = True

                        ' Stamped with the restore time, not with a time taken from the record.
                        LsMachine(NoMachine).DateHeureDerniereInfo = Now

                        LsMachine(NoMachine).NbSecondeMachineDef = TestVideL(TablePointageTRS.Enr("NbSecMacDef"))
                        LsMachine(NoMachine).NbSecondeMachineSpecif = TestVideL(TablePointageTRS.Enr("NbSecMacSpe"))
                        LsMachine(NoMachine).NbPieceDemarrageSpecif = TestVideL(TablePointageTRS.Enr("NbPceDemSpecif"))

                        ' The launch number restored here is tested at 427 to decide whether
                        ' 90-day totals are applied.
                        LsMachine(NoMachine).OfOPActu.NoLancementOF = TestVideL(TablePointageTRS.Enr("NoLancement"))
                        LsMachine(NoMachine).NbPieceEnMemeTps = TablePointageTRS.Enr("NbPieceEnMemeTps")

                        ' When enabled, the code before stop falls back to the current CodeTRS if
                        ' the record has none.
                        If GererCodeTRSAvtArret Then

                            If Not String.IsNullOrEmpty(TestVide2(TablePointageTRS.Enr("CodeTRSAvtArret"))) Then
                                LsMachine(NoMachine).CodeTRSAvtArNor = TablePointageTRS.Enr("CodeTRSAvtArret")
                            Else
                                LsMachine(NoMachine).CodeTRSAvtArNor = TablePointageTRS.Enr("CodeTRS")
                            End If

                        End If

                        MachineRestaureeON = True

                    Next


                    ' Totals, per machine, over the last 90 days of the order, launch and
                    ' operation of each machine's last record.
                    SQL = "Select SrOfPnt90J.CodeMachine, SrOfPnt90J.CodeTypeOF, SrOfPnt90J.NoOF, SrOfPnt90J.NoLancement, SrOfPnt90J.NoOP, "
                    SQL = SQL + "Sum(SrOfPnt90J.NbPceConfCal) As SommeDeNbPceConf, Sum(SrOfPnt90J.NbPceNonConfCal) As SommeDeNbPceNonConf, Sum(SrOfPnt90J.NbPceReglCal) As SommeDeNbPceRegl, SrOfPnt90J.CodeTRSActu, "
                    SQL = SQL + "Min(SrOfPnt90J.DateHeureDebut) As MinDeDateHeureDebut, Sum(SrOfPnt90J.TpsEnHeureT) As SommeDeTpsEnHeureT, Sum(SrOfPnt90J.TpsDProd) As SommeDeTpsDProd, Sum(SrOfPnt90J.TpsArret) As SommeDeTpsArret, Sum(SrOfPnt90J.TpsRegl) As SommeDeTpsRegl, Sum(SrOfPnt90J.TpsReg01) As SommeDeTpsReg01, Max(SrOfPnt90J.DateHeureDebut) As MaxDeDateHeureDebut "


                    ' Null counts give 0, and counts are multiplied by NbPieceEnMemeTps, with null
                    ' or 0 treated as 1; for example, 10 conforming parts with 2 parts at a time
                    ' give 20.
                    SQL = SQL + "FROM (Select SrDenierPoint.CodeMachine, SrDenierPoint.CodeTypeOF, SrDenierPoint.NoOF, SrDenierPoint.NoLancement, SrDenierPoint.NoOP, SrDenierPoint.CodeTRSActu, Table_PointageTRS.NbPceConf, Table_PointageTRS.NbPceNonConf, Table_PointageTRS.NbPceRegl, IIf([NbPceConf] Is Null,0,IIf([NbPieceEnMemeTps] Is Null,1,IIf([NbPieceEnMemeTps]=0,1,[NbPieceEnMemeTps]))*[NbPceConf]) AS NbPceConfCal, IIf([NbPceNonConf] Is Null,0,IIf([NbPieceEnMemeTps] Is Null,1,IIf([NbPieceEnMemeTps]=0,1,[NbPieceEnMemeTps]))*[NbPceNonConf]) AS NbPceNonConfCal, IIf([NbPceRegl] Is Null,0,IIf([NbPieceEnMemeTps] Is Null,1,IIf([NbPieceEnMemeTps]=0,1,[NbPieceEnMemeTps]))*[NbPceRegl]) AS NbPceReglCal, Table_PointageTRS.DateHeureDebut, Table_PointageTRS.DateHeureFin, Table_PointageTRS.CodeTRS, Table_PointageTRS.TpsEnHeureT, "
                    ' Splits each record's hours by its code into production, normal stop and
                    ' setting; codes are embedded with their quotes doubled.
                    SQL = SQL + "IIf([CodeTRS] ='" + Replace(CodeTRSTravail, "'", "''") + "',[TpsEnHeureT],0) AS TpsDProd, IIf([CodeTRS]='" + Replace(CodeTRSArretNormal, "'", "''") + "',[TpsEnHeureT],0) AS TpsArret, IIf([CodeTRS]='" + Replace(CodeTRSReglage, "'", "''") + "',[TpsEnHeureT],0) AS TpsRegl, IIf([CodeTRS]=[CodeTrsReg],[TpsEnHeureT],0) AS TpsReg01 "
                    ' The inner query keeps machines whose last record has an order number and a
                    ' non-zero launch. The RIGHT JOIN keeps records whose code is not in
                    ' Table_CodeTRSRegr01, and those add 0 to TpsReg01.
                    SQL = SQL + "From Table_CodeTRSRegr01 RIGHT JOIN ((SELECT Table_PointageTRSMaxNoPointParMac.CodeMachine, Table_PointageTRS.CodeTypeOF, Table_PointageTRS.NoOF, Table_PointageTRS.NoOP, Table_PointageTRS.NoLancement, Table_PointageTRS.CodeTRS AS CodeTRSActu FROM Table_PointageTRS INNER JOIN Table_PointageTRSMaxNoPointParMac ON Table_PointageTRS.CompteurInfo = Table_PointageTRSMaxNoPointParMac.MaxDeCompteurInfo WHERE (((Table_PointageTRS.NoOF) Is Not Null) AND ((Table_PointageTRS.NoLancement)<>0)))  AS SrDenierPoint INNER JOIN Table_PointageTRS ON (SrDenierPoint.NoOP = Table_PointageTRS.NoOP) AND (SrDenierPoint.NoLancement = Table_PointageTRS.NoLancement) AND (SrDenierPoint.NoOF = Table_PointageTRS.NoOF) AND (SrDenierPoint.CodeTypeOF = Table_PointageTRS.CodeTypeOF) AND (SrDenierPoint.CodeMachine = Table_PointageTRS.CodeMachine)) ON Table_CodeTRSRegr01.CodeTrsReg = Table_PointageTRS.CodeTRS "
                    SQL = SQL + "WHERE (((Table_PointageTRS.DateHeureDebut)>=Now()-90)))  AS SrOfPnt90J "
                    SQL = SQL + "GROUP BY SrOfPnt90J.CodeMachine, SrOfPnt90J.CodeTypeOF, SrOfPnt90J.NoOF, SrOfPnt90J.NoLancement, SrOfPnt90J.NoOP, SrOfPnt90J.CodeTRSActu;"

                    ' Reuses TablePointageTRS for the totals; failure returns False before any
                    ' total is applied.
                    If Not OuvertureTableOuRequeteAccess2016(ConnexionBDD, TablePointageTRS, SQL) Then Return False


                    For i = 0 To TablePointageTRS.Table.Rows.Count - 1

                        TablePointageTRS.Enr = TablePointageTRS.Table.Rows(i)

                        ' Linear search for the machine; codes are compared after Dimen and with
                        ' case ignored, and only the first match with an active order is updated.
                        For Y = 1 To NbMachine

                            ' Modification 1.0.18

                            If UCase(Dimen(LsMachine(Y).CodeMachine)) = UCase(Dimen(TablePointageTRS.Enr("CodeMachine"))) Then

                                ' Machines without a current order number get no totals.
                                If LsMachine(Y).OfOPActu.NoOF <> 0 Then

                                    ' A zero launch number leaves the machine without totals and
                                    ' stops the search for this row.
                                    If LsMachine(Y).OfOPActu.NoLancementOF = 0 Then
                                        ' Si  le lancement offrecap est nul
                                        Exit For
                                    End If

                                    ' on cumule provisoireemnt les NbPceConf et le NonConf dans LsMachine(Y)

                                    LsMachine(Y).NbPceConfCum += TestVideL(TablePointageTRS.Enr("SommeDeNbPceConf"))
                                    ' Piece counts are added to whatever LsMachine already holds,
                                    ' while the time fields below are overwritten.
                                    LsMachine(Y).NbPceNonConfCum += TestVideL(TablePointageTRS.Enr("SommeDeNbPceNonConf"))
                                    LsMachine(Y).NbPceReglCum += TestVideL(TablePointageTRS.Enr("SommeDeNbPceRegl"))

                                    LsMachine(Y).DateHeureDebOF = TablePointageTRS.Enr("MinDeDateHeureDebut")

                                    LsMachine(Y).TpsTotEnHSurOF = TablePointageTRS.Enr("SommeDeTpsEnHeureT")
                                    LsMachine(Y).TpsDPRODEnHSurOF = TablePointageTRS.Enr("SommeDeTpsDProd")
                                    ' DataRow column lookup ignores case when there is no exact
                                    ' match, so SommeDeTpsARRET reads the SommeDeTpsArret alias.
                                    LsMachine(Y).TpsARRETEnHSurOF = TablePointageTRS.Enr("SommeDeTpsARRET")
                                    LsMachine(Y).TpsREGLEnHSurOF = TablePointageTRS.Enr("SommeDeTpsREGL")
                                    LsMachine(Y).TpsReg01EnHSurOF = TablePointageTRS.Enr("SommeDeTpsReg01")

                                    Exit For

                                End If
                            End If

                        Next

                    Next

                    TablePointageTRS.Table.Dispose()

                    ' The index recalculation is requested only when at least one machine was
                    ' restored from its last record.
                    If MachineRestaureeON Then EnregistreMessageUDPDansBDD(0, "RecalculeIndex", False)

                    EnregistreMessageUDPDansBDD(0, "MiseAjourDonneeMacEtPlan", False)

                    ' The recap initialisation is the last step, and its success is the only way
                    ' the function returns True.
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
