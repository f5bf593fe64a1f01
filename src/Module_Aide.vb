''' <summary>
''' Declares program-wide shared state. Because module members are shared, each field here is a
''' single instance visible to all code in the project. Incoming UDP text is held in two FIFO
''' queues, one typed and one untyped. Machines, TRS codes, MAP codes and availability days sit in
''' dynamic arrays that stay Nothing until resized, and each is paired with a separate count field,
''' such as NbMachine for LsMachine. Structures group the ParLiaisonGPERP parameters, the
''' ParamLicEtVersTRS values, shift hours and per-machine running state, and one Win32 function is
''' declared for opening a console.
''' </summary>
Module Module_Aide

    ''' <summary>
    ''' Typed FIFO of received messages; Dequeue on an empty queue throws InvalidOperationException,
    ''' so check Count before dequeuing.
    ''' </summary>
    Public PileMessageUDP As New Queue(Of MessageUDP)
    ''' <summary>
    ''' The non-generic Queue stores items as Object, so each dequeued item must be cast back to its
    ''' real type before use.
    ''' </summary>
    Public PileMessageUDPCpt As New Queue

    ''' <summary>
    ''' A UDP message received from a box, with its arrival time and the sender's address.
    ''' </summary>
    Public Class MessageUDP
        Public Message As String
        Public DateHeureMessage As Date
        Public AdresseIP As String
        Public TraiteON As Boolean
    End Class

    ''' <summary>
    ''' Pairs a calendar day with a flag; it is used module-wide in PubLsDispoMac and per machine in
    ''' StructureLsMachine.LsDispoMac.
    ''' </summary>
    Public Structure PubStDispoMac
        Public DateJour As Date
        Public TravailON As Boolean
    End Structure


    Public PubParamLicEtVersTRS As PubStParamLicEtVersTRS

    Public Structure PubSTHeuresEquip
        Public HeureDebEquipe01 As Date
        Public HeureFinEquipe01 As Date
        Public HeureDebEquipe02 As Date
        Public HeureFinEquipe02 As Date
    End Structure
    ''' <summary>
    ''' Its text equals the name of the MacSuiviONTbCdMac field in PubStParamLicEtVersTRS, so
    ''' renaming either one leaves the two out of step.
    ''' </summary>
    Public Const PubMacSuiviONTbCdMacClef As String = "MacSuiviONTbCdMac"
    ''' <summary>
    ''' Bound 7 gives eight entries, indices 0 through 7, and each element starts with all four
    ''' times at Date.MinValue until assigned.
    ''' </summary>
    Public PubHeureEquipDef(7) As PubSTHeuresEquip
    Public Const PubHeureEquipDefClefRacine As String = "\ParamDef\HeuresEquip"
    Public PubParAppAutoON As Boolean
    Public PubNbDispoMac As Integer
    ''' <summary>
    ''' Stays Nothing until ReDim; PubNbDispoMac is kept separately, so resizing this array does not
    ''' change the count.
    ''' </summary>
    Public PubLsDispoMac() As PubStDispoMac
    Public PubNoJourPlanEnJour As Integer

    ''' <summary>
    ''' Follows the same pattern: the array stays Nothing until resized, and NbMachine, being a
    ''' Short, caps the count at 32767.
    ''' </summary>
    Public LsMachine() As StructureLsMachine
    Public NbMachine As Short
    Public PbFLSON As Boolean
    Public LsCodeTRS() As TypeLsCodeTRS
    Public NbCodeTRS As Integer
    Public LsCodeTRSMAP() As String
    Public NbCodeTRSMAP As Short
    Public PubPrdreHCourSiArret As Boolean

    Public PubMessInfo As PubStMessInfo
    Public Structure PubStMessInfo
        Public TitreMess As String
        Public Mess As String
        Public TpsAffEnMs As Integer
    End Structure

    Public PubTxtDiff As String

    Public Structure PubStVerMessCpt
        Public CodeMacCpt As String
        Public PrendreON As Boolean
    End Structure

    ''' <summary>
    ''' CouleurAssocie is an Integer, not a Color as in PubStParCreatLngTxtAff, so moving a value
    ''' between the two needs an explicit conversion.
    ''' </summary>
    Public Structure TypeLsCodeTRS
        Public CodeTRS As String
        Public DesignCodeTRS As String
        Public CouleurAssocie As Integer
        Public CdeTypeOFLie As String
        Public NoOFLie As Integer
        Public NoOPLie As Integer
    End Structure


    ''' <summary>
    ''' Four values together identify an OF and operation; StructureLsMachine holds two of these,
    ''' OfOPActu and OfOPAVen.
    ''' </summary>
    Public Structure StOFOP
        Public CodeTypeOF As String
        Public NoOF As Integer
        Public NoLancementOF As Integer
        Public NoOP As Integer
    End Structure

    Public Structure PubStNoLcTRS
        Public NoLWin As String
        Public NoLTRS As String
        Public NoLTRSST As String
        Public NoLOKON As Boolean
    End Structure

    ''' <summary>
    ''' Declared as a field rather than a Const like the keys above, so its text can be changed at
    ''' run time.
    ''' </summary>
    Public PubPrdreHCourSiArretCLef As String = "PrdreHCourSiArret"


    Public ParLiaisonGPERP As PubStParLiaisonGPERP

    ''' <summary>
    ''' Each Champ member carries its own existence flag, type and name, so every field can be
    ''' present or absent independently of the others.
    ''' </summary>
    Public Structure PubStParLiaisonGPERP
        Public TParLiaisonOKON As Boolean
        Public ChaineConnexion As String
        Public TexteSiChaineConnexionAbsent As String
        Public NomTableOuReq As String
        Public TexteSQLGamme As String
        Public ChampClefCodeTypeOF As TParLiaisonGPERPChamp
        Public ChampClefNoOF As TParLiaisonGPERPChamp
        Public ChampClefNoOP As TParLiaisonGPERPChamp
        Public ChampQuantPrevOF As TParLiaisonGPERPChamp
        Public ChampCodeArticle As TParLiaisonGPERPChamp
        Public ChampDesignationArticle As TParLiaisonGPERPChamp
        Public ChampCodeMachineGamme As TParLiaisonGPERPChamp
        Public ChampNbPieceGamOF As TParLiaisonGPERPChamp
        Public ChampNbSecArretTRS As TParLiaisonGPERPChamp
        Public TpsCyclePrevEnS As TParLiaisonGPERPChamp
        Public FicHTMOuiNon As Boolean
        Public ScriptMAJSiteWeb As String
        ''' <summary>
        ''' A Byte count from 0 to 255; under VB's default overflow checking, adding 1 to 255 throws
        ''' OverflowException.
        ''' </summary>
        Public NbTxtAffTab As Byte
        ''' <summary>
        ''' Nested: each TxtAffTab entry holds its own line array and Byte line count, so the tablet
        ''' text forms a two-level table.
        ''' </summary>
        Public TxtAffTab() As PubStTParLiaisonGPERPTxtTabAt
        Public NbADP As Integer
        Public LsADP() As PubStParADP
    End Structure

    ''' <summary>
    ''' One ERP field described in ParamLiaisonGP.Xml (Existe, Type, NomChamp).
    ''' </summary>
    Public Structure TParLiaisonGPERPChamp
        Public ChampExisteON As Boolean
        Public TypeChamp As String
        Public NomChamp As String
    End Structure

    ''' <summary>
    ''' One tablet text line and the condition that shows it.
    ''' </summary>
    Public Structure TparLiaisonGPERPLnTxt
        Public ConditionON As Boolean
        Public TexteCondition As String
        Public LigneTxt As String
    End Structure

    Public Structure PubStTParLiaisonGPERPTxtTabAt
        Public NbLinTxtAffTablette As Byte
        Public LinTxtAffTablette() As TparLiaisonGPERPLnTxt
    End Structure

    Public Structure PubStParADP
        Public TxtOFOP As String
    End Structure

    ''' <summary>
    ''' A Structure is a value type, so reading LsMachine(i) into a local copies it and changes must
    ''' be written back to the array element; arrays it holds, such as LsDispoMac and TexteHTML, are
    ''' still shared by such copies.
    ''' </summary>
    Public Structure StructureLsMachine
        Public CodeMachine As String
        Public CptPointDynamique As Integer
        Public NomMachine As String
        ''' <summary>
        ''' Mac, Conf and NC each keep a Deb, Fin and FinPrec value, forming three parallel counter
        ''' sets.
        ''' </summary>
        Public CptMacDeb As Integer
        Public CptMacFin As Integer
        Public CptMacFinPrec As Integer
        Public CptTable As Integer
        Public CptTableOK As Boolean
        Public OfOPActu As StOFOP
        Public OfOPAVen As StOFOP
        Public NbPceConfCum As Integer
        Public NbPceNonConfCum As Integer
        Public NbPceReglCum As Integer
        Public DateHeureDebOF As Date
        Public TpsTotEnHSurOF As Single
        Public TpsDPRODEnHSurOF As Single
        Public TpsARRETEnHSurOF As Single
        Public TpsREGLEnHSurOF As Single
        Public TpsReg01EnHSurOF As Single

        Public CptDynTbOFRecap As Integer
        Public CptConfDeb As Integer
        Public CptConfFin As Integer
        Public CptConfFinPrec As Integer
        Public CptNCDeb As Integer
        Public CptNCFin As Integer
        Public CptNCFinPrec As Integer
        Public DateHeureDebut As Date
        Public DateHeureDerniereInfo As Date
        Public DateHeureDernierEnr As Date
        Public DateHeureDerniereCad As Date
        Public DernierTempsDeCycleEnMS As Integer
        Public NbSecondeMachineDef As Short
        Public CompteurAEnrON As Boolean
        Public FinProdAEnrON As Boolean
        Public CodeTRSEnCour As String
        Public CodeTRSNouveau As String
        Public CodeTRSArretNRAVenir As String
        Public CodeTRSClient As String
        Public CodeTRSAvtArNor As String

        Public ReglageEnCour As Boolean
        Public TravailNRPrisEnCompte As Boolean
        Public NbPieceDemarrage As Integer
        Public NbPieceDemarrageSpecif As Integer
        Public NbPieceReglageDeSuite As Integer
        Public DateHeureDebPieceReglage As Date

        Public NbSecondeMachineSpecif As Integer

        ''' <summary>
        ''' Two shifts times start and end times seven day suffixes give 28 separate Date fields,
        ''' unlike the indexed PubHeureEquipDef, so moving values between them means mapping each
        ''' suffix by hand.
        ''' </summary>
        Public HeureDebEquipe01LU As Date
        Public HeureDebEquipe01MA As Date
        Public HeureDebEquipe01ME As Date
        Public HeureDebEquipe01JE As Date
        Public HeureDebEquipe01VE As Date
        Public HeureDebEquipe01SA As Date
        Public HeureDebEquipe01DI As Date
        Public HeureFinEquipe01LU As Date
        Public HeureFinEquipe01MA As Date
        Public HeureFinEquipe01ME As Date
        Public HeureFinEquipe01JE As Date
        Public HeureFinEquipe01VE As Date
        Public HeureFinEquipe01SA As Date
        Public HeureFinEquipe01DI As Date

        Public HeureDebEquipe02LU As Date
        Public HeureDebEquipe02MA As Date
        Public HeureDebEquipe02ME As Date
        Public HeureDebEquipe02JE As Date
        Public HeureDebEquipe02VE As Date
        Public HeureDebEquipe02SA As Date
        Public HeureDebEquipe02DI As Date
        Public HeureFinEquipe02LU As Date
        Public HeureFinEquipe02MA As Date
        Public HeureFinEquipe02ME As Date
        Public HeureFinEquipe02JE As Date
        Public HeureFinEquipe02VE As Date
        Public HeureFinEquipe02SA As Date
        Public HeureFinEquipe02DI As Date
        ''' <summary>
        ''' Because this is an array inside the structure, copies of the same machine share it;
        ''' ReDim on one copy replaces only that copy's reference.
        ''' </summary>
        Public LsDispoMac() As PubStDispoMac
        Public LsDispoMacAJourON As Boolean

        Public NoRelaisBlocage As Byte
        Public AdresseIP As String
        ''' <summary>
        ''' A Short holds -32768 to 32767, so port numbers above 32767 cannot be stored here.
        ''' </summary>
        Public NoPortUdp As Short
        Public TexteHTML() As String
        Public TexteHTMLIni As Boolean
        Public NbPieceEnMemeTps As Byte
        Public CodeTRSMAP As String
        Public PosRel10 As Byte

        ''' <summary>
        ''' Holds the same four parts as StOFOP, but as separate fields rather than as a StOFOP
        ''' value.
        ''' </summary>
        Public CdTpOFAvtChgtLieCTrs As String
        Public NoOFAvtChgtLieCTrs As Integer
        Public NoLancAvtChgtLieCTrs As Integer
        Public NoOPAvtChgtLieCTrs As Integer
        Public CptDynRecChgtLieCTrs As Integer

        Public BloqEnCourON As Boolean
        ''' <summary>
        ''' A Byte counter, so it holds at most 255 cycles.
        ''' </summary>
        Public NbCycleSurBloq As Byte

        Public MacSuiviON As Boolean
        Public MacSuiviTraiteON As Boolean

        Public PrendreMessON As Boolean
        Public PrendreMessPECON As Boolean

        Public DernCdTRSFic As String

        Public NoADP As Byte
        Public TxtOFOPADP As String

    End Structure

    Public Structure PubStParCreatLngTxtAff
        Public NbPiece As Integer
        Public NoIpCodeTRS As Integer
        Public TempsEnCour As Single
        Public RecupDonneeOF As TypeDonneeGPouERP
        Public NbPceEnMemTpsMac As Decimal
        ''' <summary>
        ''' Color is a structure; when left unset it equals Color.Empty.
        ''' </summary>
        Public CouleurCodeTRS As Color
    End Structure

    Public Structure PubStParCFTS
        Public InfoADPON As Boolean
    End Structure

    Public Structure PubStParamLicEtVersTRS
        Public DemoON As Boolean
        Public NoLicenceTRS As String
        Public NoVersionTRS As String
        Public NoVersionFicEch As String
        Public NbLicBoitDispo As Integer
        Public NbLicBoitUtil As Integer
        Public NbLicBoitVu As Integer
        Public MacSuiviONTbCdMac As Boolean
        Public NbLicCaptDispo As Integer
        Public NbLicCaptUtil As Integer
        Public NbLicCaptVu As Integer
    End Structure

    ''' <summary>
    ''' Win32 call that gives the process a new console; it returns zero on failure, for example
    ''' when the process already has a console.
    ''' </summary>
    Public Declare Function AllocConsole Lib "kernel32" () As Integer

End Module
