<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Formulaire_SaisieUU
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formulaire_SaisieUU))
        Me.LabelEntreeValeur = New System.Windows.Forms.Label()
        Me.TextBoxValeur = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'LabelEntreeValeur
        '
        Me.LabelEntreeValeur.Location = New System.Drawing.Point(13, 15)
        Me.LabelEntreeValeur.Name = "LabelEntreeValeur"
        Me.LabelEntreeValeur.Size = New System.Drawing.Size(168, 17)
        Me.LabelEntreeValeur.TabIndex = 3
        Me.LabelEntreeValeur.Text = "Entrez la valeur:"
        Me.LabelEntreeValeur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxValeur
        '
        Me.TextBoxValeur.Location = New System.Drawing.Point(187, 12)
        Me.TextBoxValeur.Name = "TextBoxValeur"
        Me.TextBoxValeur.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxValeur.Size = New System.Drawing.Size(141, 20)
        Me.TextBoxValeur.TabIndex = 2
        '
        'Formulaire_SaisieUU
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 63)
        Me.Controls.Add(Me.LabelEntreeValeur)
        Me.Controls.Add(Me.TextBoxValeur)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Formulaire_SaisieUU"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Saisie"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelEntreeValeur As Label
    Friend WithEvents TextBoxValeur As TextBox
End Class
