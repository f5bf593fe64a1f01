' Loads each machine's two daily shift time windows, its MacSuiviON flag and, once per machine,
' its availability table into the shared LsMachine array, reading the rows of
' Table_PointageTRSCodeMachine through the given OleDb connection. A machine number of 0 refreshes
' every machine from 1 to NbMachine, and any other number refreshes only that machine. For each
' machine, the shift hours are first set to the defaults held in PubHeureEquipDef and then
' overwritten from the first database row whose CodeMachine matches. The availability table is
' copied from PubLsDispoMac only while LsDispoMacAJourON is False, and that flag is then set so
' later calls leave it alone.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Module Module_GestionTRS

    ''' <summary>
    ''' BvNoMachine picks the scope: 0 means all machines, and any other value is an index into
    ''' LsMachine. Because it is passed ByVal, the procedure reuses it as a loop counter without
    ''' changing the caller's value. Nothing is returned. All results are written into LsMachine,
    ''' and a failure to open the table is only logged before the procedure carries on.
    ''' </summary>
    Private Sub EnregistreMessageUDPDansBDDMiseAjourDonneeMacEtPlan(ByRef ConnexionBDD As OleDbConnection, ByVal BvNoMachine As Short)

        Dim BvSQL As String
        Dim BvBolOK As Boolean
        Dim BvNoEnr As Integer
        ' Wrapper that holds the table name, the filled Table after opening, and Enr as the
        ' current row being read. It is created here and released at the end of the procedure.
        Dim EnrDonnneMachine As GestionTableAccess

        'ANOMALIE_225 --------------------------------------------------------------------------------------------------------------------
        EnrDonnneMachine = New GestionTableAccess
        ' NomTable is set before the open call so that the same name can appear in either error
        ' message.
        EnrDonnneMachine.NomTable = "Table_PointageTRSCodeMachine"

        ' With machine 0, the whole table is loaded because every machine will be looked up in
        ' memory. Otherwise the query is narrowed to the one machine's code.
        If BvNoMachine = 0 Then
            ' An empty SQL string is passed, so the whole table is opened by the name set in
            ' NomTable.
            BvBolOK = OuvertureTableOuRequeteAccess2016(ConnexionBDD, EnrDonnneMachine, "")
            If BvBolOK = False Then EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.EnregistreMessageUDPDansBDDMiseAjourDonneeMacEtPlan, impossible d'ouvrir la table " & EnrDonnneMachine.NomTable)
        Else
            ' Single quotes in the machine code are doubled so that a code such as AB'C becomes
            ' 'AB''C' inside the SQL literal instead of ending the string early.
            BvSQL = "SELECT Table_PointageTRSCodeMachine.* FROM Table_PointageTRSCodeMachine" &
                    " WHERE CodeMachine='" & Replace(LsMachine(BvNoMachine).CodeMachine, "'", "''") & "';"
            ' The result is logged but does not stop the procedure. Execution always continues to
            ' the row loops below.
            BvBolOK = OuvertureTableOuRequeteAccess2016(ConnexionBDD, EnrDonnneMachine, BvSQL)
            If BvBolOK = False Then EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.EnregistreMessageUDPDansBDDMiseAjourDonneeMacEtPlan, impossible d'ouvrir la table " & EnrDonnneMachine.NomTable & " avec le SQL suivant : " & BvSQL)
        End If
        'fin ANOMALIE_225

        If BvNoMachine = 0 Then
            ' First pass over all machines: the shift hours are reset to the defaults before any
            ' row is read. A machine with no matching row then ends with the defaults rather than
            ' with whatever it held before.
            For BvNoMachine = 1 To NbMachine
                'ANOMALIE_225 sinon prend des valeurs de la machine précédente
                LsMachine(BvNoMachine).HeureDebEquipe01LU = PubHeureEquipDef(1).HeureDebEquipe01
                ' The two-letter suffix LU, MA, ME, JE, VE, SA or DI is always paired with the
                ' same PubHeureEquipDef index, from 1 to 7 in that order. The same mapping is
                ' repeated for the end of shift 1 and for both times of shift 2.
                LsMachine(BvNoMachine).HeureDebEquipe01MA = PubHeureEquipDef(2).HeureDebEquipe01
                LsMachine(BvNoMachine).HeureDebEquipe01ME = PubHeureEquipDef(3).HeureDebEquipe01
                LsMachine(BvNoMachine).HeureDebEquipe01JE = PubHeureEquipDef(4).HeureDebEquipe01
                LsMachine(BvNoMachine).HeureDebEquipe01VE = PubHeureEquipDef(5).HeureDebEquipe01
                LsMachine(BvNoMachine).HeureDebEquipe01SA = PubHeureEquipDef(6).HeureDebEquipe01
                LsMachine(BvNoMachine).HeureDebEquipe01DI = PubHeureEquipDef(7).HeureDebEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01LU = PubHeureEquipDef(1).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01MA = PubHeureEquipDef(2).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01ME = PubHeureEquipDef(3).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01JE = PubHeureEquipDef(4).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01VE = PubHeureEquipDef(5).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01SA = PubHeureEquipDef(6).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureFinEquipe01DI = PubHeureEquipDef(7).HeureFinEquipe01
                LsMachine(BvNoMachine).HeureDebEquipe02LU = PubHeureEquipDef(1).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureDebEquipe02MA = PubHeureEquipDef(2).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureDebEquipe02ME = PubHeureEquipDef(3).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureDebEquipe02JE = PubHeureEquipDef(4).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureDebEquipe02VE = PubHeureEquipDef(5).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureDebEquipe02SA = PubHeureEquipDef(6).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureDebEquipe02DI = PubHeureEquipDef(7).HeureDebEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02LU = PubHeureEquipDef(1).HeureFinEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02MA = PubHeureEquipDef(2).HeureFinEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02ME = PubHeureEquipDef(3).HeureFinEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02JE = PubHeureEquipDef(4).HeureFinEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02VE = PubHeureEquipDef(5).HeureFinEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02SA = PubHeureEquipDef(6).HeureFinEquipe02
                LsMachine(BvNoMachine).HeureFinEquipe02DI = PubHeureEquipDef(7).HeureFinEquipe02
            Next BvNoMachine
            'Fin ANOMALIE_225

            For BvNoMachine = 1 To NbMachine
                ' Second pass: every row is scanned for each machine. With M machines and R rows,
                ' this means up to M × R comparisons.
                For BvNoEnr = 0 To EnrDonnneMachine.Table.Rows.Count - 1
                    EnrDonnneMachine.Enr = EnrDonnneMachine.Table.Rows(BvNoEnr)
                    ' The match ignores case because both sides are upper-cased, and both go
                    ' through the same Dimen call with the same arguments. So the code typed for
                    ' the machine and the code stored in the row only need to agree after that
                    ' shared transformation.
                    If Dimen(Microsoft.VisualBasic.UCase(LsMachine(BvNoMachine).CodeMachine), False, False) = Dimen(Microsoft.VisualBasic.UCase(EnrDonnneMachine.Enr.Item("CodeMachine")), False, False) Then

                        ' Each of the 28 shift-time columns goes through TestVideDate before it is
                        ' stored. Only a row that matches replaces the defaults set in the first
                        ' pass.
                        LsMachine(BvNoMachine).HeureDebEquipe01LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01LU"))
                        LsMachine(BvNoMachine).HeureDebEquipe01MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01MA"))
                        LsMachine(BvNoMachine).HeureDebEquipe01ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01ME"))
                        LsMachine(BvNoMachine).HeureDebEquipe01JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01JE"))
                        LsMachine(BvNoMachine).HeureDebEquipe01VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01VE"))
                        LsMachine(BvNoMachine).HeureDebEquipe01SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01SA"))
                        LsMachine(BvNoMachine).HeureDebEquipe01DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01DI"))
                        LsMachine(BvNoMachine).HeureFinEquipe01LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01LU"))
                        LsMachine(BvNoMachine).HeureFinEquipe01MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01MA"))
                        LsMachine(BvNoMachine).HeureFinEquipe01ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01ME"))
                        LsMachine(BvNoMachine).HeureFinEquipe01JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01JE"))
                        LsMachine(BvNoMachine).HeureFinEquipe01VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01VE"))
                        LsMachine(BvNoMachine).HeureFinEquipe01SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01SA"))
                        LsMachine(BvNoMachine).HeureFinEquipe01DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01DI"))
                        LsMachine(BvNoMachine).HeureDebEquipe02LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02LU"))
                        LsMachine(BvNoMachine).HeureDebEquipe02MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02MA"))
                        LsMachine(BvNoMachine).HeureDebEquipe02ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02ME"))
                        LsMachine(BvNoMachine).HeureDebEquipe02JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02JE"))
                        LsMachine(BvNoMachine).HeureDebEquipe02VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02VE"))
                        LsMachine(BvNoMachine).HeureDebEquipe02SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02SA"))
                        LsMachine(BvNoMachine).HeureDebEquipe02DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02DI"))
                        LsMachine(BvNoMachine).HeureFinEquipe02LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02LU"))
                        LsMachine(BvNoMachine).HeureFinEquipe02MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02MA"))
                        LsMachine(BvNoMachine).HeureFinEquipe02ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02ME"))
                        LsMachine(BvNoMachine).HeureFinEquipe02JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02JE"))
                        LsMachine(BvNoMachine).HeureFinEquipe02VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02VE"))
                        LsMachine(BvNoMachine).HeureFinEquipe02SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02SA"))
                        LsMachine(BvNoMachine).HeureFinEquipe02DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02DI"))

                        ' MacSuiviON is assigned straight from the row, with no TestVideDate step.
                        ' It relies on Option Strict Off for any conversion to the field's type.
                        LsMachine(BvNoMachine).MacSuiviON = EnrDonnneMachine.Enr.Item("MacSuiviON")

                        ' Only the first matching row is used. If several rows share a code, the
                        ' later ones are ignored for this machine.
                        Exit For
                    End If
                Next BvNoEnr
                ' The availability table is copied only once per machine. After the flag is set,
                ' later calls keep the machine's existing LsDispoMac contents untouched.
                If LsMachine(BvNoMachine).LsDispoMacAJourON = False Then
                    ' ReDim without Preserve discards any previous contents and sizes the array at
                    ' 50 slots beyond the shared count. For example, with PubNbDispoMac = 10 the
                    ' bounds are 0 to 60, slots 1 to 10 are filled below, and slot 0 and slots 11
                    ' to 60 keep default values.
                    ReDim LsMachine(BvNoMachine).LsDispoMac(0 To PubNbDispoMac + 50)   'ANOMALIE_281 modif 350 par 50
                    ' Copying starts at index 1, matching the 1-based use of PubLsDispoMac, so
                    ' index 0 of the machine's array is left unfilled.
                    For BvNoEnr = 1 To PubNbDispoMac    'Tableau des disponibilités
                        LsMachine(BvNoMachine).LsDispoMac(BvNoEnr) = PubLsDispoMac(BvNoEnr)
                    Next
                    ' Setting the flag here makes the block above run once for this machine,
                    ' unless other code clears LsDispoMacAJourON.
                    LsMachine(BvNoMachine).LsDispoMacAJourON = True
                End If
            Next
        Else
            'ANOMALIE_225 sinon prend des valeurs de la machine précédente
            LsMachine(BvNoMachine).HeureDebEquipe01LU = PubHeureEquipDef(1).HeureDebEquipe01
            ' Single-machine path: the same defaults are applied to this one machine only, so a
            ' missing row leaves it with PubHeureEquipDef values. The same index-to-suffix mapping
            ' as in the all-machines loop is used.
            LsMachine(BvNoMachine).HeureDebEquipe01MA = PubHeureEquipDef(2).HeureDebEquipe01
            LsMachine(BvNoMachine).HeureDebEquipe01ME = PubHeureEquipDef(3).HeureDebEquipe01
            LsMachine(BvNoMachine).HeureDebEquipe01JE = PubHeureEquipDef(4).HeureDebEquipe01
            LsMachine(BvNoMachine).HeureDebEquipe01VE = PubHeureEquipDef(5).HeureDebEquipe01
            LsMachine(BvNoMachine).HeureDebEquipe01SA = PubHeureEquipDef(6).HeureDebEquipe01
            LsMachine(BvNoMachine).HeureDebEquipe01DI = PubHeureEquipDef(7).HeureDebEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01LU = PubHeureEquipDef(1).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01MA = PubHeureEquipDef(2).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01ME = PubHeureEquipDef(3).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01JE = PubHeureEquipDef(4).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01VE = PubHeureEquipDef(5).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01SA = PubHeureEquipDef(6).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureFinEquipe01DI = PubHeureEquipDef(7).HeureFinEquipe01
            LsMachine(BvNoMachine).HeureDebEquipe02LU = PubHeureEquipDef(1).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureDebEquipe02MA = PubHeureEquipDef(2).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureDebEquipe02ME = PubHeureEquipDef(3).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureDebEquipe02JE = PubHeureEquipDef(4).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureDebEquipe02VE = PubHeureEquipDef(5).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureDebEquipe02SA = PubHeureEquipDef(6).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureDebEquipe02DI = PubHeureEquipDef(7).HeureDebEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02LU = PubHeureEquipDef(1).HeureFinEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02MA = PubHeureEquipDef(2).HeureFinEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02ME = PubHeureEquipDef(3).HeureFinEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02JE = PubHeureEquipDef(4).HeureFinEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02VE = PubHeureEquipDef(5).HeureFinEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02SA = PubHeureEquipDef(6).HeureFinEquipe02
            LsMachine(BvNoMachine).HeureFinEquipe02DI = PubHeureEquipDef(7).HeureFinEquipe02
            'Fin ANOMALIE_225

            For BvNoEnr = 0 To EnrDonnneMachine.Table.Rows.Count - 1
                ' Only the rows returned by the filtered query are scanned here. Normally these
                ' are just the rows for this machine's code.
                EnrDonnneMachine.Enr = EnrDonnneMachine.Table.Rows(BvNoEnr)
                ' The comparison is repeated even though the SQL already filtered by code. It
                ' applies the same upper-case and Dimen matching as the all-machines path, so both
                ' paths accept the same rows.
                If Dimen(Microsoft.VisualBasic.UCase(LsMachine(BvNoMachine).CodeMachine), False, False) = Dimen(Microsoft.VisualBasic.UCase(EnrDonnneMachine.Enr.Item("CodeMachine")), False, False) Then
                    LsMachine(BvNoMachine).HeureDebEquipe01LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01LU"))
                    LsMachine(BvNoMachine).HeureDebEquipe01MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01MA"))
                    LsMachine(BvNoMachine).HeureDebEquipe01ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01ME"))
                    LsMachine(BvNoMachine).HeureDebEquipe01JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01JE"))
                    LsMachine(BvNoMachine).HeureDebEquipe01VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01VE"))
                    LsMachine(BvNoMachine).HeureDebEquipe01SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01SA"))
                    LsMachine(BvNoMachine).HeureDebEquipe01DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe01DI"))
                    LsMachine(BvNoMachine).HeureFinEquipe01LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01LU"))
                    LsMachine(BvNoMachine).HeureFinEquipe01MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01MA"))
                    LsMachine(BvNoMachine).HeureFinEquipe01ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01ME"))
                    LsMachine(BvNoMachine).HeureFinEquipe01JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01JE"))
                    LsMachine(BvNoMachine).HeureFinEquipe01VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01VE"))
                    LsMachine(BvNoMachine).HeureFinEquipe01SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01SA"))
                    LsMachine(BvNoMachine).HeureFinEquipe01DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe01DI"))
                    LsMachine(BvNoMachine).HeureDebEquipe02LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02LU"))
                    LsMachine(BvNoMachine).HeureDebEquipe02MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02MA"))
                    LsMachine(BvNoMachine).HeureDebEquipe02ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02ME"))
                    LsMachine(BvNoMachine).HeureDebEquipe02JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02JE"))
                    LsMachine(BvNoMachine).HeureDebEquipe02VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02VE"))
                    LsMachine(BvNoMachine).HeureDebEquipe02SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02SA"))
                    LsMachine(BvNoMachine).HeureDebEquipe02DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureDebEquipe02DI"))
                    LsMachine(BvNoMachine).HeureFinEquipe02LU = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02LU"))
                    LsMachine(BvNoMachine).HeureFinEquipe02MA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02MA"))
                    LsMachine(BvNoMachine).HeureFinEquipe02ME = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02ME"))
                    LsMachine(BvNoMachine).HeureFinEquipe02JE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02JE"))
                    LsMachine(BvNoMachine).HeureFinEquipe02VE = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02VE"))
                    LsMachine(BvNoMachine).HeureFinEquipe02SA = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02SA"))
                    LsMachine(BvNoMachine).HeureFinEquipe02DI = TestVideDate(EnrDonnneMachine.Enr.Item("HeureFinEquipe02DI"))

                    ' As in the all-machines path, MacSuiviON is copied directly from the matching
                    ' row without TestVideDate.
                    LsMachine(BvNoMachine).MacSuiviON = EnrDonnneMachine.Enr.Item("MacSuiviON")

                    ' The first matching row wins, and the search stops at once.
                    Exit For
                End If
            Next BvNoEnr
            ' This uses the same one-time copy rule as the all-machines path, with the same array
            ' bounds and flag.
            If LsMachine(BvNoMachine).LsDispoMacAJourON = False Then
                ' PubNbDispoMac + 50 gives this machine room beyond the shared count. ReDim clears
                ' any earlier contents of this machine's array.
                ReDim LsMachine(BvNoMachine).LsDispoMac(0 To PubNbDispoMac + 50)   'ANOMALIE_281 modif 350 par 50
                For BvNoEnr = 1 To PubNbDispoMac    'Tableau des disponibilités
                    LsMachine(BvNoMachine).LsDispoMac(BvNoEnr) = PubLsDispoMac(BvNoEnr)
                Next
                LsMachine(BvNoMachine).LsDispoMacAJourON = True
            End If
        End If
        ' The DataTable filled by the open call is released once both paths have finished reading
        ' rows from it.
        EnrDonnneMachine.Table.Dispose()
        ' Clearing the reference ends the use of the wrapper. Nothing from it is kept past this
        ' call.
        EnrDonnneMachine = Nothing

    End Sub

End Module
