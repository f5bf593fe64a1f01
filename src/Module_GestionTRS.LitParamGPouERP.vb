' Reads the link settings file ParamLiaisonGP.Xml from the tablet exchange folder into the shared
' ParLiaisonGPERP record, plus the module-level HTML lists LsAtHTML/NbAtHTML and the template
' ModHTMLMac. The XML is streamed with a reader, and the current path of element names is kept by
' depth in an array. Each text value is routed by that path (level 1, then 2, 3 and 4) to the
' matching field. Count elements (NbAt, NbMac, NbLigne, NbADP) and VersionFic size the arrays, so
' the file must give them before the entries they size. HTML templates are loaded through
' ConnexionGPouERPLitParamModHTML.
Imports MimeKit
Imports System.Drawing.Printing
Imports System.Net.Http.Headers

Partial Module Module_GestionTRS
    ''' <summary>
    ''' Loads the settings at most once. After a complete read sets TParLiaisonOKON, later calls
    ''' return at once; a missing file leaves the flag False, so the next call tries again.
    ''' </summary>
    Public Sub ConnexionGPouERPLitParam()
        Dim ChaineFic As String
        Dim ChaineFicHTML As String
        Dim Cpt As Integer
        Dim TbDeTb() As String
        Dim CptMAx As Integer
        Dim CptLn01 As Byte
        Dim CptAtt As Byte
        Dim CptAtt01 As Byte
        Dim CptAtHTML As Byte
        Dim CptMac As Byte
        ' Holds the VersionFic value. It decides whether each LigneNN block of a TexteAffTablette
        ' section has Condition and Ligne children or is a plain text line.
        Dim VerParAutorise As String

        CptMAx = 0
        VerParAutorise = ""
        With ParLiaisonGPERP
            ' Guard against reloading: the flag is only set when the root element's end tag has
            ' been read.
            If .TParLiaisonOKON Then Exit Sub

            ' Starts from a fresh record so nothing from an earlier partial read survives. This
            ' includes FicHTMOuiNon, which the code below can only ever set to True.
            ParLiaisonGPERP = New PubStParLiaisonGPERP

            ' Appends the file name with exactly one backslash, whether or not the folder setting
            ' ends with one.
            If Microsoft.VisualBasic.Right$(DossierEchangeTabletteTRS, 1) = "\" Then
                ChaineFic = DossierEchangeTabletteTRS & "ParamLiaisonGP.Xml"
            Else
                ChaineFic = DossierEchangeTabletteTRS & "\ParamLiaisonGP.Xml"
            End If
            ' A missing file shows a critical message and leaves the settings unloaded; no
            ' exception is raised to the caller.
            If Not My.Computer.FileSystem.FileExists(ChaineFic) Then
                MsgBox("Impossible de trouver le fichier " & ChaineFic, MsgBoxStyle.Critical, "ERREUR")
                Exit Sub
            End If

            Dim Lecteur As New System.Xml.XmlTextReader(ChaineFic)
            ' With no resolver, the reader does not fetch external DTDs or entities named in the
            ' file.
            Lecteur.XmlResolver = Nothing
            ' Cpt is the depth of the current element: -1 before the root, 0 for the root, 1 for
            ' its children, and so on. TbDeTb(Cpt) holds that element's name.
            Cpt = -1
            CptLn01 = 0
            ' The path array grows only when a deeper level than any seen before is reached. Slots
            ' deeper than the current element keep the names from earlier elements.
            ReDim TbDeTb(0)
            Do While (Lecteur.Read())
                'Return the type of current node
                Select Case Lecteur.NodeType
                    Case Xml.XmlNodeType.Element 'Display beginning of Element
                        Cpt = Cpt + 1
                        If Cpt > CptMAx Then
                            CptMAx = Cpt
                            ReDim Preserve TbDeTb(0 To CptMAx)
                        End If
                        ' Records this element's name at its depth, so text nodes below can be
                        ' routed by TbDeTb(1), TbDeTb(2), and so on.
                        TbDeTb(Cpt) = Dimen(Lecteur.Name, False, False)
                    Case Xml.XmlNodeType.Text 'Display text content 
                        ' Routing is by the level-1 element name (a direct child of the root).
                        ' Inner Select blocks then look at deeper levels of the same path.
                        Select Case TbDeTb(1)
                            Case "VersionFic"
                                VerParAutorise = TestVide2(Dimen(Lecteur.Value, True, True))
                                ' Allocates ten text blocks, 0 to 9, for TexteAffTablette and
                                ' TexteAffTablette01 to 09. VersionFic must therefore come before
                                ' any of those sections.
                                ReDim .TxtAffTab(9)
                                CptAtt = 0
                            Case "ChaineConnexion"
                                ' The raw value ADEFINIR is a placeholder; skipping it leaves the
                                ' connection string at its default from the new record.
                                If Lecteur.Value = "ADEFINIR" Then
                                    Exit Select
                                End If
                                .ChaineConnexion = TestVide2(Dimen(Lecteur.Value, True, True))
                            Case "TexteSiChaineConnexionAbsent"
                                .TexteSiChaineConnexionAbsent = TestVide2(Dimen(Lecteur.Value, True, True))
                            Case "NomTableOuReq"
                                .NomTableOuReq = Dimen(Lecteur.Value, True, True)
                            Case "TexteSQLGamme"
                                .TexteSQLGamme = Dimen(Lecteur.Value, True, True)
                            Case "ClefPrimaire"
                                ' Each key field is read from
                                ' ClefPrimaire/<field>/<Existe|Type|NomChamp>; the three levels
                                ' pick the target field and the property.
                                Select Case TbDeTb(2)
                                    Case "CodeTypeOF"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                ' The comparison is exact and case-sensitive: only
                                                ' Oui marks the field as present, and any other
                                                ' text, such as OUI, marks it absent.
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampClefCodeTypeOF.ChampExisteON = True Else .ChampClefCodeTypeOF.ChampExisteON = False
                                            Case "Type"
                                                .ChampClefCodeTypeOF.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampClefCodeTypeOF.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "NoOF"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampClefNoOF.ChampExisteON = True Else .ChampClefNoOF.ChampExisteON = False
                                            Case "Type"
                                                .ChampClefNoOF.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampClefNoOF.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "NoOP"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampClefNoOP.ChampExisteON = True Else .ChampClefNoOP.ChampExisteON = False
                                            Case "Type"
                                                .ChampClefNoOP.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampClefNoOP.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                End Select
                            Case "ChampsPrevus"
                                Select Case TbDeTb(2)
                                    ' Same three-level layout as ClefPrimaire:
                                    ' ChampsPrevus/<field>/<Existe|Type|NomChamp>.
                                    Case "CodeArticle"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampCodeArticle.ChampExisteON = True Else .ChampCodeArticle.ChampExisteON = False
                                            Case "Type"
                                                .ChampCodeArticle.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampCodeArticle.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "DesignationArticle"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampDesignationArticle.ChampExisteON = True Else .ChampDesignationArticle.ChampExisteON = False
                                            Case "Type"
                                                .ChampDesignationArticle.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampDesignationArticle.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "QuantPrevOF"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampQuantPrevOF.ChampExisteON = True Else .ChampQuantPrevOF.ChampExisteON = False
                                            Case "Type"
                                                .ChampQuantPrevOF.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampQuantPrevOF.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "CodeMachineGamme"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampCodeMachineGamme.ChampExisteON = True Else .ChampCodeMachineGamme.ChampExisteON = False
                                            Case "Type"
                                                .ChampCodeMachineGamme.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampCodeMachineGamme.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "NbPieceGamOF"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampNbPieceGamOF.ChampExisteON = True Else .ChampNbPieceGamOF.ChampExisteON = False
                                            Case "Type"
                                                .ChampNbPieceGamOF.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampNbPieceGamOF.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "NbSecArretTRS"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .ChampNbSecArretTRS.ChampExisteON = True Else .ChampNbSecArretTRS.ChampExisteON = False
                                            Case "Type"
                                                .ChampNbSecArretTRS.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .ChampNbSecArretTRS.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                    Case "TpsCyclePrevEnS"
                                        Select Case TbDeTb(3)
                                            Case "Existe"
                                                If Dimen(Lecteur.Value, True, True) = "Oui" Then .TpsCyclePrevEnS.ChampExisteON = True Else .TpsCyclePrevEnS.ChampExisteON = False
                                            Case "Type"
                                                .TpsCyclePrevEnS.TypeChamp = Dimen(Lecteur.Value, True, True)
                                            Case "NomChamp"
                                                .TpsCyclePrevEnS.NomChamp = Dimen(Lecteur.Value, True, True)
                                        End Select
                                End Select
                            Case "FicHTMOuiNon"
                                ' Case-insensitive, and only ever sets True. A value of Non leaves
                                ' the False set when the record was created.
                                If UCase(Dimen(Lecteur.Value, True, True)) = "OUI" Then .FicHTMOuiNon = True
                            Case "LsHTMLAt"
                                Select Case TbDeTb(2)
                                    Case "NbAt"
                                        ' NbAt gives the highest index; the array is sized 0 to
                                        ' NbAt. It must come before the entries, because each
                                        ' entry writes into the array.
                                        NbAtHTML = Val(Lecteur.Value)
                                        ReDim LsAtHTML(NbAtHTML)
                                    Case "ScriptMAJSiteWeb"
                                        .ScriptMAJSiteWeb = Dimen(Lecteur.Value, True, True)
                                    Case Else
                                        ' Any other level-2 name is an entry whose index is the
                                        ' name minus its first two characters. For example, At03
                                        ' gives Right$ of 2 characters, "03", so Val yields 3. The
                                        ' index is a Byte, so it must stay within 0 to 255.
                                        CptAtHTML = Val(Right$(TbDeTb(2), Len(TbDeTb(2)) - 2))
                                        Select Case TbDeTb(3)
                                            Case "NoTxtAffTab"
                                                ' Keeps the block number read from the file. The
                                                ' value is stored on the entry and also left in
                                                ' CptAtt.
                                                CptAtt = Val(Lecteur.Value)
                                                LsAtHTML(CptAtHTML).NoTxtAffTab = CptAtt
                                            Case "FicMod"
                                                If Right$(DossierEchangeTabletteTRS, 1) = "\" Then
                                                    ChaineFicHTML = DossierEchangeTabletteTRS & Dimen(Lecteur.Value, True, True)
                                                Else
                                                    ChaineFicHTML = DossierEchangeTabletteTRS & "\" & Dimen(Lecteur.Value, True, True)
                                                End If
                                                If My.Computer.FileSystem.FileExists(ChaineFicHTML) Then
                                                    ' Replaces the whole entry with the parsed template,
                                                    ' but only when the file exists. Values read earlier
                                                    ' for this entry are kept only if the returned value
                                                    ' carries them, so FicMod should come first in each
                                                    ' entry.
                                                    LsAtHTML(CptAtHTML) = ConnexionGPouERPLitParamModHTML(ChaineFicHTML)
                                                End If
                                            Case "CheminEtNomFicHTML"
                                                LsAtHTML(CptAtHTML).CheminEtNomFicHTML = Dimen(Lecteur.Value, True, True)
                                            Case "LsMac"
                                                Select Case TbDeTb(4)
                                                    Case "NbMac"
                                                        LsAtHTML(CptAtHTML).NbMac = Val(Lecteur.Value)
                                                        ' NbMac sizes the entry's machine list 0 to NbMac,
                                                        ' so it must come before the machine codes.
                                                        ReDim LsAtHTML(CptAtHTML).LsMac(LsAtHTML(CptAtHTML).NbMac)
                                                    Case Else
                                                        ' The machine index is the name minus its first
                                                        ' three characters. For example, Mac02 gives "02",
                                                        ' so the index is 2.
                                                        CptMac = Val(Right$(TbDeTb(4), Len(TbDeTb(4)) - 3))
                                                        LsAtHTML(CptAtHTML).LsMac(CptMac).CodeMac = Dimen(Lecteur.Value, True, True)
                                                End Select
                                        End Select
                                End Select
                            ' Block 0 is the unsuffixed section and blocks 1 to 9 take their
                            ' two-digit suffix. For example, TexteAffTablette04 gives Right$ "04",
                            ' so CptAtt01 is 4.
                            Case "TexteAffTablette", "TexteAffTablette01", "TexteAffTablette02", "TexteAffTablette03", "TexteAffTablette04", "TexteAffTablette05", "TexteAffTablette06", "TexteAffTablette07", "TexteAffTablette08", "TexteAffTablette09"
                                If TbDeTb(1) = "TexteAffTablette" Then
                                    CptAtt01 = 0
                                Else
                                    CptAtt01 = Val(Right$(TbDeTb(1), 2))
                                End If
                                ' Set from the current section's suffix on every text node, so the
                                ' last section read decides the value. For the unsuffixed name,
                                ' Right$ gives "te" and Val gives 0.
                                .NbTxtAffTab = Val(Right$(TbDeTb(1), 2))
                                Select Case TbDeTb(2)
                                    Case "FicHTMOuiNon"
                                        If UCase(Dimen(Lecteur.Value, True, True)) = "OUI" Then .FicHTMOuiNon = True
                                    Case "NbLigne"
                                        .TxtAffTab(CptAtt01).NbLinTxtAffTablette = Val(Dimen(Lecteur.Value, True, True))
                                        ' Lines are stored 1 to NbLigne (slot 0 is left unused),
                                        ' and the next expected line is reset to 1.
                                        ReDim .TxtAffTab(CptAtt01).LinTxtAffTablette(.TxtAffTab(CptAtt01).NbLinTxtAffTablette)
                                        CptLn01 = 1
                                    ' The case text is rebuilt on each text node, so only the
                                    ' element named for the next expected line matches. After
                                    ' NbLigne that is Ligne01, then Ligne02, and so on.
                                    ' Out-of-order lines are ignored.
                                    Case "Ligne" & Format(CptLn01, "00")
                                        ' Only these two version values use the Condition/Ligne
                                        ' layout. Any other version, including a missing
                                        ' VersionFic, reads LigneNN's own text as the line.
                                        If VerParAutorise = "20190308" OrElse VerParAutorise = "20200811" Then
                                            Select Case TbDeTb(3)
                                                Case "Condition"
                                                    ' An empty element produces no text node at all. The
                                                    ' file therefore writes Vide to mean "no condition";
                                                    ' any other text becomes the line's condition.
                                                    If String.IsNullOrEmpty(Dimen(Lecteur.Value, True, True)) Then
                                                        .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).ConditionON = False
                                                    Else
                                                        If Lecteur.Value = "Vide" Then
                                                            .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).ConditionON = False
                                                        Else
                                                            .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).ConditionON = True
                                                            .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).TexteCondition = Dimen(Lecteur.Value, True, True)
                                                        End If
                                                    End If
                                                ' The counter moves to the next line only after its
                                                ' Ligne child, so Condition must come before Ligne
                                                ' inside each LigneNN.
                                                Case "Ligne"
                                                    .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).LigneTxt = Dimen(Lecteur.Value, True, True)
                                                    CptLn01 = CptLn01 + 1
                                            End Select
                                        Else
                                            ' In the plain layout each LigneNN is a single text,
                                            ' always shown without a condition, and the counter
                                            ' advances at once.
                                            .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).ConditionON = False 'Modif 20200806
                                            .TxtAffTab(CptAtt01).LinTxtAffTablette(CptLn01).LigneTxt = Dimen(Lecteur.Value, True, True)
                                            CptLn01 = CptLn01 + 1
                                        End If
                                End Select
                            Case "ParAdp"
                                Select Case TbDeTb(2)
                                    Case "NbADP"
                                        ' The text is converted implicitly to the count. The list
                                        ' is sized 0 to NbADP, so NbADP must come before the
                                        ' ParAdpNN entries.
                                        .NbADP = Lecteur.Value
                                        ReDim .LsADP(.NbADP)
                                    Case "ParAdp01", "ParAdp02", "ParAdp03", "ParAdp04", "ParAdp05", "ParAdp06", "ParAdp07", "ParAdp08", "ParAdp09", "ParAdp10"
                                        ' The index is the two-digit suffix, so ParAdp07 goes to
                                        ' slot 7. Only the TxtOFOP child is read, with its name
                                        ' matched case-insensitively.
                                        If UCase(TbDeTb(3)) = UCase("TxtOFOP") Then .LsADP(CInt(Right$(TbDeTb(2), 2))).TxtOFOP = Dimen(Lecteur.Value, True, True)
                                End Select
                        End Select
                    Case Xml.XmlNodeType.EndElement 'Display end of Element
                        ' Each end tag returns one level up. Closing the root brings the depth
                        ' back to -1.
                        Cpt = Cpt - 1
                        ' Marks the settings as loaded only when the root element's end tag is
                        ' reached.
                        If Cpt = -1 Then .TParLiaisonOKON = True
                End Select
            Loop
            Lecteur.Close()
            ' The shared machine template, HTMLMAC.txt, is optional. It sits in the same folder
            ' and uses the same backslash handling as the settings file.
            If Microsoft.VisualBasic.Right$(DossierEchangeTabletteTRS, 1) = "\" Then
                ChaineFicHTML = DossierEchangeTabletteTRS & "HTMLMAC.txt"
            Else
                ChaineFicHTML = DossierEchangeTabletteTRS & "\HTMLMAC.txt"
            End If
            If My.Computer.FileSystem.FileExists(ChaineFicHTML) Then
                ' Loaded on every full read of the settings. When the file is absent, ModHTMLMac
                ' keeps whatever value it already had.
                ModHTMLMac = ConnexionGPouERPLitParamModHTML(ChaineFicHTML)
            End If
        End With
    End Sub


End Module
