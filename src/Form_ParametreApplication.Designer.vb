<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ParametreApplication
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ParametreApplication))
        Me.EnregistrerLesParametre = New System.Windows.Forms.Button()
        Me.BoutonFermerFormulaire = New System.Windows.Forms.Button()
        Me.AideNomDossierEchangeInfoGPAFC = New System.Windows.Forms.Label()
        Me.BoiteOngletParam = New System.Windows.Forms.TabControl()
        Me.Page01 = New System.Windows.Forms.TabPage()
        Me.LabelHeureArret03 = New System.Windows.Forms.Label()
        Me.HeureArret03 = New System.Windows.Forms.TextBox()
        Me.LabelHeureArret02 = New System.Windows.Forms.Label()
        Me.HeureArret02 = New System.Windows.Forms.TextBox()
        Me.LabelHeureArret01 = New System.Windows.Forms.Label()
        Me.HeureArret01 = New System.Windows.Forms.TextBox()
        Me.LabelAdresseIPRedirection = New System.Windows.Forms.Label()
        Me.AdresseIPRedirection = New System.Windows.Forms.TextBox()
        Me.BoutonCompacter = New System.Windows.Forms.Button()
        Me.LabelLigneCdeCompactage = New System.Windows.Forms.Label()
        Me.LigneCdeCompactage = New System.Windows.Forms.TextBox()
        Me.CaseACocherCompactageDimanche = New System.Windows.Forms.CheckBox()
        Me.CaseACocherCompactageSamedi = New System.Windows.Forms.CheckBox()
        Me.CaseACocherCompactageVendredi = New System.Windows.Forms.CheckBox()
        Me.CaseACocherCompactageJeudi = New System.Windows.Forms.CheckBox()
        Me.CaseACocherCompactageMercredi = New System.Windows.Forms.CheckBox()
        Me.CaseACocherCompactageMardi = New System.Windows.Forms.CheckBox()
        Me.CaseACocherCompactageLundi = New System.Windows.Forms.CheckBox()
        Me.LabelHeureCompactage = New System.Windows.Forms.Label()
        Me.HeureCompactage = New System.Windows.Forms.TextBox()
        Me.LabelCaseACocherChgtCTrsArrReglON = New System.Windows.Forms.Label()
        Me.CaseACocherChgtCTrsArrReglON = New System.Windows.Forms.CheckBox()
        Me.LabelEnrLogCom = New System.Windows.Forms.Label()
        Me.CaseACocherEnrLogCom = New System.Windows.Forms.CheckBox()
        Me.LabelPreRensCodeArret = New System.Windows.Forms.Label()
        Me.CaseACocherPreRensCodeArret = New System.Windows.Forms.CheckBox()
        Me.BoutonStopBip = New System.Windows.Forms.Button()
        Me.BoutonDefinirNomDossierEchangeTabletteTRS = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NomDossierEchangeTabletteTRS = New System.Windows.Forms.TextBox()
        Me.LabelCodeArretNormal = New System.Windows.Forms.Label()
        Me.CodeArretNormal = New System.Windows.Forms.TextBox()
        Me.LabelCodeReglage = New System.Windows.Forms.Label()
        Me.CodeReglage = New System.Windows.Forms.TextBox()
        Me.LabelCodeArret = New System.Windows.Forms.Label()
        Me.CodeArret = New System.Windows.Forms.TextBox()
        Me.LabelCodeTravail = New System.Windows.Forms.Label()
        Me.CodeTravail = New System.Windows.Forms.TextBox()
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC = New System.Windows.Forms.Button()
        Me.LabelNomDossierEchangeInfoGPAFC = New System.Windows.Forms.Label()
        Me.NomDossierEchangeInfoGPAFC = New System.Windows.Forms.TextBox()
        Me.LabelNoDeSocketUDPPar = New System.Windows.Forms.Label()
        Me.NoDeSocketUDPPar = New System.Windows.Forms.TextBox()
        Me.BoutonDefinirBDDTRS = New System.Windows.Forms.Button()
        Me.LabelNomBDDTRS = New System.Windows.Forms.Label()
        Me.NomBDDTRS = New System.Windows.Forms.TextBox()
        Me.Page02 = New System.Windows.Forms.TabPage()
        Me.AideNbPceApBloqPassDPROD = New System.Windows.Forms.Label()
        Me.LabelNbPceApBloqPassDPROD = New System.Windows.Forms.Label()
        Me.NbPceApBloqPassDPROD = New System.Windows.Forms.TextBox()
        Me.LabelBloqFicChgtCTRSPasCorOP = New System.Windows.Forms.Label()
        Me.BloqFicChgtCTRSPasCorOP = New System.Windows.Forms.CheckBox()
        Me.AideParamCodeTRSFinProd = New System.Windows.Forms.Label()
        Me.LabelParamCodeTRSFinProd = New System.Windows.Forms.Label()
        Me.ParamCodeTRSFinProd = New System.Windows.Forms.TextBox()
        Me.LabelChgtCTrsLieOFRepOfPrec = New System.Windows.Forms.Label()
        Me.ChgtCTrsLieOFRepOfPrec = New System.Windows.Forms.CheckBox()
        Me.LabelGererCodeTRSAvtArret = New System.Windows.Forms.Label()
        Me.CaseACocherGererCodeTRSAvtArret = New System.Windows.Forms.CheckBox()
        Me.AideParamTpsTRSRec01 = New System.Windows.Forms.Label()
        Me.LabelParamTpsTRSRec01 = New System.Windows.Forms.Label()
        Me.ParamTpsTRSRec01 = New System.Windows.Forms.TextBox()
        Me.Page03 = New System.Windows.Forms.TabPage()
        Me.LabelMacSuiviONTbCdMac = New System.Windows.Forms.Label()
        Me.MacSuiviONTbCdMac = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CaseACPrdreHCourSiArret = New System.Windows.Forms.CheckBox()
        Me.OngletParamConnex = New System.Windows.Forms.TabPage()
        Me.LabelProviderAccess = New System.Windows.Forms.Label()
        Me.ProviderAccess = New System.Windows.Forms.ListBox()
        Me.BtnParamParDef = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.BoiteOngletParam.SuspendLayout()
        Me.Page01.SuspendLayout()
        Me.Page02.SuspendLayout()
        Me.Page03.SuspendLayout()
        Me.OngletParamConnex.SuspendLayout()
        Me.SuspendLayout()
        '
        'EnregistrerLesParametre
        '
        Me.EnregistrerLesParametre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EnregistrerLesParametre.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnregistrerLesParametre.Image = My.Resources.Resources.Disquette
        Me.EnregistrerLesParametre.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EnregistrerLesParametre.Location = New System.Drawing.Point(564, 350)
        Me.EnregistrerLesParametre.Name = "EnregistrerLesParametre"
        Me.EnregistrerLesParametre.Size = New System.Drawing.Size(203, 74)
        Me.EnregistrerLesParametre.TabIndex = 1020
        Me.EnregistrerLesParametre.Text = "Enregistrer les paramètres"
        Me.EnregistrerLesParametre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.EnregistrerLesParametre.UseVisualStyleBackColor = True
        '
        'BoutonFermerFormulaire
        '
        Me.BoutonFermerFormulaire.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BoutonFermerFormulaire.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonFermerFormulaire.Image = My.Resources.Resources.Bouton_Fermer_70_x_70
        Me.BoutonFermerFormulaire.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BoutonFermerFormulaire.Location = New System.Drawing.Point(16, 350)
        Me.BoutonFermerFormulaire.Name = "BoutonFermerFormulaire"
        Me.BoutonFermerFormulaire.Size = New System.Drawing.Size(189, 74)
        Me.BoutonFermerFormulaire.TabIndex = 1010
        Me.BoutonFermerFormulaire.Text = "Fermer le formulaire"
        Me.BoutonFermerFormulaire.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BoutonFermerFormulaire.UseVisualStyleBackColor = True
        '
        'AideNomDossierEchangeInfoGPAFC
        '
        Me.AideNomDossierEchangeInfoGPAFC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AideNomDossierEchangeInfoGPAFC.Location = New System.Drawing.Point(211, 350)
        Me.AideNomDossierEchangeInfoGPAFC.Name = "AideNomDossierEchangeInfoGPAFC"
        Me.AideNomDossierEchangeInfoGPAFC.Size = New System.Drawing.Size(347, 22)
        Me.AideNomDossierEchangeInfoGPAFC.TabIndex = 990
        Me.AideNomDossierEchangeInfoGPAFC.Text = "*1: Redémarrage nécessaire!"
        Me.AideNomDossierEchangeInfoGPAFC.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BoiteOngletParam
        '
        Me.BoiteOngletParam.Controls.Add(Me.Page01)
        Me.BoiteOngletParam.Controls.Add(Me.Page02)
        Me.BoiteOngletParam.Controls.Add(Me.Page03)
        Me.BoiteOngletParam.Controls.Add(Me.OngletParamConnex)
        Me.BoiteOngletParam.Location = New System.Drawing.Point(6, 12)
        Me.BoiteOngletParam.Name = "BoiteOngletParam"
        Me.BoiteOngletParam.SelectedIndex = 0
        Me.BoiteOngletParam.Size = New System.Drawing.Size(769, 332)
        Me.BoiteOngletParam.TabIndex = 1027
        '
        'Page01
        '
        Me.Page01.Controls.Add(Me.LabelHeureArret03)
        Me.Page01.Controls.Add(Me.HeureArret03)
        Me.Page01.Controls.Add(Me.LabelHeureArret02)
        Me.Page01.Controls.Add(Me.HeureArret02)
        Me.Page01.Controls.Add(Me.LabelHeureArret01)
        Me.Page01.Controls.Add(Me.HeureArret01)
        Me.Page01.Controls.Add(Me.LabelAdresseIPRedirection)
        Me.Page01.Controls.Add(Me.AdresseIPRedirection)
        Me.Page01.Controls.Add(Me.BoutonCompacter)
        Me.Page01.Controls.Add(Me.LabelLigneCdeCompactage)
        Me.Page01.Controls.Add(Me.LigneCdeCompactage)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageDimanche)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageSamedi)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageVendredi)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageJeudi)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageMercredi)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageMardi)
        Me.Page01.Controls.Add(Me.CaseACocherCompactageLundi)
        Me.Page01.Controls.Add(Me.LabelHeureCompactage)
        Me.Page01.Controls.Add(Me.HeureCompactage)
        Me.Page01.Controls.Add(Me.LabelCaseACocherChgtCTrsArrReglON)
        Me.Page01.Controls.Add(Me.CaseACocherChgtCTrsArrReglON)
        Me.Page01.Controls.Add(Me.LabelEnrLogCom)
        Me.Page01.Controls.Add(Me.CaseACocherEnrLogCom)
        Me.Page01.Controls.Add(Me.LabelPreRensCodeArret)
        Me.Page01.Controls.Add(Me.CaseACocherPreRensCodeArret)
        Me.Page01.Controls.Add(Me.BoutonStopBip)
        Me.Page01.Controls.Add(Me.BoutonDefinirNomDossierEchangeTabletteTRS)
        Me.Page01.Controls.Add(Me.Label2)
        Me.Page01.Controls.Add(Me.NomDossierEchangeTabletteTRS)
        Me.Page01.Controls.Add(Me.LabelCodeArretNormal)
        Me.Page01.Controls.Add(Me.CodeArretNormal)
        Me.Page01.Controls.Add(Me.LabelCodeReglage)
        Me.Page01.Controls.Add(Me.CodeReglage)
        Me.Page01.Controls.Add(Me.LabelCodeArret)
        Me.Page01.Controls.Add(Me.CodeArret)
        Me.Page01.Controls.Add(Me.LabelCodeTravail)
        Me.Page01.Controls.Add(Me.CodeTravail)
        Me.Page01.Controls.Add(Me.BoutonDefinirNomDossierEchangeInfoGPAFC)
        Me.Page01.Controls.Add(Me.LabelNomDossierEchangeInfoGPAFC)
        Me.Page01.Controls.Add(Me.NomDossierEchangeInfoGPAFC)
        Me.Page01.Controls.Add(Me.LabelNoDeSocketUDPPar)
        Me.Page01.Controls.Add(Me.NoDeSocketUDPPar)
        Me.Page01.Controls.Add(Me.BoutonDefinirBDDTRS)
        Me.Page01.Controls.Add(Me.LabelNomBDDTRS)
        Me.Page01.Controls.Add(Me.NomBDDTRS)
        Me.Page01.Location = New System.Drawing.Point(4, 22)
        Me.Page01.Name = "Page01"
        Me.Page01.Padding = New System.Windows.Forms.Padding(3)
        Me.Page01.Size = New System.Drawing.Size(761, 306)
        Me.Page01.TabIndex = 0
        Me.Page01.Text = "Paramètres principaux"
        Me.Page01.UseVisualStyleBackColor = True
        '
        'LabelHeureArret03
        '
        Me.LabelHeureArret03.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelHeureArret03.Location = New System.Drawing.Point(493, 204)
        Me.LabelHeureArret03.Name = "LabelHeureArret03"
        Me.LabelHeureArret03.Size = New System.Drawing.Size(97, 20)
        Me.LabelHeureArret03.TabIndex = 1057
        Me.LabelHeureArret03.Text = "Heure arrêt 02 *1:"
        Me.LabelHeureArret03.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureArret03
        '
        Me.HeureArret03.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HeureArret03.Location = New System.Drawing.Point(597, 204)
        Me.HeureArret03.Name = "HeureArret03"
        Me.HeureArret03.Size = New System.Drawing.Size(72, 20)
        Me.HeureArret03.TabIndex = 1058
        '
        'LabelHeureArret02
        '
        Me.LabelHeureArret02.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelHeureArret02.Location = New System.Drawing.Point(300, 203)
        Me.LabelHeureArret02.Name = "LabelHeureArret02"
        Me.LabelHeureArret02.Size = New System.Drawing.Size(97, 20)
        Me.LabelHeureArret02.TabIndex = 1055
        Me.LabelHeureArret02.Text = "Heure arrêt 02 *1:"
        Me.LabelHeureArret02.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureArret02
        '
        Me.HeureArret02.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HeureArret02.Location = New System.Drawing.Point(404, 203)
        Me.HeureArret02.Name = "HeureArret02"
        Me.HeureArret02.Size = New System.Drawing.Size(72, 20)
        Me.HeureArret02.TabIndex = 1056
        '
        'LabelHeureArret01
        '
        Me.LabelHeureArret01.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelHeureArret01.Location = New System.Drawing.Point(22, 203)
        Me.LabelHeureArret01.Name = "LabelHeureArret01"
        Me.LabelHeureArret01.Size = New System.Drawing.Size(183, 20)
        Me.LabelHeureArret01.TabIndex = 1053
        Me.LabelHeureArret01.Text = "Heure arrêt 01 *1:"
        Me.LabelHeureArret01.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureArret01
        '
        Me.HeureArret01.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HeureArret01.Location = New System.Drawing.Point(212, 203)
        Me.HeureArret01.Name = "HeureArret01"
        Me.HeureArret01.Size = New System.Drawing.Size(72, 20)
        Me.HeureArret01.TabIndex = 1054
        '
        'LabelAdresseIPRedirection
        '
        Me.LabelAdresseIPRedirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelAdresseIPRedirection.Location = New System.Drawing.Point(25, 279)
        Me.LabelAdresseIPRedirection.Name = "LabelAdresseIPRedirection"
        Me.LabelAdresseIPRedirection.Size = New System.Drawing.Size(181, 21)
        Me.LabelAdresseIPRedirection.TabIndex = 1071
        Me.LabelAdresseIPRedirection.Text = "Adresse IP de redirection"
        Me.LabelAdresseIPRedirection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AdresseIPRedirection
        '
        Me.AdresseIPRedirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AdresseIPRedirection.Location = New System.Drawing.Point(212, 280)
        Me.AdresseIPRedirection.Name = "AdresseIPRedirection"
        Me.AdresseIPRedirection.Size = New System.Drawing.Size(457, 20)
        Me.AdresseIPRedirection.TabIndex = 1072
        '
        'BoutonCompacter
        '
        Me.BoutonCompacter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BoutonCompacter.Location = New System.Drawing.Point(674, 253)
        Me.BoutonCompacter.Name = "BoutonCompacter"
        Me.BoutonCompacter.Size = New System.Drawing.Size(73, 29)
        Me.BoutonCompacter.TabIndex = 1070
        Me.BoutonCompacter.TabStop = False
        Me.BoutonCompacter.Text = "Compacter"
        Me.BoutonCompacter.UseVisualStyleBackColor = True
        '
        'LabelLigneCdeCompactage
        '
        Me.LabelLigneCdeCompactage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelLigneCdeCompactage.Location = New System.Drawing.Point(25, 253)
        Me.LabelLigneCdeCompactage.Name = "LabelLigneCdeCompactage"
        Me.LabelLigneCdeCompactage.Size = New System.Drawing.Size(181, 21)
        Me.LabelLigneCdeCompactage.TabIndex = 1068
        Me.LabelLigneCdeCompactage.Text = "Ligne de commande compactage:"
        Me.LabelLigneCdeCompactage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LigneCdeCompactage
        '
        Me.LigneCdeCompactage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LigneCdeCompactage.Location = New System.Drawing.Point(212, 254)
        Me.LigneCdeCompactage.Name = "LigneCdeCompactage"
        Me.LigneCdeCompactage.Size = New System.Drawing.Size(457, 20)
        Me.LigneCdeCompactage.TabIndex = 1069
        '
        'CaseACocherCompactageDimanche
        '
        Me.CaseACocherCompactageDimanche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageDimanche.AutoSize = True
        Me.CaseACocherCompactageDimanche.Location = New System.Drawing.Point(665, 231)
        Me.CaseACocherCompactageDimanche.Name = "CaseACocherCompactageDimanche"
        Me.CaseACocherCompactageDimanche.Size = New System.Drawing.Size(74, 17)
        Me.CaseACocherCompactageDimanche.TabIndex = 1067
        Me.CaseACocherCompactageDimanche.Text = "Dimanche"
        Me.CaseACocherCompactageDimanche.UseVisualStyleBackColor = True
        '
        'CaseACocherCompactageSamedi
        '
        Me.CaseACocherCompactageSamedi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageSamedi.AutoSize = True
        Me.CaseACocherCompactageSamedi.Location = New System.Drawing.Point(598, 230)
        Me.CaseACocherCompactageSamedi.Name = "CaseACocherCompactageSamedi"
        Me.CaseACocherCompactageSamedi.Size = New System.Drawing.Size(61, 17)
        Me.CaseACocherCompactageSamedi.TabIndex = 1066
        Me.CaseACocherCompactageSamedi.Text = "Samedi"
        Me.CaseACocherCompactageSamedi.UseVisualStyleBackColor = True
        '
        'CaseACocherCompactageVendredi
        '
        Me.CaseACocherCompactageVendredi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageVendredi.AutoSize = True
        Me.CaseACocherCompactageVendredi.Location = New System.Drawing.Point(524, 231)
        Me.CaseACocherCompactageVendredi.Name = "CaseACocherCompactageVendredi"
        Me.CaseACocherCompactageVendredi.Size = New System.Drawing.Size(68, 17)
        Me.CaseACocherCompactageVendredi.TabIndex = 1065
        Me.CaseACocherCompactageVendredi.Text = "Vendredi"
        Me.CaseACocherCompactageVendredi.UseVisualStyleBackColor = True
        '
        'CaseACocherCompactageJeudi
        '
        Me.CaseACocherCompactageJeudi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageJeudi.AutoSize = True
        Me.CaseACocherCompactageJeudi.Location = New System.Drawing.Point(467, 231)
        Me.CaseACocherCompactageJeudi.Name = "CaseACocherCompactageJeudi"
        Me.CaseACocherCompactageJeudi.Size = New System.Drawing.Size(51, 17)
        Me.CaseACocherCompactageJeudi.TabIndex = 1064
        Me.CaseACocherCompactageJeudi.Text = "Jeudi"
        Me.CaseACocherCompactageJeudi.UseVisualStyleBackColor = True
        '
        'CaseACocherCompactageMercredi
        '
        Me.CaseACocherCompactageMercredi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageMercredi.AutoSize = True
        Me.CaseACocherCompactageMercredi.Location = New System.Drawing.Point(394, 231)
        Me.CaseACocherCompactageMercredi.Name = "CaseACocherCompactageMercredi"
        Me.CaseACocherCompactageMercredi.Size = New System.Drawing.Size(67, 17)
        Me.CaseACocherCompactageMercredi.TabIndex = 1063
        Me.CaseACocherCompactageMercredi.Text = "Mercredi"
        Me.CaseACocherCompactageMercredi.UseVisualStyleBackColor = True
        '
        'CaseACocherCompactageMardi
        '
        Me.CaseACocherCompactageMardi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageMardi.AutoSize = True
        Me.CaseACocherCompactageMardi.Location = New System.Drawing.Point(336, 231)
        Me.CaseACocherCompactageMardi.Name = "CaseACocherCompactageMardi"
        Me.CaseACocherCompactageMardi.Size = New System.Drawing.Size(52, 17)
        Me.CaseACocherCompactageMardi.TabIndex = 1062
        Me.CaseACocherCompactageMardi.Text = "Mardi"
        Me.CaseACocherCompactageMardi.UseVisualStyleBackColor = True
        '
        'CaseACocherCompactageLundi
        '
        Me.CaseACocherCompactageLundi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CaseACocherCompactageLundi.AutoSize = True
        Me.CaseACocherCompactageLundi.Location = New System.Drawing.Point(278, 231)
        Me.CaseACocherCompactageLundi.Name = "CaseACocherCompactageLundi"
        Me.CaseACocherCompactageLundi.Size = New System.Drawing.Size(52, 17)
        Me.CaseACocherCompactageLundi.TabIndex = 1061
        Me.CaseACocherCompactageLundi.Text = "Lundi"
        Me.CaseACocherCompactageLundi.UseVisualStyleBackColor = True
        '
        'LabelHeureCompactage
        '
        Me.LabelHeureCompactage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelHeureCompactage.Location = New System.Drawing.Point(70, 228)
        Me.LabelHeureCompactage.Name = "LabelHeureCompactage"
        Me.LabelHeureCompactage.Size = New System.Drawing.Size(136, 20)
        Me.LabelHeureCompactage.TabIndex = 1059
        Me.LabelHeureCompactage.Text = "Compactage base à:"
        Me.LabelHeureCompactage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureCompactage
        '
        Me.HeureCompactage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HeureCompactage.Location = New System.Drawing.Point(212, 228)
        Me.HeureCompactage.Name = "HeureCompactage"
        Me.HeureCompactage.Size = New System.Drawing.Size(56, 20)
        Me.HeureCompactage.TabIndex = 1060
        '
        'LabelCaseACocherChgtCTrsArrReglON
        '
        Me.LabelCaseACocherChgtCTrsArrReglON.Location = New System.Drawing.Point(482, 126)
        Me.LabelCaseACocherChgtCTrsArrReglON.Name = "LabelCaseACocherChgtCTrsArrReglON"
        Me.LabelCaseACocherChgtCTrsArrReglON.Size = New System.Drawing.Size(167, 19)
        Me.LabelCaseACocherChgtCTrsArrReglON.TabIndex = 1052
        Me.LabelCaseACocherChgtCTrsArrReglON.Text = "Chgt Code TRS arrête règlage:"
        Me.LabelCaseACocherChgtCTrsArrReglON.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaseACocherChgtCTrsArrReglON
        '
        Me.CaseACocherChgtCTrsArrReglON.AutoSize = True
        Me.CaseACocherChgtCTrsArrReglON.Location = New System.Drawing.Point(655, 127)
        Me.CaseACocherChgtCTrsArrReglON.Name = "CaseACocherChgtCTrsArrReglON"
        Me.CaseACocherChgtCTrsArrReglON.Size = New System.Drawing.Size(15, 14)
        Me.CaseACocherChgtCTrsArrReglON.TabIndex = 1037
        Me.CaseACocherChgtCTrsArrReglON.UseVisualStyleBackColor = True
        '
        'LabelEnrLogCom
        '
        Me.LabelEnrLogCom.Location = New System.Drawing.Point(338, 179)
        Me.LabelEnrLogCom.Name = "LabelEnrLogCom"
        Me.LabelEnrLogCom.Size = New System.Drawing.Size(253, 19)
        Me.LabelEnrLogCom.TabIndex = 1051
        Me.LabelEnrLogCom.Text = "Enregistrer les communications:"
        Me.LabelEnrLogCom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaseACocherEnrLogCom
        '
        Me.CaseACocherEnrLogCom.AutoSize = True
        Me.CaseACocherEnrLogCom.Location = New System.Drawing.Point(597, 180)
        Me.CaseACocherEnrLogCom.Name = "CaseACocherEnrLogCom"
        Me.CaseACocherEnrLogCom.Size = New System.Drawing.Size(15, 14)
        Me.CaseACocherEnrLogCom.TabIndex = 1041
        Me.CaseACocherEnrLogCom.UseVisualStyleBackColor = True
        '
        'LabelPreRensCodeArret
        '
        Me.LabelPreRensCodeArret.Location = New System.Drawing.Point(19, 178)
        Me.LabelPreRensCodeArret.Name = "LabelPreRensCodeArret"
        Me.LabelPreRensCodeArret.Size = New System.Drawing.Size(253, 16)
        Me.LabelPreRensCodeArret.TabIndex = 1050
        Me.LabelPreRensCodeArret.Text = "Gère le pré-renseignement des codes arrêts:"
        Me.LabelPreRensCodeArret.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaseACocherPreRensCodeArret
        '
        Me.CaseACocherPreRensCodeArret.AutoSize = True
        Me.CaseACocherPreRensCodeArret.Location = New System.Drawing.Point(278, 179)
        Me.CaseACocherPreRensCodeArret.Name = "CaseACocherPreRensCodeArret"
        Me.CaseACocherPreRensCodeArret.Size = New System.Drawing.Size(15, 14)
        Me.CaseACocherPreRensCodeArret.TabIndex = 1040
        Me.CaseACocherPreRensCodeArret.UseVisualStyleBackColor = True
        '
        'BoutonStopBip
        '
        Me.BoutonStopBip.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.BoutonStopBip.Location = New System.Drawing.Point(19, 14)
        Me.BoutonStopBip.Name = "BoutonStopBip"
        Me.BoutonStopBip.Size = New System.Drawing.Size(22, 19)
        Me.BoutonStopBip.TabIndex = 1049
        Me.BoutonStopBip.TabStop = False
        Me.BoutonStopBip.Text = "BoutonStopBip"
        Me.BoutonStopBip.UseVisualStyleBackColor = True
        Me.BoutonStopBip.Visible = False
        '
        'BoutonDefinirNomDossierEchangeTabletteTRS
        '
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.Image = CType(resources.GetObject("BoutonDefinirNomDossierEchangeTabletteTRS.Image"), System.Drawing.Image)
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.Location = New System.Drawing.Point(676, 101)
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.Name = "BoutonDefinirNomDossierEchangeTabletteTRS"
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.Size = New System.Drawing.Size(36, 29)
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.TabIndex = 1034
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.TabStop = False
        Me.BoutonDefinirNomDossierEchangeTabletteTRS.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(196, 21)
        Me.Label2.TabIndex = 1032
        Me.Label2.Text = "Dossier d'échange Tablettes TRS *1:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NomDossierEchangeTabletteTRS
        '
        Me.NomDossierEchangeTabletteTRS.Location = New System.Drawing.Point(213, 101)
        Me.NomDossierEchangeTabletteTRS.Name = "NomDossierEchangeTabletteTRS"
        Me.NomDossierEchangeTabletteTRS.Size = New System.Drawing.Size(457, 20)
        Me.NomDossierEchangeTabletteTRS.TabIndex = 1033
        '
        'LabelCodeArretNormal
        '
        Me.LabelCodeArretNormal.Location = New System.Drawing.Point(290, 153)
        Me.LabelCodeArretNormal.Name = "LabelCodeArretNormal"
        Me.LabelCodeArretNormal.Size = New System.Drawing.Size(108, 20)
        Me.LabelCodeArretNormal.TabIndex = 1048
        Me.LabelCodeArretNormal.Text = "Code arrêt normal *1:"
        Me.LabelCodeArretNormal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CodeArretNormal
        '
        Me.CodeArretNormal.Location = New System.Drawing.Point(404, 154)
        Me.CodeArretNormal.Name = "CodeArretNormal"
        Me.CodeArretNormal.Size = New System.Drawing.Size(72, 20)
        Me.CodeArretNormal.TabIndex = 1039
        '
        'LabelCodeReglage
        '
        Me.LabelCodeReglage.Location = New System.Drawing.Point(294, 125)
        Me.LabelCodeReglage.Name = "LabelCodeReglage"
        Me.LabelCodeReglage.Size = New System.Drawing.Size(103, 20)
        Me.LabelCodeReglage.TabIndex = 1047
        Me.LabelCodeReglage.Text = "Code règlage *1:"
        Me.LabelCodeReglage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CodeReglage
        '
        Me.CodeReglage.Location = New System.Drawing.Point(404, 125)
        Me.CodeReglage.Name = "CodeReglage"
        Me.CodeReglage.Size = New System.Drawing.Size(72, 20)
        Me.CodeReglage.TabIndex = 1036
        '
        'LabelCodeArret
        '
        Me.LabelCodeArret.Location = New System.Drawing.Point(19, 153)
        Me.LabelCodeArret.Name = "LabelCodeArret"
        Me.LabelCodeArret.Size = New System.Drawing.Size(186, 20)
        Me.LabelCodeArret.TabIndex = 1046
        Me.LabelCodeArret.Text = "Code arrêt non renseigné *1:"
        Me.LabelCodeArret.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CodeArret
        '
        Me.CodeArret.Location = New System.Drawing.Point(212, 153)
        Me.CodeArret.Name = "CodeArret"
        Me.CodeArret.Size = New System.Drawing.Size(72, 20)
        Me.CodeArret.TabIndex = 1038
        '
        'LabelCodeTravail
        '
        Me.LabelCodeTravail.Location = New System.Drawing.Point(19, 125)
        Me.LabelCodeTravail.Name = "LabelCodeTravail"
        Me.LabelCodeTravail.Size = New System.Drawing.Size(186, 20)
        Me.LabelCodeTravail.TabIndex = 1045
        Me.LabelCodeTravail.Text = "Code travail *1:"
        Me.LabelCodeTravail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CodeTravail
        '
        Me.CodeTravail.Location = New System.Drawing.Point(212, 125)
        Me.CodeTravail.Name = "CodeTravail"
        Me.CodeTravail.Size = New System.Drawing.Size(72, 20)
        Me.CodeTravail.TabIndex = 1035
        '
        'BoutonDefinirNomDossierEchangeInfoGPAFC
        '
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.Image = CType(resources.GetObject("BoutonDefinirNomDossierEchangeInfoGPAFC.Image"), System.Drawing.Image)
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.Location = New System.Drawing.Point(675, 69)
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.Name = "BoutonDefinirNomDossierEchangeInfoGPAFC"
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.Size = New System.Drawing.Size(36, 29)
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.TabIndex = 1031
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.TabStop = False
        Me.BoutonDefinirNomDossierEchangeInfoGPAFC.UseVisualStyleBackColor = False
        '
        'LabelNomDossierEchangeInfoGPAFC
        '
        Me.LabelNomDossierEchangeInfoGPAFC.Location = New System.Drawing.Point(25, 69)
        Me.LabelNomDossierEchangeInfoGPAFC.Name = "LabelNomDossierEchangeInfoGPAFC"
        Me.LabelNomDossierEchangeInfoGPAFC.Size = New System.Drawing.Size(181, 21)
        Me.LabelNomDossierEchangeInfoGPAFC.TabIndex = 1044
        Me.LabelNomDossierEchangeInfoGPAFC.Text = "Dossier d'échange Infos GP VELDANIA *1:"
        Me.LabelNomDossierEchangeInfoGPAFC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NomDossierEchangeInfoGPAFC
        '
        Me.NomDossierEchangeInfoGPAFC.Location = New System.Drawing.Point(212, 69)
        Me.NomDossierEchangeInfoGPAFC.Name = "NomDossierEchangeInfoGPAFC"
        Me.NomDossierEchangeInfoGPAFC.Size = New System.Drawing.Size(457, 20)
        Me.NomDossierEchangeInfoGPAFC.TabIndex = 1030
        '
        'LabelNoDeSocketUDPPar
        '
        Me.LabelNoDeSocketUDPPar.Location = New System.Drawing.Point(25, 43)
        Me.LabelNoDeSocketUDPPar.Name = "LabelNoDeSocketUDPPar"
        Me.LabelNoDeSocketUDPPar.Size = New System.Drawing.Size(181, 20)
        Me.LabelNoDeSocketUDPPar.TabIndex = 1043
        Me.LabelNoDeSocketUDPPar.Text = "N° de socket UDP *1:"
        Me.LabelNoDeSocketUDPPar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NoDeSocketUDPPar
        '
        Me.NoDeSocketUDPPar.Location = New System.Drawing.Point(212, 43)
        Me.NoDeSocketUDPPar.Name = "NoDeSocketUDPPar"
        Me.NoDeSocketUDPPar.Size = New System.Drawing.Size(72, 20)
        Me.NoDeSocketUDPPar.TabIndex = 1029
        '
        'BoutonDefinirBDDTRS
        '
        Me.BoutonDefinirBDDTRS.Image = CType(resources.GetObject("BoutonDefinirBDDTRS.Image"), System.Drawing.Image)
        Me.BoutonDefinirBDDTRS.Location = New System.Drawing.Point(675, 17)
        Me.BoutonDefinirBDDTRS.Name = "BoutonDefinirBDDTRS"
        Me.BoutonDefinirBDDTRS.Size = New System.Drawing.Size(36, 29)
        Me.BoutonDefinirBDDTRS.TabIndex = 1028
        Me.BoutonDefinirBDDTRS.TabStop = False
        Me.BoutonDefinirBDDTRS.UseVisualStyleBackColor = False
        '
        'LabelNomBDDTRS
        '
        Me.LabelNomBDDTRS.Location = New System.Drawing.Point(25, 17)
        Me.LabelNomBDDTRS.Name = "LabelNomBDDTRS"
        Me.LabelNomBDDTRS.Size = New System.Drawing.Size(181, 20)
        Me.LabelNomBDDTRS.TabIndex = 1042
        Me.LabelNomBDDTRS.Text = "Base de donnée TRS *1:"
        Me.LabelNomBDDTRS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NomBDDTRS
        '
        Me.NomBDDTRS.Location = New System.Drawing.Point(212, 17)
        Me.NomBDDTRS.Name = "NomBDDTRS"
        Me.NomBDDTRS.Size = New System.Drawing.Size(457, 20)
        Me.NomBDDTRS.TabIndex = 1027
        '
        'Page02
        '
        Me.Page02.Controls.Add(Me.Label3)
        Me.Page02.Controls.Add(Me.Label4)
        Me.Page02.Controls.Add(Me.TextBox1)
        Me.Page02.Controls.Add(Me.AideNbPceApBloqPassDPROD)
        Me.Page02.Controls.Add(Me.LabelNbPceApBloqPassDPROD)
        Me.Page02.Controls.Add(Me.NbPceApBloqPassDPROD)
        Me.Page02.Controls.Add(Me.LabelBloqFicChgtCTRSPasCorOP)
        Me.Page02.Controls.Add(Me.BloqFicChgtCTRSPasCorOP)
        Me.Page02.Controls.Add(Me.AideParamCodeTRSFinProd)
        Me.Page02.Controls.Add(Me.LabelParamCodeTRSFinProd)
        Me.Page02.Controls.Add(Me.ParamCodeTRSFinProd)
        Me.Page02.Controls.Add(Me.LabelChgtCTrsLieOFRepOfPrec)
        Me.Page02.Controls.Add(Me.ChgtCTrsLieOFRepOfPrec)
        Me.Page02.Controls.Add(Me.LabelGererCodeTRSAvtArret)
        Me.Page02.Controls.Add(Me.CaseACocherGererCodeTRSAvtArret)
        Me.Page02.Controls.Add(Me.AideParamTpsTRSRec01)
        Me.Page02.Controls.Add(Me.LabelParamTpsTRSRec01)
        Me.Page02.Controls.Add(Me.ParamTpsTRSRec01)
        Me.Page02.Location = New System.Drawing.Point(4, 22)
        Me.Page02.Name = "Page02"
        Me.Page02.Padding = New System.Windows.Forms.Padding(3)
        Me.Page02.Size = New System.Drawing.Size(761, 306)
        Me.Page02.TabIndex = 1
        Me.Page02.Text = "Autres paramètres"
        Me.Page02.UseVisualStyleBackColor = True
        '
        'AideNbPceApBloqPassDPROD
        '
        Me.AideNbPceApBloqPassDPROD.Location = New System.Drawing.Point(256, 257)
        Me.AideNbPceApBloqPassDPROD.Name = "AideNbPceApBloqPassDPROD"
        Me.AideNbPceApBloqPassDPROD.Size = New System.Drawing.Size(499, 43)
        Me.AideNbPceApBloqPassDPROD.TabIndex = 70
        Me.AideNbPceApBloqPassDPROD.Text = resources.GetString("AideNbPceApBloqPassDPROD.Text")
        '
        'LabelNbPceApBloqPassDPROD
        '
        Me.LabelNbPceApBloqPassDPROD.Location = New System.Drawing.Point(25, 249)
        Me.LabelNbPceApBloqPassDPROD.Name = "LabelNbPceApBloqPassDPROD"
        Me.LabelNbPceApBloqPassDPROD.Size = New System.Drawing.Size(181, 34)
        Me.LabelNbPceApBloqPassDPROD.TabIndex = 70
        Me.LabelNbPceApBloqPassDPROD.Text = "Nb de pièces après blocage pour passage en DPROD:"
        Me.LabelNbPceApBloqPassDPROD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NbPceApBloqPassDPROD
        '
        Me.NbPceApBloqPassDPROD.Location = New System.Drawing.Point(212, 257)
        Me.NbPceApBloqPassDPROD.Name = "NbPceApBloqPassDPROD"
        Me.NbPceApBloqPassDPROD.Size = New System.Drawing.Size(38, 20)
        Me.NbPceApBloqPassDPROD.TabIndex = 70
        '
        'LabelBloqFicChgtCTRSPasCorOP
        '
        Me.LabelBloqFicChgtCTRSPasCorOP.Location = New System.Drawing.Point(6, 200)
        Me.LabelBloqFicChgtCTRSPasCorOP.Name = "LabelBloqFicChgtCTRSPasCorOP"
        Me.LabelBloqFicChgtCTRSPasCorOP.Size = New System.Drawing.Size(200, 44)
        Me.LabelBloqFicChgtCTRSPasCorOP.TabIndex = 60
        Me.LabelBloqFicChgtCTRSPasCorOP.Text = "Bloquer les fichiers de changement de code TRS qui ne correspondents pas à l'OP/OP" &
    " en cours sur la machine:"
        Me.LabelBloqFicChgtCTRSPasCorOP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BloqFicChgtCTRSPasCorOP
        '
        Me.BloqFicChgtCTRSPasCorOP.AutoSize = True
        Me.BloqFicChgtCTRSPasCorOP.Location = New System.Drawing.Point(212, 216)
        Me.BloqFicChgtCTRSPasCorOP.Name = "BloqFicChgtCTRSPasCorOP"
        Me.BloqFicChgtCTRSPasCorOP.Size = New System.Drawing.Size(15, 14)
        Me.BloqFicChgtCTRSPasCorOP.TabIndex = 60
        Me.BloqFicChgtCTRSPasCorOP.UseVisualStyleBackColor = True
        '
        'AideParamCodeTRSFinProd
        '
        Me.AideParamCodeTRSFinProd.Location = New System.Drawing.Point(441, 177)
        Me.AideParamCodeTRSFinProd.Name = "AideParamCodeTRSFinProd"
        Me.AideParamCodeTRSFinProd.Size = New System.Drawing.Size(314, 53)
        Me.AideParamCodeTRSFinProd.TabIndex = 50
        Me.AideParamCodeTRSFinProd.Text = "Indiquer les codes TRS séparés par |" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " . Ces codes sont ceux q" &
    "ui indiquent que l'OF/OP est terminée, le Code TRS Règlage est automatiquement p" &
    "ris en compte."
        '
        'LabelParamCodeTRSFinProd
        '
        Me.LabelParamCodeTRSFinProd.Location = New System.Drawing.Point(25, 177)
        Me.LabelParamCodeTRSFinProd.Name = "LabelParamCodeTRSFinProd"
        Me.LabelParamCodeTRSFinProd.Size = New System.Drawing.Size(181, 20)
        Me.LabelParamCodeTRSFinProd.TabIndex = 50
        Me.LabelParamCodeTRSFinProd.Text = "Codes TRS Fin de prod*:"
        Me.LabelParamCodeTRSFinProd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ParamCodeTRSFinProd
        '
        Me.ParamCodeTRSFinProd.Location = New System.Drawing.Point(212, 177)
        Me.ParamCodeTRSFinProd.Name = "ParamCodeTRSFinProd"
        Me.ParamCodeTRSFinProd.Size = New System.Drawing.Size(223, 20)
        Me.ParamCodeTRSFinProd.TabIndex = 50
        '
        'LabelChgtCTrsLieOFRepOfPrec
        '
        Me.LabelChgtCTrsLieOFRepOfPrec.Location = New System.Drawing.Point(6, 127)
        Me.LabelChgtCTrsLieOFRepOfPrec.Name = "LabelChgtCTrsLieOFRepOfPrec"
        Me.LabelChgtCTrsLieOFRepOfPrec.Size = New System.Drawing.Size(200, 44)
        Me.LabelChgtCTrsLieOFRepOfPrec.TabIndex = 40
        Me.LabelChgtCTrsLieOFRepOfPrec.Text = "Au changement d'un code TRS lié à un OF, repasser sur l'OF précédent:"
        Me.LabelChgtCTrsLieOFRepOfPrec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ChgtCTrsLieOFRepOfPrec
        '
        Me.ChgtCTrsLieOFRepOfPrec.AutoSize = True
        Me.ChgtCTrsLieOFRepOfPrec.Location = New System.Drawing.Point(212, 143)
        Me.ChgtCTrsLieOFRepOfPrec.Name = "ChgtCTrsLieOFRepOfPrec"
        Me.ChgtCTrsLieOFRepOfPrec.Size = New System.Drawing.Size(15, 14)
        Me.ChgtCTrsLieOFRepOfPrec.TabIndex = 40
        Me.ChgtCTrsLieOFRepOfPrec.UseVisualStyleBackColor = True
        '
        'LabelGererCodeTRSAvtArret
        '
        Me.LabelGererCodeTRSAvtArret.Location = New System.Drawing.Point(6, 107)
        Me.LabelGererCodeTRSAvtArret.Name = "LabelGererCodeTRSAvtArret"
        Me.LabelGererCodeTRSAvtArret.Size = New System.Drawing.Size(200, 20)
        Me.LabelGererCodeTRSAvtArret.TabIndex = 30
        Me.LabelGererCodeTRSAvtArret.Text = "Conserver les codes TRS avant arrêt:"
        Me.LabelGererCodeTRSAvtArret.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaseACocherGererCodeTRSAvtArret
        '
        Me.CaseACocherGererCodeTRSAvtArret.AutoSize = True
        Me.CaseACocherGererCodeTRSAvtArret.Location = New System.Drawing.Point(212, 111)
        Me.CaseACocherGererCodeTRSAvtArret.Name = "CaseACocherGererCodeTRSAvtArret"
        Me.CaseACocherGererCodeTRSAvtArret.Size = New System.Drawing.Size(15, 14)
        Me.CaseACocherGererCodeTRSAvtArret.TabIndex = 30
        Me.CaseACocherGererCodeTRSAvtArret.UseVisualStyleBackColor = True
        '
        'AideParamTpsTRSRec01
        '
        Me.AideParamTpsTRSRec01.Location = New System.Drawing.Point(441, 17)
        Me.AideParamTpsTRSRec01.Name = "AideParamTpsTRSRec01"
        Me.AideParamTpsTRSRec01.Size = New System.Drawing.Size(314, 50)
        Me.AideParamTpsTRSRec01.TabIndex = 10
        Me.AideParamTpsTRSRec01.Text = "Indiquer les codes TRS séparés par |" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " . Ces codes sont ceux qu" &
    "i seront déduits des temps d'ouverture, manque charge par exemple."
        '
        'LabelParamTpsTRSRec01
        '
        Me.LabelParamTpsTRSRec01.Location = New System.Drawing.Point(25, 17)
        Me.LabelParamTpsTRSRec01.Name = "LabelParamTpsTRSRec01"
        Me.LabelParamTpsTRSRec01.Size = New System.Drawing.Size(181, 20)
        Me.LabelParamTpsTRSRec01.TabIndex = 10
        Me.LabelParamTpsTRSRec01.Text = "Paramètres TRS récap 01*:"
        Me.LabelParamTpsTRSRec01.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ParamTpsTRSRec01
        '
        Me.ParamTpsTRSRec01.Location = New System.Drawing.Point(212, 17)
        Me.ParamTpsTRSRec01.Name = "ParamTpsTRSRec01"
        Me.ParamTpsTRSRec01.Size = New System.Drawing.Size(223, 20)
        Me.ParamTpsTRSRec01.TabIndex = 10
        '
        'Page03
        '
        Me.Page03.Controls.Add(Me.LabelMacSuiviONTbCdMac)
        Me.Page03.Controls.Add(Me.MacSuiviONTbCdMac)
        Me.Page03.Controls.Add(Me.Label1)
        Me.Page03.Controls.Add(Me.CaseACPrdreHCourSiArret)
        Me.Page03.Location = New System.Drawing.Point(4, 22)
        Me.Page03.Name = "Page03"
        Me.Page03.Padding = New System.Windows.Forms.Padding(3)
        Me.Page03.Size = New System.Drawing.Size(761, 306)
        Me.Page03.TabIndex = 2
        Me.Page03.Text = "Suite"
        Me.Page03.UseVisualStyleBackColor = True
        '
        'LabelMacSuiviONTbCdMac
        '
        Me.LabelMacSuiviONTbCdMac.Location = New System.Drawing.Point(279, 4)
        Me.LabelMacSuiviONTbCdMac.Name = "LabelMacSuiviONTbCdMac"
        Me.LabelMacSuiviONTbCdMac.Size = New System.Drawing.Size(269, 55)
        Me.LabelMacSuiviONTbCdMac.TabIndex = 30
        Me.LabelMacSuiviONTbCdMac.Text = "Ne prendre que les machines sélectionnées (voir le champ MacSuiviON de la Table_P" &
    "ointageTRSCodeMachine)*1:"
        Me.LabelMacSuiviONTbCdMac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MacSuiviONTbCdMac
        '
        Me.MacSuiviONTbCdMac.AutoSize = True
        Me.MacSuiviONTbCdMac.Location = New System.Drawing.Point(554, 25)
        Me.MacSuiviONTbCdMac.Name = "MacSuiviONTbCdMac"
        Me.MacSuiviONTbCdMac.Size = New System.Drawing.Size(15, 14)
        Me.MacSuiviONTbCdMac.TabIndex = 40
        Me.MacSuiviONTbCdMac.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 55)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "En cas d'arrêt sur une machine prendre l'heure courante et pas l'heure de derniere" &
    " informations reçue d'un boitier*1:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaseACPrdreHCourSiArret
        '
        Me.CaseACPrdreHCourSiArret.AutoSize = True
        Me.CaseACPrdreHCourSiArret.Location = New System.Drawing.Point(212, 25)
        Me.CaseACPrdreHCourSiArret.Name = "CaseACPrdreHCourSiArret"
        Me.CaseACPrdreHCourSiArret.Size = New System.Drawing.Size(15, 14)
        Me.CaseACPrdreHCourSiArret.TabIndex = 20
        Me.CaseACPrdreHCourSiArret.UseVisualStyleBackColor = True
        '
        'OngletParamConnex
        '
        Me.OngletParamConnex.Controls.Add(Me.LabelProviderAccess)
        Me.OngletParamConnex.Controls.Add(Me.ProviderAccess)
        Me.OngletParamConnex.Location = New System.Drawing.Point(4, 22)
        Me.OngletParamConnex.Margin = New System.Windows.Forms.Padding(2)
        Me.OngletParamConnex.Name = "OngletParamConnex"
        Me.OngletParamConnex.Padding = New System.Windows.Forms.Padding(2)
        Me.OngletParamConnex.Size = New System.Drawing.Size(761, 306)
        Me.OngletParamConnex.TabIndex = 3
        Me.OngletParamConnex.Text = "Paramètres connexion"
        Me.OngletParamConnex.UseVisualStyleBackColor = True
        '
        'LabelProviderAccess
        '
        Me.LabelProviderAccess.Location = New System.Drawing.Point(11, 11)
        Me.LabelProviderAccess.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelProviderAccess.Name = "LabelProviderAccess"
        Me.LabelProviderAccess.Size = New System.Drawing.Size(129, 19)
        Me.LabelProviderAccess.TabIndex = 3
        Me.LabelProviderAccess.Text = "Provider Access:"
        Me.LabelProviderAccess.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ProviderAccess
        '
        Me.ProviderAccess.FormattingEnabled = True
        Me.ProviderAccess.Items.AddRange(New Object() {"Microsoft.ACE.OLEDB.12.0", "Microsoft.Jet.OLEDB.4.0"})
        Me.ProviderAccess.Location = New System.Drawing.Point(146, 11)
        Me.ProviderAccess.Margin = New System.Windows.Forms.Padding(2)
        Me.ProviderAccess.Name = "ProviderAccess"
        Me.ProviderAccess.Size = New System.Drawing.Size(300, 43)
        Me.ProviderAccess.TabIndex = 2
        '
        'BtnParamParDef
        '
        Me.BtnParamParDef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnParamParDef.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnParamParDef.Image = My.Resources.Resources.Engrenage
        Me.BtnParamParDef.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnParamParDef.Location = New System.Drawing.Point(254, 375)
        Me.BtnParamParDef.Name = "BtnParamParDef"
        Me.BtnParamParDef.Size = New System.Drawing.Size(260, 49)
        Me.BtnParamParDef.TabIndex = 1015
        Me.BtnParamParDef.Text = "Paramètres par défaut"
        Me.BtnParamParDef.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnParamParDef.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(441, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(314, 50)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Indiquer les codes TRS séparés par |" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " . Ces codes sont ceux qu" &
    "i seront déduits des temps d'ouverture, manque charge par exemple."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(25, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(181, 20)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Paramètres TRS récap 02*:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(212, 67)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(223, 20)
        Me.TextBox1.TabIndex = 20
        '
        'Form_ParametreApplication
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(779, 436)
        Me.Controls.Add(Me.BtnParamParDef)
        Me.Controls.Add(Me.BoiteOngletParam)
        Me.Controls.Add(Me.AideNomDossierEchangeInfoGPAFC)
        Me.Controls.Add(Me.EnregistrerLesParametre)
        Me.Controls.Add(Me.BoutonFermerFormulaire)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_ParametreApplication"
        Me.Text = "PARAMETRES APPLICATION"
        Me.BoiteOngletParam.ResumeLayout(False)
        Me.Page01.ResumeLayout(False)
        Me.Page01.PerformLayout()
        Me.Page02.ResumeLayout(False)
        Me.Page02.PerformLayout()
        Me.Page03.ResumeLayout(False)
        Me.Page03.PerformLayout()
        Me.OngletParamConnex.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EnregistrerLesParametre As Button
    Friend WithEvents BoutonFermerFormulaire As Button
    Friend WithEvents AideNomDossierEchangeInfoGPAFC As Label
    Friend WithEvents BoiteOngletParam As TabControl
    Friend WithEvents Page01 As TabPage
    Friend WithEvents LabelHeureArret03 As Label
    Friend WithEvents HeureArret03 As TextBox
    Friend WithEvents LabelHeureArret02 As Label
    Friend WithEvents HeureArret02 As TextBox
    Friend WithEvents LabelHeureArret01 As Label
    Friend WithEvents HeureArret01 As TextBox
    Friend WithEvents LabelAdresseIPRedirection As Label
    Friend WithEvents AdresseIPRedirection As TextBox
    Friend WithEvents BoutonCompacter As Button
    Friend WithEvents LabelLigneCdeCompactage As Label
    Friend WithEvents LigneCdeCompactage As TextBox
    Friend WithEvents CaseACocherCompactageDimanche As CheckBox
    Friend WithEvents CaseACocherCompactageSamedi As CheckBox
    Friend WithEvents CaseACocherCompactageVendredi As CheckBox
    Friend WithEvents CaseACocherCompactageJeudi As CheckBox
    Friend WithEvents CaseACocherCompactageMercredi As CheckBox
    Friend WithEvents CaseACocherCompactageMardi As CheckBox
    Friend WithEvents CaseACocherCompactageLundi As CheckBox
    Friend WithEvents LabelHeureCompactage As Label
    Friend WithEvents HeureCompactage As TextBox
    Friend WithEvents LabelCaseACocherChgtCTrsArrReglON As Label
    Friend WithEvents CaseACocherChgtCTrsArrReglON As CheckBox
    Friend WithEvents LabelEnrLogCom As Label
    Friend WithEvents CaseACocherEnrLogCom As CheckBox
    Friend WithEvents LabelPreRensCodeArret As Label
    Friend WithEvents CaseACocherPreRensCodeArret As CheckBox
    Friend WithEvents BoutonStopBip As Button
    Friend WithEvents BoutonDefinirNomDossierEchangeTabletteTRS As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents NomDossierEchangeTabletteTRS As TextBox
    Friend WithEvents LabelCodeArretNormal As Label
    Friend WithEvents CodeArretNormal As TextBox
    Friend WithEvents LabelCodeReglage As Label
    Friend WithEvents CodeReglage As TextBox
    Friend WithEvents LabelCodeArret As Label
    Friend WithEvents CodeArret As TextBox
    Friend WithEvents LabelCodeTravail As Label
    Friend WithEvents CodeTravail As TextBox
    Friend WithEvents BoutonDefinirNomDossierEchangeInfoGPAFC As Button
    Friend WithEvents LabelNomDossierEchangeInfoGPAFC As Label
    Friend WithEvents NomDossierEchangeInfoGPAFC As TextBox
    Friend WithEvents LabelNoDeSocketUDPPar As Label
    Friend WithEvents NoDeSocketUDPPar As TextBox
    Friend WithEvents BoutonDefinirBDDTRS As Button
    Friend WithEvents LabelNomBDDTRS As Label
    Friend WithEvents NomBDDTRS As TextBox
    Friend WithEvents Page02 As TabPage
    Friend WithEvents LabelParamTpsTRSRec01 As Label
    Friend WithEvents ParamTpsTRSRec01 As TextBox
    Friend WithEvents AideParamTpsTRSRec01 As Label
    Friend WithEvents CaseACocherGererCodeTRSAvtArret As CheckBox
    Friend WithEvents LabelGererCodeTRSAvtArret As Label
    Friend WithEvents LabelChgtCTrsLieOFRepOfPrec As Label
    Friend WithEvents ChgtCTrsLieOFRepOfPrec As CheckBox
    Friend WithEvents AideParamCodeTRSFinProd As Label
    Friend WithEvents LabelParamCodeTRSFinProd As Label
    Friend WithEvents ParamCodeTRSFinProd As TextBox
    Friend WithEvents LabelBloqFicChgtCTRSPasCorOP As Label
    Friend WithEvents BloqFicChgtCTRSPasCorOP As CheckBox
    Friend WithEvents LabelNbPceApBloqPassDPROD As Label
    Friend WithEvents NbPceApBloqPassDPROD As TextBox
    Friend WithEvents AideNbPceApBloqPassDPROD As Label
    Friend WithEvents Page03 As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents CaseACPrdreHCourSiArret As CheckBox
    Friend WithEvents OngletParamConnex As TabPage
    Friend WithEvents LabelProviderAccess As Label
    Friend WithEvents ProviderAccess As ListBox
    Friend WithEvents BtnParamParDef As Button
    Friend WithEvents LabelMacSuiviONTbCdMac As Label
    Friend WithEvents MacSuiviONTbCdMac As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox1 As TextBox
End Class
