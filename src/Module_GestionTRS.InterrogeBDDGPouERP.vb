' Looks up routing and article data in an external database reached through OLE DB, for one OF
' given by type code and number and optionally one OP. It appends the results to the shared array
' DonneeGPouERP, whose count NbDonneeGPouERP is 1-based with slot 0 unused. The connection string,
' the table or query name, the field mappings and an optional ready-made SQL text all come from
' ParLiaisonGPERP. The SQL is either that text extended with key filters, or a SELECT built column
' by column with aliases that match the names the reading loop expects. A call that completes adds
' at least one entry: a placeholder when no connection string is set, a keys-only entry when no
' row matches, otherwise one entry per row.
Option Strict Off
Option Explicit On

Imports GESTION_TRS_VELDANIA_2016.Module_Commun
Imports GESTION_TRS_VELDANIA_2016.Module_Aide

Partial Module Module_GestionTRS

    '------------------------------------------------
    'Liste des donnees de suivi d'OF OP gamme et article de la requete GPAO ou ERP

    Function ConnexionGPOuERPInterrogeBDDRoutine(ByVal CodeTypeOF As String, ByVal NoOF As Integer, ByVal BvNoOP As Integer) As Boolean
        ' Holds the table name, adapter, filled table and data set of the query so the reading
        ' loop can reach the rows.
        Dim TacheAdmin As GestionTableAccess
        Dim i As Integer
        ' First array slot to fill for this call's rows; it is the old count plus one because slot
        ' 0 is never used.
        Dim IndiceDebut As Integer
        ' Starts as False and becomes True only after every step has run, so any jump to ErrGest
        ' reports failure.
        ConnexionGPOuERPInterrogeBDDRoutine = False
        ' The handler is installed only when PubComInterceptionErrON is set; otherwise a failure
        ' leaves as an exception to the caller, with no log line and no False return.
        If PubComInterceptionErrON = True Then
            On Error GoTo ErrGest
        End If

        ' Created before the branch so the error handler can close it whichever path was taken.
        Dim MaConnexion As New OleDb.OleDbConnection

        'Verif si chaine de connexion GPAO ou Kanban existe
        If String.IsNullOrEmpty(ParLiaisonGPERP.ChaineConnexion) Then
            ' With no external base configured, one placeholder entry is appended instead of
            ' querying, so later code still finds an entry for this OF and OP.
            NbDonneeGPouERP += 1
            ' When the count has just become 1 the array is sized fresh to indices 0..1; later
            ' growth uses Preserve so earlier entries survive.
            If NbDonneeGPouERP = 1 Then
                ReDim DonneeGPouERP(NbDonneeGPouERP)
            Else
                ReDim Preserve DonneeGPouERP(NbDonneeGPouERP)
            End If
            DonneeGPouERP(NbDonneeGPouERP).CodeTypeOF = CodeTypeOF
            DonneeGPouERP(NbDonneeGPouERP).NoOF = NoOF
            DonneeGPouERP(NbDonneeGPouERP).NoOP = BvNoOP
            DonneeGPouERP(NbDonneeGPouERP).CodeArticle = "INCONNU"
            DonneeGPouERP(NbDonneeGPouERP).Designation = ParLiaisonGPERP.TexteSiChaineConnexionAbsent
            DonneeGPouERP(NbDonneeGPouERP).CodeMachineGamme = ""
            ' One piece at a time and zero stop seconds are the neutral values used when nothing
            ' is known.
            DonneeGPouERP(NbDonneeGPouERP).NbPceEnMemeTps = 1
            DonneeGPouERP(NbDonneeGPouERP).NbSecArretTRS = 0
        Else
            MaConnexion.ConnectionString = ParLiaisonGPERP.ChaineConnexion
            MaConnexion.Open()

            Dim MyCommand As String = "" 'requete SQL

            'By Text command
            Dim Where As String = ""
            Dim unWhere As String

            'Montage du message SQL de la requete
            If Not String.IsNullOrEmpty(ParLiaisonGPERP.TexteSQLGamme) Then
                MyCommand = ParLiaisonGPERP.TexteSQLGamme

                Where = ""   'efface  le debut du message SQL pour le recomposer
                '******
                'Tout d'abord le test d'existance de l'OF & OP
                '******
                'Renseignement du Where sur le type de l OF  21/05/2010
                If ParLiaisonGPERP.ChampClefCodeTypeOF.ChampExisteON Then
                    If (ParLiaisonGPERP.ChampClefCodeTypeOF.TypeChamp = "Texte") Then
                        ' Single quotes in the type code are doubled so the value stays one SQL
                        ' string literal.
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefCodeTypeOF.NomChamp & ")='" & Replace(CodeTypeOF, "'", "''") & "')"
                    Else
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefCodeTypeOF.NomChamp & ")="
                        ' Str gives a non-negative number a leading space, so 120 becomes ' 120'
                        ' and the filter reads ((T.C)= 120).
                        unWhere = unWhere & Str(CodeTypeOF) & ")"
                    End If
                    ' Filters are joined with AND; the first one goes in without a separator.
                    If String.IsNullOrEmpty(Where) Then
                        Where = unWhere
                    Else
                        Where = Where & " AND " & unWhere
                    End If
                End If
                'Renseignement du Where sur le numero d'OF  21/05/2010
                If ParLiaisonGPERP.ChampClefNoOF.ChampExisteON Then
                    If (ParLiaisonGPERP.ChampClefNoOF.TypeChamp = "Texte") Then
                        ' The integer is concatenated as its plain decimal text, so NoOF 120 gives
                        ' '120' between quotes.
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOF.NomChamp & ")='" & NoOF & "')"
                    Else
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOF.NomChamp & ")="
                        unWhere = unWhere & Str(NoOF) & ")"
                    End If
                    If String.IsNullOrEmpty(Where) Then
                        Where = unWhere
                    Else
                        Where = Where & " AND " & unWhere
                    End If
                End If

                ' An OP number of zero or less adds no OP filter, so the query returns every OP of
                ' the OF.
                If BvNoOP > 0 Then
                    If ParLiaisonGPERP.ChampClefNoOP.ChampExisteON Then
                        If (ParLiaisonGPERP.ChampClefNoOP.TypeChamp = "Texte") Then
                            unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOP.NomChamp & ")='" & BvNoOP & "')"
                        Else
                            unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOP.NomChamp & ")="
                            unWhere = unWhere & Str(BvNoOP) & ")"
                        End If
                        If String.IsNullOrEmpty(Where) Then
                            Where = unWhere
                        Else
                            Where = Where & " AND " & unWhere
                        End If
                    End If
                End If

                'Mise en forme de la requete 21/05/2010
                If (InStr(1, MyCommand, "WHERE") > 0) Then
                    ' Both branches close one more parenthesis than they open, so the configured
                    ' text is expected to leave one open: 'SELECT ... WHERE (X=1' with filter F
                    ' becomes 'SELECT ... WHERE (X=1 AND (F));'.
                    If String.IsNullOrEmpty(Where) Then
                        MyCommand = MyCommand & ");"
                    Else
                        MyCommand = MyCommand & " AND (" & Where & "));"
                    End If
                Else
                    If String.IsNullOrEmpty(Where) Then
                        MyCommand = MyCommand & ");"
                    Else
                        MyCommand = MyCommand & " WHERE (" & Where & "));"
                    End If
                End If
            Else
                'Montage du SELECT
                MyCommand = "SELECT "

                'montage colonne CodeArticle
                If ParLiaisonGPERP.ChampCodeArticle.ChampExisteON Then
                    If ParLiaisonGPERP.ChampCodeArticle.NomChamp = "CodeArticle" Then
                        MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampCodeArticle.NomChamp
                    Else
                        MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampCodeArticle.NomChamp & " AS CodeArticle"
                    End If
                End If

                'montage colonne Designation
                If ParLiaisonGPERP.ChampDesignationArticle.ChampExisteON Then
                    ' When Dimen returns SELECT, the column is written straight after it;
                    ' otherwise ', ' is put before it.
                    If Dimen(MyCommand, True, False) = "SELECT" Then
                        If ParLiaisonGPERP.ChampDesignationArticle.NomChamp = "Designation" Then
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampDesignationArticle.NomChamp
                        Else
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampDesignationArticle.NomChamp & " AS Designation"
                        End If
                    Else
                        If ParLiaisonGPERP.ChampDesignationArticle.NomChamp = "Designation" Then
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampDesignationArticle.NomChamp
                        Else
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampDesignationArticle.NomChamp & " AS Designation"
                        End If
                    End If
                End If

                'montage colonne CodeMachineGamme
                If ParLiaisonGPERP.ChampCodeMachineGamme.ChampExisteON Then
                    If Dimen(MyCommand, True, False) = "SELECT" Then
                        If ParLiaisonGPERP.ChampCodeMachineGamme.NomChamp = "CodeMachineGamme" Then
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampCodeMachineGamme.NomChamp
                        Else
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampCodeMachineGamme.NomChamp & " AS CodeMachineGamme"
                        End If
                    Else
                        If ParLiaisonGPERP.ChampCodeMachineGamme.NomChamp = "CodeMachineGamme" Then
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampCodeMachineGamme.NomChamp
                        Else
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampCodeMachineGamme.NomChamp & " AS CodeMachineGamme"
                        End If
                    End If
                End If

                'montage colonne nbPieceGamOF
                '09/01/2012 16:37 
                'ajout traitement de la Valeur zero eventuelle qui signifie 1 piece à la fois  qui ensuite est testee et 
                'est reportee dans la table des donnees gpao 
                If ParLiaisonGPERP.ChampNbPieceGamOF.ChampExisteON Then
                    If Dimen(MyCommand, True, False) = "SELECT" Then
                        If ParLiaisonGPERP.ChampNbPieceGamOF.NomChamp = "NbPiece" Then
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbPieceGamOF.NomChamp
                        Else
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbPieceGamOF.NomChamp & " AS NbPiece"
                        End If
                    Else
                        If ParLiaisonGPERP.ChampNbPieceGamOF.NomChamp = "NbPiece" Then
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbPieceGamOF.NomChamp
                        Else
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbPieceGamOF.NomChamp & " AS NbPiece"
                        End If
                    End If
                End If
                'montage colonne QuantPrevOf
                If ParLiaisonGPERP.ChampQuantPrevOF.ChampExisteON Then
                    If Dimen(MyCommand, True, False) = "SELECT" Then
                        If ParLiaisonGPERP.ChampQuantPrevOF.NomChamp = "QuantPrevOF" Then
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampQuantPrevOF.NomChamp
                        Else
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampQuantPrevOF.NomChamp & " AS QuantPrevOF"
                        End If
                    Else
                        If ParLiaisonGPERP.ChampQuantPrevOF.NomChamp = "QuantPrevOF" Then
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampQuantPrevOF.NomChamp
                        Else
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampQuantPrevOF.NomChamp & " AS QuantPrevOF"
                        End If
                    End If
                End If
                'montage colonne NbSecArretTRS
                If ParLiaisonGPERP.ChampNbSecArretTRS.ChampExisteON Then
                    If Dimen(MyCommand, True, False) = "SELECT" Then
                        If ParLiaisonGPERP.ChampNbSecArretTRS.NomChamp = "NbSecArretTRS" Then
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbSecArretTRS.NomChamp
                        Else
                            MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbSecArretTRS.NomChamp & " AS NbSecArretTRS"
                        End If
                    Else
                        If ParLiaisonGPERP.ChampNbSecArretTRS.NomChamp = "NbSecArretTRS" Then
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbSecArretTRS.NomChamp
                        Else
                            MyCommand = MyCommand & ", " & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampNbSecArretTRS.NomChamp & " AS NbSecArretTRS"
                        End If
                    End If
                End If
                'montage colonnes NoOP et TpsCycleEnS
                ' The reading loop below reads both, so they are selected as the fields above are.
                If ParLiaisonGPERP.ChampClefNoOP.ChampExisteON Then
                    ' Same comma rule as the columns above, written in a shorter form.
                    If Dimen(MyCommand, True, False) <> "SELECT" Then MyCommand = MyCommand & ", "
                    MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOP.NomChamp
                    If ParLiaisonGPERP.ChampClefNoOP.NomChamp <> "NoOP" Then MyCommand = MyCommand & " AS NoOP"
                End If
                If ParLiaisonGPERP.TpsCyclePrevEnS.ChampExisteON Then
                    If Dimen(MyCommand, True, False) <> "SELECT" Then MyCommand = MyCommand & ", "
                    MyCommand = MyCommand & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.TpsCyclePrevEnS.NomChamp
                    If ParLiaisonGPERP.TpsCyclePrevEnS.NomChamp <> "TpsCycleEnS" Then MyCommand = MyCommand & " AS TpsCycleEnS"
                End If


                'Montage du FROM
                MyCommand = MyCommand & " FROM " & ParLiaisonGPERP.NomTableOuReq

                '***********
                'Montage du WHERE
                '***********
                Where = ""
                'Renseignement du Where sur le type de l OF
                If ParLiaisonGPERP.ChampClefCodeTypeOF.ChampExisteON Then
                    ' Same key filters as for the configured SQL text, but here no parenthesis is
                    ' left open, so the clause ends with only ');' or ';'.
                    If (ParLiaisonGPERP.ChampClefCodeTypeOF.TypeChamp = "Texte") Then
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefCodeTypeOF.NomChamp & ")='" & Replace(CodeTypeOF, "'", "''") & "')"
                    Else
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefCodeTypeOF.NomChamp & ")="
                        unWhere = unWhere & Str(CodeTypeOF) & ")"
                    End If
                    If String.IsNullOrEmpty(Where) Then
                        Where = unWhere
                    Else
                        Where = Where & " AND " & unWhere
                    End If
                End If
                'Renseignement du Where sur le numero d'OF
                If ParLiaisonGPERP.ChampClefNoOF.ChampExisteON Then
                    If (ParLiaisonGPERP.ChampClefNoOF.TypeChamp = "Texte") Then
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOF.NomChamp & ")='" & NoOF & "')"
                    Else
                        unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOF.NomChamp & ")="
                        unWhere = unWhere & Str(NoOF) & ")"
                    End If
                    If String.IsNullOrEmpty(Where) Then
                        Where = unWhere
                    Else
                        Where = Where & " AND " & unWhere
                    End If
                End If
                ' As above, a positive OP number is needed before the OP filter is added.
                If BvNoOP > 0 Then
                    '19/01/2017
                    If ParLiaisonGPERP.ChampClefNoOP.ChampExisteON Then
                        If (ParLiaisonGPERP.ChampClefNoOP.TypeChamp = "Texte") Then
                            unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOP.NomChamp & ")='" & BvNoOP & "')"
                        Else
                            unWhere = "((" & ParLiaisonGPERP.NomTableOuReq & "." & ParLiaisonGPERP.ChampClefNoOP.NomChamp & ")="
                            unWhere = unWhere & Str(BvNoOP) & ")"
                        End If
                        If String.IsNullOrEmpty(Where) Then
                            Where = unWhere
                        Else
                            Where = Where & " AND " & unWhere
                        End If
                    End If
                End If
                'Mise en forme de la requete
                If String.IsNullOrEmpty(Where) Then
                    ' With no key field mapped, the query has no WHERE and reads the whole table
                    ' or query.
                    MyCommand = MyCommand & ";"
                Else
                    ' Example: table T, a Texte type code 'F', a numeric NoOF 120 and BvNoOP 10
                    ' give '... FROM T WHERE (((T.a)='F') AND ((T.b)= 120) AND ((T.c)= 10));'.
                    MyCommand = MyCommand & " WHERE (" & Where & ");"
                End If
            End If

            Dim MyDA As OleDb.OleDbDataAdapter
            Dim MyDs As DataSet
            MyDA = New OleDb.OleDbDataAdapter(MyCommand, MaConnexion)
            MyDs = New DataSet

            ' The rows land in a DataTable named after the table or query, which is how the next
            ' lines find it again.
            MyDA.Fill(MyDs, ParLiaisonGPERP.NomTableOuReq)

            TacheAdmin.NomTable = ParLiaisonGPERP.NomTableOuReq
            TacheAdmin.Adaptateur = MyDA
            TacheAdmin.Table = MyDs.Tables(TacheAdmin.NomTable)
            TacheAdmin.DataSetRetour = MyDs
            ' No matching row still yields one entry carrying only the keys; its other fields keep
            ' whatever the new slot holds.
            If TacheAdmin.Table.Rows.Count = 0 Then
                NbDonneeGPouERP += 1
                If NbDonneeGPouERP = 1 Then
                    ReDim DonneeGPouERP(NbDonneeGPouERP)
                Else
                    ReDim Preserve DonneeGPouERP(NbDonneeGPouERP)
                End If
                DonneeGPouERP(NbDonneeGPouERP).CodeTypeOF = CodeTypeOF
                DonneeGPouERP(NbDonneeGPouERP).NoOF = NoOF
                DonneeGPouERP(NbDonneeGPouERP).NoOP = BvNoOP
            Else
                ' Example: with 3 entries stored and 2 rows returned, IndiceDebut is 4, the count
                ' becomes 5 and the rows fill slots 4 and 5.
                IndiceDebut = NbDonneeGPouERP + 1
                ' The count covers all rows before any is read, so if a row fails, the entries
                ' from that row onward stay counted but only partly filled.
                NbDonneeGPouERP = NbDonneeGPouERP + TacheAdmin.Table.Rows.Count
                If NbDonneeGPouERP = 1 Then
                    ReDim DonneeGPouERP(NbDonneeGPouERP)
                Else
                    ReDim Preserve DonneeGPouERP(NbDonneeGPouERP)
                End If
                ' Row i goes to slot IndiceDebut + i, keeping the rows in query order.
                For i = 0 To TacheAdmin.Table.Rows.Count - 1
                    DonneeGPouERP(IndiceDebut + i).CodeTypeOF = CodeTypeOF
                    DonneeGPouERP(IndiceDebut + i).NoOF = NoOF
                    ' The OP is taken from each row, not from BvNoOP, because a zero OP argument
                    ' returns every OP of the OF; the NoOP column must therefore exist in the
                    ' result set.
                    DonneeGPouERP(IndiceDebut + i).NoOP = TestVideL(TacheAdmin.Table.Rows(i).Item("NoOP"))

                    ' CodeArticle and Designation are read with no mapping test, so the result
                    ' set, whether from the built SELECT or from the configured text, must contain
                    ' columns with those names; a missing one raises an error.
                    DonneeGPouERP(IndiceDebut + i).CodeArticle = TacheAdmin.Table.Rows(i).Item("CodeArticle")
                    DonneeGPouERP(IndiceDebut + i).Designation = TacheAdmin.Table.Rows(i).Item("Designation")
                    DonneeGPouERP(IndiceDebut + i).CodeMachineGamme = TestVide2(TacheAdmin.Table.Rows(i).Item("CodeMachineGamme"))

                    If ParLiaisonGPERP.ChampNbPieceGamOF.ChampExisteON Then
                        ' A Texte field goes through Val, which reads the leading number of the
                        ' text, so '4 pcs' gives 4 and an empty text gives 0.
                        If (ParLiaisonGPERP.ChampNbPieceGamOF.TypeChamp = "Texte") Then
                            DonneeGPouERP(IndiceDebut + i).NbPceEnMemeTps = Val(TacheAdmin.Table.Rows(i).Item("NbPiece"))
                        Else
                            DonneeGPouERP(IndiceDebut + i).NbPceEnMemeTps = TacheAdmin.Table.Rows(i).Item("NbPiece")
                        End If
                        ' Applies the zero-means-one rule to each row; an unmapped field also
                        ' gives 1.
                        If DonneeGPouERP(IndiceDebut + i).NbPceEnMemeTps = 0 Then DonneeGPouERP(IndiceDebut + i).NbPceEnMemeTps = 1
                    Else
                        DonneeGPouERP(IndiceDebut + i).NbPceEnMemeTps = 1
                    End If
                    ' Unlike NbPiece, an unmapped QuantPrevOF, NbSecArretTRS or cycle time is
                    ' simply not written, so the slot keeps its existing value.
                    If ParLiaisonGPERP.ChampQuantPrevOF.ChampExisteON Then
                        If (ParLiaisonGPERP.ChampQuantPrevOF.TypeChamp = "Texte") Then
                            DonneeGPouERP(IndiceDebut + i).QuantPrevOF = Val(TacheAdmin.Table.Rows(i).Item("QuantPrevOF"))
                        Else
                            DonneeGPouERP(IndiceDebut + i).QuantPrevOF = TestVideL(TacheAdmin.Table.Rows(i).Item("QuantPrevOF"))
                        End If
                    End If

                    If ParLiaisonGPERP.ChampNbSecArretTRS.ChampExisteON Then
                        If (ParLiaisonGPERP.ChampNbSecArretTRS.TypeChamp = "Texte") Then
                            DonneeGPouERP(IndiceDebut + i).NbSecArretTRS = Val(TacheAdmin.Table.Rows(i).Item("NbSecArretTRS"))
                        Else
                            DonneeGPouERP(IndiceDebut + i).NbSecArretTRS = TestVideL(TacheAdmin.Table.Rows(i).Item("NbSecArretTRS"))
                        End If
                    End If
                    If ParLiaisonGPERP.TpsCyclePrevEnS.ChampExisteON Then
                        If (ParLiaisonGPERP.TpsCyclePrevEnS.TypeChamp = "Texte") Then
                            DonneeGPouERP(IndiceDebut + i).TpsCyclePrevEnS = Val(TacheAdmin.Table.Rows(i).Item("TpsCycleEnS"))
                        Else
                            DonneeGPouERP(IndiceDebut + i).TpsCyclePrevEnS = TestVide1(TacheAdmin.Table.Rows(i).Item("TpsCycleEnS"))
                        End If
                    End If
                Next
            End If
            ' Drops the references to the adapter, table and data set held for the reading loop.
            TacheAdmin = Nothing

            ' An error closes it at ErrGest. The path without a connection string never
            ' opened one.
            MaConnexion.Close()
        End If

        ' Reached only when no error jumped to ErrGest; Exit Function keeps the handler code from
        ' running on success.
        ConnexionGPOuERPInterrogeBDDRoutine = True
        Exit Function
ErrGest:
        ' The return value stays False.
        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.ConnexionGPOuERPInterrogeBDDThreadRoutine - Erreur suivante " & Err.Description)
        ' OleDbConnection.Close raises no error on a connection that is not open, so this line
        ' also holds for failures before Open.
        MaConnexion.Close()
    End Function
End Module
