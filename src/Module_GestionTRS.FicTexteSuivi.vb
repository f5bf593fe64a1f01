' Builds, for one machine, the exchange files read by the tablets, and can push a short OF/OP text
' by UDP. ConnexionGPOuERPCreatFicTexteSuivi gets the current OF data from
' ConnexionGPouERPInterroge and looks up the machine's code TRS in LsCodeTRS to encode the code,
' its colour and a flag. Then, for each configured display set, it filters the lines with
' ConnexionGPOuERPTestCondition and renders them with
' ConnexionGPOuERPCreatFicTexteSuiviCreeUneLigne. Each set yields an XML-like .Txt file, an
' optional .Htm file and a copy in the machine's TexteHTML array. The module-level flag
' BvCreatDirMachinesOK is shared by all machines, so the Machines folder is checked only until
' that flag is first set.
Imports System.Math
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Mail
Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Net.Smtp
Imports MimeKit
Imports System.Drawing.Color
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Web.HttpUtility

Imports System.Data.SqlClient

Partial Module Module_GestionTRS

	''' <summary>
	''' One element of a tablet file: its name and its text.
	''' </summary>
	Public Structure TypeElementXML
		Public NomElement As String
		Public Element As String
	End Structure

	''' <summary>
	''' Set by the first call that reaches the folder step; after that the Machines folder is taken
	''' to exist and is not checked again, for any machine.
	''' </summary>
	Private BvCreatDirMachinesOK As Boolean

	''' <summary>
	''' NoMachine indexes LsMachine. The results are files on disk, the machine's TexteHTML and
	''' TxtOFOPADP fields and possibly one UDP message; there is no return value.
	''' </summary>
	Public Sub ConnexionGPOuERPCreatFicTexteSuivi(ByVal NoMachine As Integer, ByVal BvCycle30SON As Boolean, Optional ByVal BvParCFTS As PubStParCFTS = Nothing)
		Dim BvExecCreatFicSuiviOK As Boolean
		' Errors are trapped only when PubComInterceptionErrON is set; otherwise any failure, such
		' as a file write, goes up to the caller.
		If PubComInterceptionErrON Then
		    On Error GoTo ErrGest
		End If
		'-----------------------------------
		Dim ChCodeTRS As String
		'-----------------------------------
		Dim ParCreatLngTxtAff As PubStParCreatLngTxtAff = Nothing
		'-----------------------------------
		Dim BvTraitFicTxtOK As Boolean
		'-----------------------------------
		Dim ChFicLngTxtAff As String
		'-----------------------------------
		Dim LsElementFicXml(100) As TypeElementXML
		Dim NoElementFicXml As Integer
		'-----------------------------------
		Dim ChContenuFicXml As String
		Dim ChFicHtm As String
		Dim ChContenuFicHtml As String
		'-----------------------------------
		Dim Ki As Integer
		Dim ChDossierAT As String
		'-----------------------------------
		Dim StRndwrTxt As StreamWriter
		'-----------------------------------
		Dim StRndwrHTML As StreamWriter
		'-----------------------------------
		Dim CouleurWin32 As Integer
		'-----------------------------------
		Dim KI2 As Byte
		'-----------------------------------
		Dim ChLigneTxtAff As String

		If DossierEchangeTabletteTRS = "" Then
			ChCodeTRS = ""
			Exit Sub
		End If

		'-----------------------------------
		If ParLiaisonGPERP.TParLiaisonOKON = False Then
			' Loads the GP/ERP link settings on demand, because the display sets and the ADP list
			' below come from ParLiaisonGPERP.
			ConnexionGPouERPLitParam()
		End If
        '-----------------------------------

		ChCodeTRS = ""

		' Cleared first so that, when no OF is current, the data passed to the conditions and line
		' builders stays marked as not OK.
		ParCreatLngTxtAff.RecupDonneeOF = Nothing
		ParCreatLngTxtAff.RecupDonneeOF.DonneeOK = False
		' OF data is requested only when the current OF has a type code and a number above zero.
		If TestVide2(LsMachine(NoMachine).OfOPActu.CodeTypeOF) <> "" AndAlso TestVideL(LsMachine(NoMachine).OfOPActu.NoOF) > 0 Then
			BvExecCreatFicSuiviOK = True
		End If
        '-----------------------------------
        If BvExecCreatFicSuiviOK Then
			ParCreatLngTxtAff.RecupDonneeOF = ConnexionGPouERPInterroge(LsMachine(NoMachine).OfOPActu.CodeTypeOF, LsMachine(NoMachine).OfOPActu.NoOF, LsMachine(NoMachine).CodeMachine, LsMachine(NoMachine).OfOPActu.NoOP)
		Else
			' Without an OF, one piece at a time is assumed.
			ParCreatLngTxtAff.RecupDonneeOF.NbPceEnMemeTps = 1
		End If

		'-----------------------------------
		ParCreatLngTxtAff.NoIpCodeTRS = 0
		' Finds the index of the machine's code in LsCodeTRS, matching CodeTRSMAP when it is set
		' and CodeTRSClient otherwise. The index stays 0 when there is no current code or no
		' match.
		If LsMachine(NoMachine).CodeTRSEnCour <> "" Then
			For Ki = 1 To NbCodeTRS
				If TestVide2(LsMachine(NoMachine).CodeTRSMAP) <> "" Then
					'-----------------------------------
					If LsMachine(NoMachine).CodeTRSMAP = LsCodeTRS(Ki).CodeTRS Then
						ParCreatLngTxtAff.NoIpCodeTRS = Ki
						Exit For
					End If
					'-----------------------------------
				Else
					If LsMachine(NoMachine).CodeTRSClient = LsCodeTRS(Ki).CodeTRS Then
						ParCreatLngTxtAff.NoIpCodeTRS = Ki
						Exit For
					End If
				End If
			Next
		End If
		'-----------------------------------
		NoElementFicXml = 0
		' Element 1 is always the exchange-file version.
		NoElementFicXml += 1

		LsElementFicXml(NoElementFicXml).NomElement = "Version"
		LsElementFicXml(NoElementFicXml).Element = PubParamLicEtVersTRS.NoVersionFicEch

		' Builds the CodeTRS element as code|colour|flag|A|R|G|B. A code with no match in
		' LsCodeTRS gets 16777215 as its colour, and in this branch the flag is always 1.
		If TestVide2(LsMachine(NoMachine).CodeTRSMAP) <> "" Then
			ChCodeTRS = LsMachine(NoMachine).CodeTRSMAP
			If ParCreatLngTxtAff.NoIpCodeTRS = 0 Then
				ChCodeTRS += "|16777215"
			Else
				ChCodeTRS += "|" & Format(LsCodeTRS(ParCreatLngTxtAff.NoIpCodeTRS).CouleurAssocie, "0")
			End If

			ChCodeTRS += "|1"
			'-----------------------------------
			CouleurWin32 = LsCodeTRS(ParCreatLngTxtAff.NoIpCodeTRS).CouleurAssocie
			If CouleurWin32 = 0 Then
				ChCodeTRS += "||||"
			Else
				' ColorTranslator.FromWin32 reads the integer as 0x00BBGGRR with full alpha. So
				' 255 gives A=255, R=255, G=0, B=0, and a code X with that colour and flag 1
				' yields X|255|1|255|255|0|0.
				ParCreatLngTxtAff.CouleurCodeTRS = FromArgb(CType(ColorTranslator.FromWin32(CouleurWin32).A, Integer), CType(ColorTranslator.FromWin32(CouleurWin32).R, Integer), CType(ColorTranslator.FromWin32(CouleurWin32).G, Integer), CType(ColorTranslator.FromWin32(CouleurWin32).B, Integer))
				ChCodeTRS += "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.A, "0") & "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.R, "0") & "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.G, "0") & "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.B, "0")
			End If
		Else
			' Here the code shown is CodeTRSClient, or CodeTRSEnCour when the client code is
			' empty.
			If LsMachine(NoMachine).CodeTRSClient = "" Then
				ChCodeTRS = LsMachine(NoMachine).CodeTRSEnCour
			Else
				ChCodeTRS = LsMachine(NoMachine).CodeTRSClient
			End If
			If ParCreatLngTxtAff.NoIpCodeTRS = 0 Then
				'-----------------------------------
				ChCodeTRS += "|16777215"
			Else
				ChCodeTRS += "|" & Format(LsCodeTRS(ParCreatLngTxtAff.NoIpCodeTRS).CouleurAssocie, "0")
			End If
			'-----------------------------------------------
			If LsMachine(NoMachine).TravailNRPrisEnCompte = False Then
				' The flag follows TravailNRPrisEnCompte: 0 when it is off, 1 when it is on.
				ChCodeTRS += "|0"
			Else
                ChCodeTRS += "|1"
            End If
            '-----------------------------------------------

            CouleurWin32 = LsCodeTRS(ParCreatLngTxtAff.NoIpCodeTRS).CouleurAssocie
			' Same ARGB encoding as in the CodeTRSMAP branch.
			If CouleurWin32 = 0 Then
				ChCodeTRS += "||||"
			Else
				ParCreatLngTxtAff.CouleurCodeTRS = FromArgb(CType(ColorTranslator.FromWin32(CouleurWin32).A, Integer), CType(ColorTranslator.FromWin32(CouleurWin32).R, Integer), CType(ColorTranslator.FromWin32(CouleurWin32).G, Integer), CType(ColorTranslator.FromWin32(CouleurWin32).B, Integer))
				ChCodeTRS += "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.A, "0") & "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.R, "0") & "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.G, "0") & "|" & Format(ParCreatLngTxtAff.CouleurCodeTRS.B, "0")
			End If
		End If


		' Element 2 is the CodeTRS string; element 3 is filled per display set below.
		NoElementFicXml += 1
		LsElementFicXml(NoElementFicXml).NomElement = "CodeTRS"
		LsElementFicXml(NoElementFicXml).Element = ChCodeTRS

		'-----------------------------------------------
        If LsMachine(NoMachine).NbPieceEnMemeTps = 0 Then
			' A machine count of 0 is treated as one piece at a time.
			ParCreatLngTxtAff.NbPceEnMemTpsMac = 1
		Else
			ParCreatLngTxtAff.NbPceEnMemTpsMac = LsMachine(NoMachine).NbPieceEnMemeTps
		End If
		' Elapsed time in hours: a RenvoiNbSeconde result of 5400 gives 1.5.
		ParCreatLngTxtAff.TempsEnCour = RenvoiNbSeconde(LsMachine(NoMachine).DateHeureDebut, Now) / 3600
		'-----------------------------------
		MAJTbOFRecapRoutine(NoMachine, "MajOF", False)

		' One pass per display set, from 0 to NbTxtAffTab, and Ki2 is a Byte, so it stays within 0
		' to 255. Visual Basic ignores case, so KI2 and Ki2 are one variable, and so are KI and
		' Ki, which is reused after the line loop ends.
		For Ki2 = 0 To ParLiaisonGPERP.NbTxtAffTab 'Calcul des lignes de textes affichés et création du fichier .txt et .htm
            '-----------------------------------
            If LsMachine(NoMachine).TexteHTMLIni = False Then
				' TexteHTML is sized once, on the first call for this machine, to hold one text
				' per display set.
				ReDim LsMachine(NoMachine).TexteHTML(ParLiaisonGPERP.NbTxtAffTab)
				LsMachine(NoMachine).TexteHTMLIni = True
			End If
            '-----------------------------------
            ChLigneTxtAff = ""
			' A line whose ConditionON is set is kept only when ConnexionGPOuERPTestCondition
			' accepts it against the OF data. The rendered lines are joined with no separator
			' added here.
			For KI = 1 To ParLiaisonGPERP.TxtAffTab(Ki2).NbLinTxtAffTablette 'Calcul des lignes de textes affichés
				'-----------------------------------
				If ParLiaisonGPERP.TxtAffTab(Ki2).LinTxtAffTablette(KI).ConditionON = True Then
                    '-----------------------------------
                    BvTraitFicTxtOK = ConnexionGPOuERPTestCondition(ParLiaisonGPERP.TxtAffTab(Ki2).LinTxtAffTablette(KI).TexteCondition, NoMachine, ParCreatLngTxtAff.RecupDonneeOF)
				Else
					BvTraitFicTxtOK = True
                End If
                '-----------------------------------
                If BvTraitFicTxtOK = True Then 'OK, création de la ligne de texte affiché
                    '-----------------------------------
                    ChLigneTxtAff += ConnexionGPOuERPCreatFicTexteSuiviCreeUneLigne(NoMachine, ParLiaisonGPERP.TxtAffTab(Ki2).LinTxtAffTablette(KI).LigneTxt, ParCreatLngTxtAff)
				End If
                '-----------------------------------
            Next
            '-----------------------------------
			' Version and CodeTRS are elements 1 and 2, so this display's text is element 3: each
			' file holds the TexteAff of its own display only.
			NoElementFicXml = 3
			LsElementFicXml(NoElementFicXml).NomElement = "TexteAff"
			LsElementFicXml(NoElementFicXml).Element = ChLigneTxtAff
            '-----------------------------------
            ChContenuFicXml = ""
			' The machine code is the root tag, and each element's opening tag, text and closing
			' tag go on separate lines. For example: <M1>, <Version>, the version, </Version>, and
			' so on up to </M1>.
			ChContenuFicXml = "<" & LsMachine(NoMachine).CodeMachine & ">" & vbCrLf
			For Ki = 1 To NoElementFicXml
				ChContenuFicXml += "<" & LsElementFicXml(Ki).NomElement & ">" & vbCrLf
				ChContenuFicXml += LsElementFicXml(Ki).Element & vbCrLf
				ChContenuFicXml += "</" & LsElementFicXml(Ki).NomElement & ">" & vbCrLf
			Next
			ChContenuFicXml += "</" & LsMachine(NoMachine).CodeMachine & ">"
            '-----------------------------------
            If Right(DossierEchangeTabletteTRS, 1) = "\" Then
				'-----------------------------------
				If BvCreatDirMachinesOK = False Then '1ère passge on créer le dossier s'il n'exite pas
					' This branch and the one below give the same layout; they differ only in
					' whether a backslash is added after DossierEchangeTabletteTRS.
					If Directory.Exists(DossierEchangeTabletteTRS & "Machines") = False Then
						Directory.CreateDirectory(DossierEchangeTabletteTRS & "Machines")
					End If
					BvCreatDirMachinesOK = True
				End If
                '-----------------------------------
                If Ki2 = 0 Then
					' Display set 0 writes straight into Machines, while set n writes into
					' Machines\ATnn. So Ki2 = 3 gives Machines\AT03\ followed by the machine code
					' and .Txt or .Htm.
					ChFicLngTxtAff = DossierEchangeTabletteTRS & "Machines\" & LsMachine(NoMachine).CodeMachine & ".Txt"
					ChFicHtm = DossierEchangeTabletteTRS & "Machines\" & LsMachine(NoMachine).CodeMachine & ".Htm"
				Else
					' Each AT folder is checked on every call, unlike the Machines folder.
					ChDossierAT = DossierEchangeTabletteTRS & "Machines\AT" & Format(Ki2, "00")
					If My.Computer.FileSystem.DirectoryExists(ChDossierAT) = False Then
						My.Computer.FileSystem.CreateDirectory(ChDossierAT)
					End If
					ChFicLngTxtAff = DossierEchangeTabletteTRS & "Machines\AT" & Format(Ki2, "00") & "\" & LsMachine(NoMachine).CodeMachine & ".Txt"
					ChFicHtm = DossierEchangeTabletteTRS & "Machines\AT" & Format(Ki2, "00") & "\" & LsMachine(NoMachine).CodeMachine & ".Htm"
				End If
			Else
				'-----------------------------------
				If BvCreatDirMachinesOK = False Then '1ère passge on créer le dossier s'il n'exite pas
					If Directory.Exists(DossierEchangeTabletteTRS & "\Machines") = False Then
						Directory.CreateDirectory(DossierEchangeTabletteTRS & "\Machines")
					End If
					BvCreatDirMachinesOK = True
				End If
                '-----------------------------------
                If Ki2 = 0 Then
					ChFicLngTxtAff = DossierEchangeTabletteTRS & "\Machines\" & LsMachine(NoMachine).CodeMachine & ".Txt"
					ChFicHtm = DossierEchangeTabletteTRS & "\Machines\" & LsMachine(NoMachine).CodeMachine & ".Htm"
				Else
					ChDossierAT = DossierEchangeTabletteTRS & "\Machines\AT" & Format(Ki2, "00")
					If My.Computer.FileSystem.DirectoryExists(ChDossierAT) = False Then
						My.Computer.FileSystem.CreateDirectory(ChDossierAT)
					End If
					ChFicLngTxtAff = DossierEchangeTabletteTRS & "\Machines\AT" & Format(Ki2, "00") & "\" & LsMachine(NoMachine).CodeMachine & ".Txt"
					ChFicHtm = DossierEchangeTabletteTRS & "\Machines\AT" & Format(Ki2, "00") & "\" & LsMachine(NoMachine).CodeMachine & ".Htm"
				End If
			End If

            '-----------------------------------
            'Création du fichier texte
            StRndwrTxt = New StreamWriter(ChFicLngTxtAff)
			' The StreamWriter created above replaces any existing file with this content.
			StRndwrTxt.Write(ChContenuFicXml)
			StRndwrTxt.Close()
            '-----------------------------------
            If ParLiaisonGPERP.FicHTMOuiNon = True Then
				' The .Htm file is written only when HTML output is enabled and ModHTMLMac reports
				' a template. It holds the template's header, the lines, then its footer.
				If ModHTMLMac.ExisteOn = True Then
                    StRndwrHTML = New StreamWriter(ChFicHtm)
                    ChContenuFicHtml = ModHTMLMac.EnteteFic
                    ChContenuFicHtml += ChLigneTxtAff & vbCrLf
                    ChContenuFicHtml += ModHTMLMac.FinFic
                    '-----------------------------------
                    StRndwrHTML.Write(ChContenuFicHtml)
                    '-----------------------------------
                    StRndwrHTML.Close()
                End If
            End If

            '-----------------------------------
            LsMachine(NoMachine).TexteHTML(Ki2) = ChLigneTxtAff
		Next
        '-----------------------------------
        If ParLiaisonGPERP.NbADP > 0 Then
			' Only the ADP entry whose number equals the machine's NoADP is rendered, from its
			' TxtOFOP template.
			If LsMachine(NoMachine).NoADP > 0 Then
				For Ki = 1 To ParLiaisonGPERP.NbADP
					If Ki = LsMachine(NoMachine).NoADP Then
						ChLigneTxtAff = ConnexionGPOuERPCreatFicTexteSuiviCreeUneLigne(NoMachine, ParLiaisonGPERP.LsADP(Ki).TxtOFOP, ParCreatLngTxtAff)
                        '-----------------------------------
                        If LsMachine(NoMachine).TxtOFOPADP <> ChLigneTxtAff Then
                            ' The text is stored and sent only when it differs from the last one,
                            ' so an unchanged text sends no message. It goes as A11@ followed by
                            ' the text, to the machine's address and UDP port, and only when an
                            ' address is set.
                            LsMachine(NoMachine).TxtOFOPADP = ChLigneTxtAff
                            If String.IsNullOrEmpty(LsMachine(NoMachine).AdresseIP) = False Then
                                EnvoiMessageUDP(LsMachine(NoMachine).AdresseIP, LsMachine(NoMachine).NoPortUdp, "A11@" & ChLigneTxtAff)
                            End If
                        End If
                    End If
                Next
			End If
        End If
        '-----------------------------------
        Exit Sub
ErrGest:
		' Logs the error text; the routine then ends without raising it again, so the caller sees
		' no failure.
		EnregistreLesLogPrg("ERREUR", "Module_GestionTRS.ConnexionGPOuERPCreatTexteSuivi - Erreur suivante : " & Err.Description)
		' A write that failed leaves no file open.
		If StRndwrTxt IsNot Nothing Then StRndwrTxt.Close()
		If StRndwrHTML IsNot Nothing Then StRndwrHTML.Close()
	End Sub

End Module
