<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_SuiviComFiltre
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_SuiviComFiltre))
        Me.ListeDenierMessage = New System.Windows.Forms.DataGridView()
        Me.BoutonFermerFormulaire = New System.Windows.Forms.Button()
        Me.FiltreMessage = New System.Windows.Forms.TextBox()
        Me.LabelFiltreMessage = New System.Windows.Forms.Label()
        Me.ColonneDonnee = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateHeure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AdresseIP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MinuterieAff = New System.Windows.Forms.Timer(Me.components)
        CType(Me.ListeDenierMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListeDenierMessage
        '
        Me.ListeDenierMessage.AllowUserToAddRows = False
        Me.ListeDenierMessage.AllowUserToDeleteRows = False
        Me.ListeDenierMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListeDenierMessage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ListeDenierMessage.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonneDonnee, Me.DateHeure, Me.AdresseIP})
        Me.ListeDenierMessage.Location = New System.Drawing.Point(12, 35)
        Me.ListeDenierMessage.Name = "ListeDenierMessage"
        Me.ListeDenierMessage.Size = New System.Drawing.Size(851, 593)
        Me.ListeDenierMessage.TabIndex = 30
        '
        'BoutonFermerFormulaire
        '
        Me.BoutonFermerFormulaire.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoutonFermerFormulaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonFermerFormulaire.Location = New System.Drawing.Point(12, 634)
        Me.BoutonFermerFormulaire.Name = "BoutonFermerFormulaire"
        Me.BoutonFermerFormulaire.Size = New System.Drawing.Size(851, 52)
        Me.BoutonFermerFormulaire.TabIndex = 40
        Me.BoutonFermerFormulaire.Text = "FERMER LE FORMULAIRE"
        Me.BoutonFermerFormulaire.UseVisualStyleBackColor = True
        '
        'FiltreMessage
        '
        Me.FiltreMessage.Location = New System.Drawing.Point(196, 9)
        Me.FiltreMessage.Name = "FiltreMessage"
        Me.FiltreMessage.Size = New System.Drawing.Size(190, 20)
        Me.FiltreMessage.TabIndex = 20
        '
        'LabelFiltreMessage
        '
        Me.LabelFiltreMessage.Location = New System.Drawing.Point(12, 7)
        Me.LabelFiltreMessage.Name = "LabelFiltreMessage"
        Me.LabelFiltreMessage.Size = New System.Drawing.Size(178, 21)
        Me.LabelFiltreMessage.TabIndex = 10
        Me.LabelFiltreMessage.Text = "Filtre message:"
        Me.LabelFiltreMessage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ColonneDonnee
        '
        Me.ColonneDonnee.HeaderText = "Données"
        Me.ColonneDonnee.Name = "ColonneDonnee"
        Me.ColonneDonnee.ReadOnly = True
        Me.ColonneDonnee.Width = 500
        '
        'DateHeure
        '
        Me.DateHeure.HeaderText = "Date/heure"
        Me.DateHeure.Name = "DateHeure"
        Me.DateHeure.Width = 130
        '
        'AdresseIP
        '
        Me.AdresseIP.HeaderText = "Adresse IP"
        Me.AdresseIP.Name = "AdresseIP"
        Me.AdresseIP.Width = 150
        '
        'Form_SuiviComFiltre
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(875, 698)
        Me.Controls.Add(Me.LabelFiltreMessage)
        Me.Controls.Add(Me.FiltreMessage)
        Me.Controls.Add(Me.BoutonFermerFormulaire)
        Me.Controls.Add(Me.ListeDenierMessage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_SuiviComFiltre"
        Me.Text = "Suivi communications"
        CType(Me.ListeDenierMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListeDenierMessage As DataGridView
    Friend WithEvents BoutonFermerFormulaire As Button
    Friend WithEvents FiltreMessage As TextBox
    Friend WithEvents LabelFiltreMessage As Label
    Friend WithEvents ColonneDonnee As DataGridViewTextBoxColumn
    Friend WithEvents DateHeure As DataGridViewTextBoxColumn
    Friend WithEvents AdresseIP As DataGridViewTextBoxColumn
    Friend WithEvents MinuterieAff As Timer
End Class
