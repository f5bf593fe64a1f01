' Evaluates the display conditions for tablet lines, and builds and reads the configuration files
' for a link to a production-management database. ConnexionGPOuERPTestCondition splits a condition
' on "@" and needs every term to pass. It hands each term to ConnexionGPOuERPTestConditionRoutine,
' which splits it on "|" and asks ConnexionGPOuERPTestConditionValeur to resolve both operands. An
' operand comes from the order data passed ByRef, from LsMachine(NoMachine), or from the literal
' text. CreatFicXML writes a default ParamLiaisonGP.Xml whose TexteAffTablette lines carry such
' conditions, and ConnexionGPouERPLitParamModHTML splits an HTML template into a header and an end
' part.
Imports System.Xml

Partial Module Module_GestionTRS

    ''' <summary>
    ''' One condition term of a tablet line: its type ("Long" or "String"), its operator and the two values compared.
    ''' </summary>
    Public Structure StGereCondition
        ''' <summary>
        ''' Selects which pair of fields below is filled by ConnexionGPOuERPTestConditionRoutine:
        ''' "Long" fills the two Long fields and "String" the two String fields, and the other pair
        ''' keeps its default.
        ''' </summary>
        Public TypeDonnee As String
        Public Condition As String
        Public DonneeATesterLong As Long
        Public DonneeConditionLong As Long
        Public DonneeATesterString As String
        Public DonneeConditionString As String
    End Structure

    ''' <summary>
    ''' The value found for one operand of a condition.
    ''' </summary>
    Public Structure StValeurCondition
        ''' <summary>
        ''' False means the operand could not be resolved, and the routine then fails the whole term
        ''' whatever the operator is.
        ''' </summary>
        Public TrouveON As Boolean
        Public ValeurLong As Long
        Public ValeurString As String
    End Structure

    ''' <summary>
    ''' Reads a template file and returns its header and end part in a ModFicHTML, with ExisteOn
    ''' True only when both parts are non-empty. For example, the lines "&lt;html&gt;",
    ''' "&lt;body&gt;", the marker, "&lt;/body&gt;", the marker, "x" give the header
    ''' "&lt;html&gt;&lt;body&gt;" and the end "&lt;/body&gt;", and "x" is dropped.
    ''' </summary>
    Public Function ConnexionGPouERPLitParamModHTML(CheminEtNomFichier As String) As ModFicHTML
        Dim LecteurHTMLAt As System.IO.StreamReader
        Dim LigneLue As String
        Dim EnteteFic, FinFic As String
        ' Counts the marker lines seen so far: 1 means the header is being read, 2 means the end
        ' part, and any higher value ignores the line.
        Dim IndZoneLue As Byte
        Dim DernLig As Boolean

        ' The file is opened here, and this function has no error handler, so a missing or locked
        ' file raises an exception to the caller.
        LecteurHTMLAt = New System.IO.StreamReader(CheminEtNomFichier)
        DernLig = False

        IndZoneLue = 1  'entête
        EnteteFic = ""
        FinFic = ""
        ' Lines before the first marker line form the header, and lines between the first and
        ' second markers form the end of the page. Anything after the second marker is dropped.
        ' Marker lines are not kept, and lines are joined with no line break.
        Do
            ' ReadLine returns Nothing at end of file. That Nothing still passes through the
            ' Select below before DernLig is set, and concatenating Nothing to a String adds
            ' nothing, so the last pass leaves both parts unchanged.
            LigneLue = LecteurHTMLAt.ReadLine
            If LigneLue = "----------FIN----------" Then
                IndZoneLue = IndZoneLue + 1
            Else
                Select Case IndZoneLue
                Case 1
                    EnteteFic = EnteteFic + LigneLue
                Case 2
                    FinFic = FinFic + LigneLue
                End Select
            End If
            If LigneLue Is Nothing Then
                DernLig = True
            End If
        Loop Until DernLig = True
        LecteurHTMLAt.Close()

        ' Starting from Nothing leaves every field that is not set below at its default, so the
        ' two failure branches only need to set ExisteOn.
        ConnexionGPouERPLitParamModHTML = Nothing
        ' A file with no marker puts everything in the header and leaves the end empty, and so
        ' does one with nothing after the marker. Both cases give ExisteOn = False.
        If String.IsNullOrEmpty(EnteteFic) = True Then
            ConnexionGPouERPLitParamModHTML.ExisteOn = False
        Else
            If String.IsNullOrEmpty(FinFic) = True Then
                ConnexionGPouERPLitParamModHTML.ExisteOn = False
            Else
                ConnexionGPouERPLitParamModHTML.EnteteFic = EnteteFic
                ConnexionGPouERPLitParamModHTML.FinFic = FinFic
                ConnexionGPouERPLitParamModHTML.ExisteOn = True
            End If

        End If
    End Function

    ''' <summary>
    ''' Returns True only if every "@"-separated term passes ConnexionGPOuERPTestConditionRoutine.
    ''' For example, "Long|[TpsCyclePrevEnS]|{Sup}|0@String|(CodeTRS)|{Diff}|X" tests two terms. The
    ''' loop stops at the first failing term, so later terms are not evaluated. An empty term, such
    ''' as one left by a trailing "@", reaches the routine's Case Else and makes the whole test
    ''' False.
    ''' </summary>
    Function ConnexionGPOuERPTestCondition(ByVal LigneConditionATester As String, ByVal NoMachine As Integer, ByRef RecupDonneeOF As TypeDonneeGPouERP) As Boolean
        'Ce module teste ou plusieurs condition s'enchainent avec @
        'Ici chaque condition est dans le format TypLong|NomChampTesteLong|Condition|Valeur short ou egal
        Dim IndCond As Integer
        Dim LsConditionATester() As String
        Dim ResTestCond As Boolean

        If InStr(LigneConditionATester, "@") = 0 Then
            ConnexionGPOuERPTestCondition = ConnexionGPOuERPTestConditionRoutine(LigneConditionATester, NoMachine, RecupDonneeOF)
        Else
            LsConditionATester = Split(LigneConditionATester, "@")
            ' The result starts True and can only be lowered. Split always returns at least one
            ' element, so the loop runs at least once.
            ConnexionGPOuERPTestCondition = True
            For IndCond = 0 To UBound(LsConditionATester)
                ResTestCond = ConnexionGPOuERPTestConditionRoutine(LsConditionATester(IndCond), NoMachine, RecupDonneeOF)
                If ResTestCond = False Then
                    ConnexionGPOuERPTestCondition = False
                    Exit For
                End If
            Next

        End If


    End Function

    ''' <summary>
    ''' Tests one term laid out as type|tested operand|operator|reference operand. The tested
    ''' operand is resolved first, so a reference operand is never looked up when the first one is
    ''' not found. The operator is upper-cased before matching, so "{Sup}" and "{SUP}" behave the
    ''' same. A type other than "Long" or "String" gives False. A term of either known type needs at
    ''' least four fields, because fields 1 to 3 are indexed with no bounds check.
    ''' </summary>
    Function ConnexionGPOuERPTestConditionRoutine(ByVal LigneConditionATester As String, ByVal NoMachine As Integer, ByRef RecupDonneeOF As TypeDonneeGPouERP) As Boolean
        'Cette routine test 1 condition terme à terme
        Dim LsChampLigneATester() As String
        Dim Res As Boolean
        Dim StConditionATester As StGereCondition
        Dim StValeurCondition As StValeurCondition

        LsChampLigneATester = Split(LigneConditionATester, "|")
        Select Case LsChampLigneATester(0)
            Case "Long"
                StConditionATester.TypeDonnee = "Long"
                StValeurCondition = ConnexionGPOuERPTestConditionValeur(StConditionATester.TypeDonnee, LsChampLigneATester(1), NoMachine, RecupDonneeOF)
                If StValeurCondition.TrouveON = True Then
                    StConditionATester.DonneeATesterLong = StValeurCondition.ValeurLong
                    StConditionATester.Condition = LsChampLigneATester(2)
                    StValeurCondition = ConnexionGPOuERPTestConditionValeur(StConditionATester.TypeDonnee, LsChampLigneATester(3), NoMachine, RecupDonneeOF)
                    If StValeurCondition.TrouveON = False Then
                        Res = False
                    Else
                        StConditionATester.DonneeConditionLong = StValeurCondition.ValeurLong
                        ' Long operators are {SUP} (>), {INFOUEGAL} (<=) and {EGAL} (=), and any
                        ' other operator gives False. For example, with TpsCyclePrevEnS at 45,
                        ' "Long|[TpsCyclePrevEnS]|{Sup}|0" compares 45 > 0 and gives True. With
                        ' TpsCyclePrevEnS at 0 the operand is not found, so the term is False
                        ' before any comparison is made.
                        Select Case UCase(StConditionATester.Condition)
                            Case "{SUP}"
                                If StConditionATester.DonneeATesterLong > StConditionATester.DonneeConditionLong Then
                                    Res = True
                                Else
                                    Res = False
                                End If
                            Case "{INFOUEGAL}"
                                If StConditionATester.DonneeATesterLong <= StConditionATester.DonneeConditionLong Then
                                    Res = True
                                Else
                                    Res = False
                                End If

                            Case "{EGAL}"
                                If StConditionATester.DonneeATesterLong = StConditionATester.DonneeConditionLong Then
                                    Res = True
                                Else
                                    Res = False
                                End If

                            Case Else
                                Res = False
                        End Select

                    End If

                Else
                    Res = False
                End If

            Case "String"
                StConditionATester.TypeDonnee = "String"
                StValeurCondition = ConnexionGPOuERPTestConditionValeur(StConditionATester.TypeDonnee, LsChampLigneATester(1), NoMachine, RecupDonneeOF)
                If StValeurCondition.TrouveON = True Then
                    StConditionATester.DonneeATesterString = StValeurCondition.ValeurString
                    StConditionATester.Condition = LsChampLigneATester(2)
                    StValeurCondition = ConnexionGPOuERPTestConditionValeur(StConditionATester.TypeDonnee, LsChampLigneATester(3), NoMachine, RecupDonneeOF)
                    If StValeurCondition.TrouveON = False Then
                        Res = False
                    Else
                        StConditionATester.DonneeConditionString = StValeurCondition.ValeurString
                        ' String operators are {DIFF} and {EGAL} only, so there is no ordering
                        ' test on text. A literal reference is compared as written, so any spaces
                        ' around it between the "|" separators take part in the comparison.
                        Select Case UCase(StConditionATester.Condition)
                            Case "{DIFF}"
                                If StConditionATester.DonneeATesterString <> StConditionATester.DonneeConditionString Then
                                    Res = True
                                Else
                                    Res = False
                                End If
                            Case "{EGAL}"
                                If StConditionATester.DonneeATesterString = StConditionATester.DonneeConditionString Then
                                    Res = True
                                Else
                                    Res = False
                                End If
                            Case Else
                                Res = False
                        End Select
                    End If

                Else
                    Res = False
                End If

            Case Else
                Res = False
        End Select

        ConnexionGPOuERPTestConditionRoutine = Res
    End Function

    ''' <summary>
    ''' Resolves one operand text to a value, using the type given by the routine. For Long,
    ''' [TpsCyclePrevEnS] comes from RecupDonneeOF, the names in parentheses come from
    ''' LsMachine(NoMachine), and any other text is read as a number. For String, only (CodeTRS) is
    ''' looked up. Any type other than Long or String returns TrouveON False.
    ''' </summary>
    Function ConnexionGPOuERPTestConditionValeur(TypeDonnee As String, TexteDonnee As String, NoMachine As Integer, ByRef RecupDonneeOF As TypeDonneeGPouERP) As StValeurCondition
        '“Long”,"[TpsCyclePrevEnS]|{Sup}|0
        Dim IndCar As Integer
        Dim CarAnaly As String
        Dim TrouveONChiffre As Boolean

        ConnexionGPOuERPTestConditionValeur = Nothing
        Select Case TypeDonnee
            Case "Long"
                Select Case TexteDonnee
                Case "[TpsCyclePrevEnS]"
                    ' Needs order data flagged DonneeOK and a positive value. A zero or negative
                    ' time counts as not found rather than being compared as 0.
                    If RecupDonneeOF.DonneeOK = True And RecupDonneeOF.TpsCyclePrevEnS > 0 Then
                        ConnexionGPOuERPTestConditionValeur.ValeurLong = RecupDonneeOF.TpsCyclePrevEnS
                        ConnexionGPOuERPTestConditionValeur.TrouveON = True
                    Else
                        ConnexionGPOuERPTestConditionValeur.TrouveON = False
                    End If

                Case "(DernierTpsCycleReelEnMS)"
                    ' A last cycle time of zero or less counts as not found, so any condition that
                    ' uses it fails.
                    If LsMachine(NoMachine).DernierTempsDeCycleEnMS > 0 Then
                        ConnexionGPOuERPTestConditionValeur.ValeurLong = LsMachine(NoMachine).DernierTempsDeCycleEnMS
                        ConnexionGPOuERPTestConditionValeur.TrouveON = True
                    Else
                        ConnexionGPOuERPTestConditionValeur.TrouveON = False
                    End If

                Case "(DernierTpsCycleReelEnS)"
                    If LsMachine(NoMachine).DernierTempsDeCycleEnMS > 0 Then
                        ' The division gives a Double, and CLng rounds it to the nearest whole
                        ' number with halves going to the even number. So 2600 ms gives 3 s, 2500
                        ' ms gives 2 s, and 3500 ms gives 4 s.
                        ConnexionGPOuERPTestConditionValeur.ValeurLong = CLng(LsMachine(NoMachine).DernierTempsDeCycleEnMS / 1000)
                        ConnexionGPOuERPTestConditionValeur.TrouveON = True
                    Else
                        ConnexionGPOuERPTestConditionValeur.TrouveON = False
                    End If

                ' Always found: the value is 1 when the machine has a non-zero UDP port number and
                ' 0 when NoPortUdp is 0. A condition such as "Long|(BlocageActif)|{EGAL}|1"
                ' therefore tests only whether a port is set.
                Case "(BlocageActif)"
                    ConnexionGPOuERPTestConditionValeur.TrouveON = True
                    If LsMachine(NoMachine).NoPortUdp = 0 Then
                        ConnexionGPOuERPTestConditionValeur.ValeurLong = 0
                    Else
                        ConnexionGPOuERPTestConditionValeur.ValeurLong = 1
                    End If

                Case Else
                    ' Literal fallback: the text is accepted if it contains at least one digit
                    ' anywhere. Val then reads from the start and stops at the first non-numeric
                    ' character. So "12abc" gives 12, "2.6" gives 2.6, which CLng rounds to 3, and
                    ' "abc12" is accepted with the value 0. An unknown name with no digit, such as
                    ' "[NoOF]", is not found.
                    If Len(TexteDonnee) = 0 Then
                        ConnexionGPOuERPTestConditionValeur.TrouveON = False
                    Else
                        TrouveONChiffre = False
                        For IndCar = 1 To Len(TexteDonnee)
                            CarAnaly = Mid(TexteDonnee, IndCar, 1)
                            Select Case CarAnaly
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                TrouveONChiffre = True
                                Exit For
                            End Select
                        Next
                        If TrouveONChiffre = False Then
                            ConnexionGPOuERPTestConditionValeur.TrouveON = False
                        Else
                            ConnexionGPOuERPTestConditionValeur.ValeurLong = CLng(Val(TexteDonnee))
                            ConnexionGPOuERPTestConditionValeur.TrouveON = True
                        End If
                    End If
                End Select

            Case "String"
                Select Case TexteDonnee
                    ' Only (CodeTRS) is looked up, from CodeTRSClient of the machine. Every other
                    ' text, including bracketed names, is taken literally and is always found, so
                    ' "[CodeArticle]" compares as those exact characters.
                    Case "(CodeTRS)"
                        ConnexionGPOuERPTestConditionValeur.ValeurString = LsMachine(NoMachine).CodeTRSClient
                        ConnexionGPOuERPTestConditionValeur.TrouveON = True

                    Case Else
                        ConnexionGPOuERPTestConditionValeur.ValeurString = TexteDonnee
                        ConnexionGPOuERPTestConditionValeur.TrouveON = True
                End Select

            Case Else
                ConnexionGPOuERPTestConditionValeur.TrouveON = False
        End Select
    End Function

    ''' <summary>
    ''' Writes a default ParamLiaisonGP.Xml into the EchTab subfolder of BvDosDesti, with CodeMac as
    ''' its single machine, and returns True. It has no error handler, so a missing EchTab folder or
    ''' a file that cannot be written raises to the caller instead of returning False.
    ''' </summary>
    Function CreatFicXML(BvDosDesti As String, CodeMac As String) As Boolean
        Dim Reglages As XmlWriterSettings
        Dim WriteXml As XmlWriter
        Dim CheminFicHTML As String

        Reglages = New XmlWriterSettings
        Reglages.OmitXmlDeclaration = True
        Reglages.ConformanceLevel = ConformanceLevel.Fragment
        Reglages.CloseOutput = False

        ' Adds the backslash so that the relative "EchTab\..." names become a subfolder: "Dossier"
        ' and "Dossier\" both lead to "Dossier\EchTab\ParamLiaisonGP.Xml".
        If Right(BvDosDesti, 1) <> "\" Then
            BvDosDesti = BvDosDesti + "\"
        End If
        ' This path is not opened here; it is only written as the value of At1/CheminEtNomFicHTML
        ' further down.
        CheminFicHTML = BvDosDesti & "EchTab\SuiviAT.Html"
        WriteXml = System.Xml.XmlWriter.Create(BvDosDesti & "EchTab\ParamLiaisonGP.Xml")

        WriteXml.WriteStartDocument()
        WriteXml.WriteComment("Ce fichier vous permet de paramétrer une liaison avec votre ERP / Logiciel de gestion pour remonter les temps de cycles OF par exemple")
        ' Every WriteWhitespace(vbCrLf) in this function only puts line breaks between nodes so
        ' the file is readable, and removing one changes the layout but not the elements.
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("ParamLiaisonGPouERP")
        WriteXml.WriteElementString("VersionFic", "20190308")
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteComment("Exemple de chaine de connexion  : Provider=Microsoft.ACE.OLEDB.12.0;Data Source=CheminEtNomBDD;Persist Security Info=True;User ID=EssaiPP;Jet OLEDB: System database=CheminEtNomSystem.Mdw;Jet OLEDB:Database Locking Mode=1;Mode=Read")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("ChaineConnexion", "ADEFINIR")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("TexteSiChaineConnexionAbsent", "Vous pouvez avoir une liaison avec votre ERP / Logiciel de gestion")
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteComment("Exemple de SQL avec une liaison sur un table Table_OF")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Ne pas mettre la condition WHERE qui se calcule dans l'application, ni la dernière parenthèse, ni le ;")
        WriteXml.WriteWhitespace(vbCrLf)
        ' The SQL turns TpsFab from hours into whole seconds with Int([TpsFab]*3600), or 0 when it
        ' is null, so 0.0125 gives 45. It names the result TpsCycleEnS, the column that the
        ' TpsCyclePrevEnS entry below points to through NomChamp.
        WriteXml.WriteElementString("TexteSQLGamme", "SELECT Table_GammeOF.*, Table_GammeOF.CodeMachine AS CodeMachineGamme, Table_OF.CodeArticle, Table_OF.Designation,300 AS NbSecArretTRS, IIf(IsNull([TpsFab]),0,Int([TpsFab]*3600)) AS TpsCycleEnS FROM Table_OF INNER JOIN Table_GammeOF ON (Table_OF.CodeTypeOf = Table_GammeOF.CodeTypeOF) AND (Table_OF.NoOF = Table_GammeOF.NoOF) WHERE (((IIf([CodeOperation]='PRESSE',Yes,IIf([CodeOperation]='SOUDAGE',Yes,No)))=Yes) AND ((Table_OF.NoOF)>0)")
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteElementString("NomTableOuReq", "Table_GammeOF")
        WriteXml.WriteWhitespace(vbCrLf)

        ' Each key field is an element holding Existe, Type (Texte or EntierLong) and NomChamp.
        ' The two fields here, CodeTypeOF and NoOF, are also the join columns of the SQL above.
        WriteXml.WriteStartElement("ClefPrimaire")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("CodeTypeOF")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "Texte")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "CodeTypeOF")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("NoOF")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "EntierLong")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "NoOF")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        ' The two closes end NoOF and then ClefPrimaire, so the order of these End calls must
        ' follow the Start calls.
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)
        ' Uses the same layout as ClefPrimaire, but the element name and NomChamp may differ. For
        ' example, DesignationArticle points to the column Designation, and CodeMachineGamme
        ' points to CodeMachine.
        WriteXml.WriteStartElement("ChampsPrevus")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("CodeArticle")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "Texte")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "CodeArticle")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("DesignationArticle")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "Texte")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "Designation")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("CodeMachineGamme")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "Texte")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "CodeMachine")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteStartElement("NbPieceGamOF")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "EntierLong")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "NbPiece")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteStartElement("NbSecArretTRS")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "EntierLong")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "TpsArretCal")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteStartElement("TpsCyclePrevEnS")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Existe", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Type", "EntierLong")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NomChamp", "TpsCycleEnS")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()

        ' Closes ChampsPrevus, and the elements after it are direct children of
        ' ParamLiaisonGPouERP.
        WriteXml.WriteEndElement()
        WriteXml.WriteComment("Posibilité de personnaliser la visu web du suivi TRS")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("FicHTMOuiNon", "Oui")
        WriteXml.WriteWhitespace(vbCrLf)
        ' NbAt is written as 1 to match the single At1 block. Each At block pairs a template file,
        ' FicMod, with the HTML file path written above.
        WriteXml.WriteStartElement("LsHTMLAt")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NbAt", "1")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteStartElement("At1")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("FicMod", "HTMLAtVELDANIA.txt")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("CheminEtNomFicHTML", CheminFicHTML)
        WriteXml.WriteWhitespace(vbCrLf)
        ' LsMac holds one machine, so NbMac is 1 and Mac1 receives CodeMac as given.
        WriteXml.WriteStartElement("LsMac")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Vous pourrez mettre ici la liste de vos machines")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NbMac", CStr(1))
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Mac1", CodeMac)

        WriteXml.WriteWhitespace(vbCrLf)
        ' These three closes end LsMac, At1 and LsHTMLAt in that order.
        WriteXml.WriteEndElement()

        WriteXml.WriteEndElement()
        WriteXml.WriteEndElement()

        WriteXml.WriteWhitespace(vbCrLf)
        ' NbLigne is written as 11 to match Ligne01 to Ligne11. In each line, Condition is "Vide"
        ' or a "|"-separated condition, and Ligne holds zones in which ¤ and µ stand for < and >,
        ' as the comments written just below state.
        WriteXml.WriteStartElement("TexteAffTablette")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Les | séparent les zones")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Entre() , Exemple (CodeMachine) - Donnéee issues de l'application TRS")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Entre[] , Exemple [CodeArticle] - Donnéee issues de la base de données client")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Entre{} , Variable prévues à l'avance, à savoir {SautLigne}")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Sinon, on reprend le texte présent")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteComment("Pour le reste, texte simple Ou pour générer du HTML, < est remplacé par ¤ et > par µ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("NbLigne", "11")
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne01")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ¤font size=6µ¤strongµ|(CodeMachine)|¤/strongµ¤/fontµ¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne02")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ¤font size=4µ¤strongµ|(DesignMachine)|¤/strongµ¤/fontµ¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne03")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ|OF N°|(NoOF)|¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne04")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ|[CodeArticle]| |[DesignationArticle]|¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne05")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ¤font size=6 style=""BACKGROUND-COLOR: |{CouleurHTMLCodeTRS}|""µ|(CodeTRS)| : |(DesignCodeTRS)|¤/fontµ¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne06")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ|En cours depuis le |(DateHeureDebut)|¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne07")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ|Soit |(TpsPasseEnMn)| |Mn|¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne08")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "Vide")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ|Nb pièces : |(NbPceConf)|¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne09")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "[TpsCyclePrevEnS]|{Sup}|0")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµ|Cadence prévue : |[TpsCyclePrevEnS]| sec|¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne10")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "(TpsCycleMoy5CycleEnS)|{InfOuEgal}|[TpsCyclePrevEnS]")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµCadence réalisée : ¤font style=""BACKGROUND-COLOR: #00FF00""µ|(TpsCycleMoy5CycleEnS)| sec|¤/fontµ¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        WriteXml.WriteStartElement("Ligne11")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Condition", "(TpsCycleMoy5CycleEnS)|{Sup}|[TpsCyclePrevEnS]")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteElementString("Ligne", "¤div align=centerµCadence réalisée : ¤font style=""BACKGROUND-COLOR: #FF0000""µ|(TpsCycleMoy5CycleEnS)| sec|¤/fontµ¤/divµ")
        WriteXml.WriteWhitespace(vbCrLf)
        WriteXml.WriteEndElement()
        WriteXml.WriteWhitespace(vbCrLf)

        ' WriteEndDocument closes the elements still open, here ParamLiaisonGPouERP, and Close
        ' releases the file so it can be read straight away.
        WriteXml.WriteEndDocument()
        WriteXml.Flush()
        WriteXml.Close()

        CreatFicXML = True
    End Function

    ''' <summary>
    ''' Replaces every row of Table_CodeTRSRegr01 with the codes in PubLsCodeTRSRec01. It returns
    ''' False when the database or the table cannot be opened, with a message shown, or when an
    ''' intercepted error occurs, which is logged. Errors are only intercepted while
    ''' PubComInterceptionErrON is True; otherwise they reach the caller.
    ''' </summary>
    Function CreatOuMAJTbCodeTRSRegr01() As Boolean
        'Crée et remplie la table Table_CodeTRSRegr01
        If PubComInterceptionErrON Then
            On Error GoTo GererErreur
        End If
        CreatOuMAJTbCodeTRSRegr01 = False
        Dim MacI As Integer
        Dim CnBDDTRS As OleDb.OleDbConnection
        Dim StTable As GestionTableAccess
        Dim CheminEtNomBDDSystem As String

        StTable = Nothing

        ' The workgroup file System.Mdw is looked for in the same folder as the TRS database. The
        ' backslash test avoids doubling the separator when the folder already ends with one.
        CheminEtNomBDDSystem = RenvoiDossierPourUnCheminFichierComplet(PubCheminEtNomBaseDeDonneeTRS, "", "")
        If Right(CheminEtNomBDDSystem, 1) = "\" Then
            CheminEtNomBDDSystem = CheminEtNomBDDSystem & "System.Mdw"
        Else
            CheminEtNomBDDSystem = CheminEtNomBDDSystem & "\System.Mdw"
        End If

        'Ouvre la base
        CnBDDTRS = Nothing
        ' The result was set to False above, so this early exit returns False.
        If OuvreBaseDeDonneeAccess(PubCheminEtNomBaseDeDonneeTRS, "<UTILISATEUR_BDD>", "<MOT_DE_PASSE_BDD>", CheminEtNomBDDSystem, CnBDDTRS, False, "") = False Then
            MsgBox("Impossible d'ouvrir la base de données" & PubCheminEtNomBaseDeDonneeTRS, MsgBoxStyle.Critical, "ERREUR")
            Exit Function
        End If

        StTable.NomTable = "Table_CodeTRSRegr01"
        StTable.Table = Nothing
        StTable.Adaptateur = Nothing
        StTable.DataSetRetour = Nothing
        ' The connection is closed before leaving, so a failure to open the table does not leave
        ' the database open.
        If OuvertureTableOuRequeteAccess(StTable.NomTable, CnBDDTRS, StTable.Table, StTable.Adaptateur, StTable.DataSetRetour, "") = False Then
            BoiteMessageVELDANIA("Impossible d'ouvrir la table " & StTable.NomTable, MsgBoxStyle.Critical, "ERREUR")
            CnBDDTRS.Close()
            Exit Function
        End If

        'Efface tous les enregistrements
        If StTable.Table.Rows.Count <> 0 Then
            For MacI = 0 To StTable.Table.Rows.Count - 1
                StTable.Enr = StTable.Table.Rows(MacI)
                StTable.Enr.Delete()
            Next MacI
            BDDAccessSupprimeEnregistrement(StTable)
        End If

        'ajoute le(s) enregistrement(s) dans la table
        If PubNbCodeTRSRec01 > 0 Then
            For MacI = 1 To PubNbCodeTRSRec01
                StTable.Enr = StTable.Table.NewRow
                StTable.Enr("CodeTrsReg") = PubLsCodeTRSRec01(MacI)
                BDDAccessAjouteEnregistrement(StTable, False)
            Next MacI
        End If


        'Ferme la table et la BDD
        StTable.Table.Dispose()
        CnBDDTRS.Close()
        CnBDDTRS = Nothing
        CreatOuMAJTbCodeTRSRegr01 = True
        Exit Function

' Reached only when PubComInterceptionErrON enabled the handler. The connection is closed only if
' it was opened, because CnBDDTRS is still Nothing when the failure happens before the open.
GererErreur:
        CreatOuMAJTbCodeTRSRegr01 = False
        EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.CreatOuMAJTbCodeTRSRegr01 - Erreur suivante " & Err.Description)
        If CnBDDTRS IsNot Nothing Then CnBDDTRS.Close()
    End Function

    ''' <summary>
    ''' Takes no input and returns the same fixed text on every call.
    ''' </summary>
    Function DefAZ() As String
        Dim A As String
        A = "<MOT_DE_PASSE>"
        DefAZ = A
    End Function

End Module
