<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formulaire_SuiviTRS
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formulaire_SuiviTRS))
        Me.LabelSuiviMessage = New System.Windows.Forms.Label()
        Me.BoutonQuitterApplication = New System.Windows.Forms.Button()
        Me.Minuterie = New System.Windows.Forms.Timer(Me.components)
        Me.IconeNotification = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MenuContextFormSuiviTRS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ElementMenuAgrandir = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElementMenuParamApplication = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElementMenuOutilSysteme = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElementMenuFicLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElementMenuSuiviCom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElementMenuAPropos = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElementMenuQUITTER = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListeDonneeATraiter = New System.Windows.Forms.DataGridView()
        Me.ColonneDonnee = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateHeure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BoutonReduireApplication = New System.Windows.Forms.Button()
        Me.BtnEteint = New System.Windows.Forms.Button()
        Me.BtnAllume = New System.Windows.Forms.Button()
        Me.BtnTestUnTruc = New System.Windows.Forms.Button()
        Me.LabVersion = New System.Windows.Forms.Label()
        Me.MenuContextFormSuiviTRS.SuspendLayout()
        CType(Me.ListeDonneeATraiter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelSuiviMessage
        '
        Me.LabelSuiviMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelSuiviMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSuiviMessage.Location = New System.Drawing.Point(12, 4)
        Me.LabelSuiviMessage.Name = "LabelSuiviMessage"
        Me.LabelSuiviMessage.Size = New System.Drawing.Size(573, 24)
        Me.LabelSuiviMessage.TabIndex = 10
        Me.LabelSuiviMessage.Text = "SUIVI DES MESSAGES"
        Me.LabelSuiviMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BoutonQuitterApplication
        '
        Me.BoutonQuitterApplication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoutonQuitterApplication.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonQuitterApplication.Location = New System.Drawing.Point(12, 565)
        Me.BoutonQuitterApplication.Name = "BoutonQuitterApplication"
        Me.BoutonQuitterApplication.Size = New System.Drawing.Size(573, 52)
        Me.BoutonQuitterApplication.TabIndex = 30
        Me.BoutonQuitterApplication.Text = "QUITTER L'APPLICATION"
        Me.BoutonQuitterApplication.UseVisualStyleBackColor = True
        '
        'Minuterie
        '
        Me.Minuterie.Interval = 250
        '
        'IconeNotification
        '
        Me.IconeNotification.ContextMenuStrip = Me.MenuContextFormSuiviTRS
        Me.IconeNotification.Icon = CType(resources.GetObject("IconeNotification.Icon"), System.Drawing.Icon)
        Me.IconeNotification.Text = "SUIVI TRS"
        Me.IconeNotification.Visible = True
        '
        'MenuContextFormSuiviTRS
        '
        Me.MenuContextFormSuiviTRS.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuContextFormSuiviTRS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ElementMenuAgrandir, Me.ToolStripSeparator2, Me.ElementMenuParamApplication, Me.ElementMenuOutilSysteme, Me.ToolStripSeparator3, Me.ElementMenuFicLog, Me.ElementMenuSuiviCom, Me.ToolStripSeparator4, Me.ElementMenuAPropos, Me.ToolStripSeparator1, Me.ElementMenuQUITTER})
        Me.MenuContextFormSuiviTRS.Name = "MenuContextFormSuiviTRS"
        Me.MenuContextFormSuiviTRS.Size = New System.Drawing.Size(212, 294)
        '
        'ElementMenuAgrandir
        '
        Me.ElementMenuAgrandir.Name = "ElementMenuAgrandir"
        Me.ElementMenuAgrandir.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuAgrandir.Text = "AGRANDIR"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(208, 6)
        '
        'ElementMenuParamApplication
        '
        Me.ElementMenuParamApplication.Name = "ElementMenuParamApplication"
        Me.ElementMenuParamApplication.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuParamApplication.Text = "Paramètres application"
        '
        'ElementMenuOutilSysteme
        '
        Me.ElementMenuOutilSysteme.Name = "ElementMenuOutilSysteme"
        Me.ElementMenuOutilSysteme.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuOutilSysteme.Text = "Outils sytème"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(208, 6)
        '
        'ElementMenuFicLog
        '
        Me.ElementMenuFicLog.Image = CType(resources.GetObject("ElementMenuFicLog.Image"), System.Drawing.Image)
        Me.ElementMenuFicLog.Name = "ElementMenuFicLog"
        Me.ElementMenuFicLog.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuFicLog.Text = "Voir les fichiers de logs"
        '
        'ElementMenuSuiviCom
        '
        Me.ElementMenuSuiviCom.Image = Global.GESTION_TRS_VELDANIA_2016.My.Resources.Resources.Loupe_et_lignes
        Me.ElementMenuSuiviCom.Name = "ElementMenuSuiviCom"
        Me.ElementMenuSuiviCom.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuSuiviCom.Text = "Suivi communications"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(208, 6)
        '
        'ElementMenuAPropos
        '
        Me.ElementMenuAPropos.Image = Global.GESTION_TRS_VELDANIA_2016.My.Resources.Resources.APropos
        Me.ElementMenuAPropos.Name = "ElementMenuAPropos"
        Me.ElementMenuAPropos.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuAPropos.Text = "A propos"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(208, 6)
        '
        'ElementMenuQUITTER
        '
        Me.ElementMenuQUITTER.Name = "ElementMenuQUITTER"
        Me.ElementMenuQUITTER.Size = New System.Drawing.Size(211, 38)
        Me.ElementMenuQUITTER.Text = "QUITTER"
        '
        'ListeDonneeATraiter
        '
        Me.ListeDonneeATraiter.AllowUserToAddRows = False
        Me.ListeDonneeATraiter.AllowUserToDeleteRows = False
        Me.ListeDonneeATraiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListeDonneeATraiter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ListeDonneeATraiter.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonneDonnee, Me.DateHeure})
        Me.ListeDonneeATraiter.Location = New System.Drawing.Point(12, 31)
        Me.ListeDonneeATraiter.Name = "ListeDonneeATraiter"
        Me.ListeDonneeATraiter.RowHeadersWidth = 82
        Me.ListeDonneeATraiter.Size = New System.Drawing.Size(573, 419)
        Me.ListeDonneeATraiter.TabIndex = 10
        '
        'ColonneDonnee
        '
        Me.ColonneDonnee.HeaderText = "Données"
        Me.ColonneDonnee.MinimumWidth = 10
        Me.ColonneDonnee.Name = "ColonneDonnee"
        Me.ColonneDonnee.ReadOnly = True
        Me.ColonneDonnee.Width = 350
        '
        'DateHeure
        '
        Me.DateHeure.HeaderText = "Date/heure"
        Me.DateHeure.MinimumWidth = 10
        Me.DateHeure.Name = "DateHeure"
        Me.DateHeure.Width = 150
        '
        'BoutonReduireApplication
        '
        Me.BoutonReduireApplication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoutonReduireApplication.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonReduireApplication.Location = New System.Drawing.Point(12, 507)
        Me.BoutonReduireApplication.Name = "BoutonReduireApplication"
        Me.BoutonReduireApplication.Size = New System.Drawing.Size(573, 52)
        Me.BoutonReduireApplication.TabIndex = 20
        Me.BoutonReduireApplication.Text = "REDUIRE"
        Me.BoutonReduireApplication.UseVisualStyleBackColor = True
        '
        'BtnEteint
        '
        Me.BtnEteint.Location = New System.Drawing.Point(406, 468)
        Me.BtnEteint.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnEteint.Name = "BtnEteint"
        Me.BtnEteint.Size = New System.Drawing.Size(78, 34)
        Me.BtnEteint.TabIndex = 31
        Me.BtnEteint.Text = "Eteint"
        Me.BtnEteint.UseVisualStyleBackColor = True
        '
        'BtnAllume
        '
        Me.BtnAllume.Location = New System.Drawing.Point(488, 468)
        Me.BtnAllume.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnAllume.Name = "BtnAllume"
        Me.BtnAllume.Size = New System.Drawing.Size(78, 34)
        Me.BtnAllume.TabIndex = 32
        Me.BtnAllume.Text = "Allume"
        Me.BtnAllume.UseVisualStyleBackColor = True
        '
        'BtnTestUnTruc
        '
        Me.BtnTestUnTruc.Location = New System.Drawing.Point(27, 468)
        Me.BtnTestUnTruc.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnTestUnTruc.Name = "BtnTestUnTruc"
        Me.BtnTestUnTruc.Size = New System.Drawing.Size(78, 34)
        Me.BtnTestUnTruc.TabIndex = 33
        Me.BtnTestUnTruc.Text = "Test Lic"
        Me.BtnTestUnTruc.UseVisualStyleBackColor = True
        Me.BtnTestUnTruc.Visible = False
        '
        'LabVersion
        '
        Me.LabVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabVersion.Location = New System.Drawing.Point(14, 626)
        Me.LabVersion.Name = "LabVersion"
        Me.LabVersion.Size = New System.Drawing.Size(570, 65)
        Me.LabVersion.TabIndex = 34
        Me.LabVersion.Text = "Version"
        Me.LabVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Formulaire_SuiviTRS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 700)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabVersion)
        Me.Controls.Add(Me.BtnTestUnTruc)
        Me.Controls.Add(Me.BtnAllume)
        Me.Controls.Add(Me.BtnEteint)
        Me.Controls.Add(Me.BoutonReduireApplication)
        Me.Controls.Add(Me.ListeDonneeATraiter)
        Me.Controls.Add(Me.BoutonQuitterApplication)
        Me.Controls.Add(Me.LabelSuiviMessage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Formulaire_SuiviTRS"
        Me.Text = "SUIVI TRS"
        Me.MenuContextFormSuiviTRS.ResumeLayout(False)
        CType(Me.ListeDonneeATraiter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelSuiviMessage As Label
    Friend WithEvents BoutonQuitterApplication As Button
    Friend WithEvents Minuterie As Timer
    Friend WithEvents IconeNotification As NotifyIcon
    Friend WithEvents MenuContextFormSuiviTRS As ContextMenuStrip
    Friend WithEvents ElementMenuQUITTER As ToolStripMenuItem
    Friend WithEvents ElementMenuAgrandir As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ElementMenuAPropos As ToolStripMenuItem
    Friend WithEvents ListeDonneeATraiter As DataGridView
    Friend WithEvents ElementMenuParamApplication As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents BoutonReduireApplication As Button
    Friend WithEvents ColonneDonnee As DataGridViewTextBoxColumn
    Friend WithEvents DateHeure As DataGridViewTextBoxColumn
    Friend WithEvents ElementMenuOutilSysteme As ToolStripMenuItem
    Friend WithEvents ElementMenuFicLog As ToolStripMenuItem
    Friend WithEvents ElementMenuSuiviCom As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents BtnEteint As Button
    Friend WithEvents BtnAllume As Button
    Friend WithEvents BtnTestUnTruc As Button
    Friend WithEvents LabVersion As Label
End Class
