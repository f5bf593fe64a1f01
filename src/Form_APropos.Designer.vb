<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_APropos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_APropos))
        Me.LabelAPropos01 = New System.Windows.Forms.Label()
        Me.Version = New System.Windows.Forms.TextBox()
        Me.LabelAPropos02 = New System.Windows.Forms.Label()
        Me.LabelNoLicenceGestionTRS = New System.Windows.Forms.Label()
        Me.LabelNoLicence = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBoxSuiviApp = New System.Windows.Forms.TextBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelAPropos01
        '
        Me.LabelAPropos01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelAPropos01.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAPropos01.Location = New System.Drawing.Point(1, 134)
        Me.LabelAPropos01.Name = "LabelAPropos01"
        Me.LabelAPropos01.Size = New System.Drawing.Size(455, 21)
        Me.LabelAPropos01.TabIndex = 10
        Me.LabelAPropos01.Text = "Utilitaire de gestion TRS créé par la société EXEMPLE LOGICIELS"
        Me.LabelAPropos01.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Version
        '
        Me.Version.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Version.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Version.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Version.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Version.Location = New System.Drawing.Point(4, 394)
        Me.Version.Name = "Version"
        Me.Version.ReadOnly = True
        Me.Version.Size = New System.Drawing.Size(456, 16)
        Me.Version.TabIndex = 30
        Me.Version.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelAPropos02
        '
        Me.LabelAPropos02.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelAPropos02.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAPropos02.Location = New System.Drawing.Point(1, 155)
        Me.LabelAPropos02.Name = "LabelAPropos02"
        Me.LabelAPropos02.Size = New System.Drawing.Size(455, 21)
        Me.LabelAPropos02.TabIndex = 20
        Me.LabelAPropos02.Text = "00000 VILLE EXEMPLE"
        Me.LabelAPropos02.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelNoLicenceGestionTRS
        '
        Me.LabelNoLicenceGestionTRS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNoLicenceGestionTRS.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNoLicenceGestionTRS.Location = New System.Drawing.Point(1, 274)
        Me.LabelNoLicenceGestionTRS.Name = "LabelNoLicenceGestionTRS"
        Me.LabelNoLicenceGestionTRS.Size = New System.Drawing.Size(455, 117)
        Me.LabelNoLicenceGestionTRS.TabIndex = 31
        Me.LabelNoLicenceGestionTRS.Text = "XXX"
        Me.LabelNoLicenceGestionTRS.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelNoLicence
        '
        Me.LabelNoLicence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNoLicence.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNoLicence.Location = New System.Drawing.Point(1, 247)
        Me.LabelNoLicence.Name = "LabelNoLicence"
        Me.LabelNoLicence.Size = New System.Drawing.Size(455, 27)
        Me.LabelNoLicence.TabIndex = 32
        Me.LabelNoLicence.Text = "N° DE LICENCE"
        Me.LabelNoLicence.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = Global.GESTION_TRS_VELDANIA_2016.My.Resources.Resources.Sigle_VELDANIA
        Me.PictureBox1.InitialImage = Global.GESTION_TRS_VELDANIA_2016.My.Resources.Resources.Sigle_VELDANIA
        Me.PictureBox1.Location = New System.Drawing.Point(5, 10)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(451, 112)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        'TextBoxSuiviApp
        '
        Me.TextBoxSuiviApp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSuiviApp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxSuiviApp.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBoxSuiviApp.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSuiviApp.Location = New System.Drawing.Point(0, 179)
        Me.TextBoxSuiviApp.Multiline = True
        Me.TextBoxSuiviApp.Name = "TextBoxSuiviApp"
        Me.TextBoxSuiviApp.ReadOnly = True
        Me.TextBoxSuiviApp.Size = New System.Drawing.Size(456, 65)
        Me.TextBoxSuiviApp.TabIndex = 34
        Me.TextBoxSuiviApp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Form_APropos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 412)
        Me.Controls.Add(Me.TextBoxSuiviApp)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabelNoLicence)
        Me.Controls.Add(Me.LabelNoLicenceGestionTRS)
        Me.Controls.Add(Me.LabelAPropos02)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.LabelAPropos01)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_APropos"
        Me.Text = "A propos de Gestion TRS"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelAPropos01 As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.TextBox
    Friend WithEvents LabelAPropos02 As System.Windows.Forms.Label
    Friend WithEvents LabelNoLicenceGestionTRS As System.Windows.Forms.Label
    Friend WithEvents LabelNoLicence As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxSuiviApp As System.Windows.Forms.TextBox
End Class
