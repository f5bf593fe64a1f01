<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_OutilSysteme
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_OutilSysteme))
        Me.BoiteOngletPage2 = New System.Windows.Forms.TabPage()
        Me.BoiteOngletPage1 = New System.Windows.Forms.TabPage()
        Me.BtnAllume = New System.Windows.Forms.Button()
        Me.BtnEteint = New System.Windows.Forms.Button()
        Me.BoutonRecalPointRecap = New System.Windows.Forms.Button()
        Me.BoiteOnglet = New System.Windows.Forms.TabControl()
        Me.BoutonFermer = New System.Windows.Forms.Button()
        Me.BoiteOngletPage1.SuspendLayout()
        Me.BoiteOnglet.SuspendLayout()
        Me.SuspendLayout()
        '
        'BoiteOngletPage2
        '
        Me.BoiteOngletPage2.Location = New System.Drawing.Point(4, 22)
        Me.BoiteOngletPage2.Name = "BoiteOngletPage2"
        Me.BoiteOngletPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.BoiteOngletPage2.Size = New System.Drawing.Size(610, 415)
        Me.BoiteOngletPage2.TabIndex = 1
        Me.BoiteOngletPage2.Text = "Archivage des données"
        Me.BoiteOngletPage2.UseVisualStyleBackColor = True
        '
        'BoiteOngletPage1
        '
        Me.BoiteOngletPage1.Controls.Add(Me.BtnAllume)
        Me.BoiteOngletPage1.Controls.Add(Me.BtnEteint)
        Me.BoiteOngletPage1.Controls.Add(Me.BoutonRecalPointRecap)
        Me.BoiteOngletPage1.Location = New System.Drawing.Point(4, 22)
        Me.BoiteOngletPage1.Name = "BoiteOngletPage1"
        Me.BoiteOngletPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.BoiteOngletPage1.Size = New System.Drawing.Size(610, 415)
        Me.BoiteOngletPage1.TabIndex = 0
        Me.BoiteOngletPage1.Text = "Principale"
        Me.BoiteOngletPage1.UseVisualStyleBackColor = True
        '
        'BtnAllume
        '
        Me.BtnAllume.Location = New System.Drawing.Point(88, 48)
        Me.BtnAllume.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnAllume.Name = "BtnAllume"
        Me.BtnAllume.Size = New System.Drawing.Size(78, 34)
        Me.BtnAllume.TabIndex = 34
        Me.BtnAllume.Text = "Allume"
        Me.BtnAllume.UseVisualStyleBackColor = True
        '
        'BtnEteint
        '
        Me.BtnEteint.Location = New System.Drawing.Point(6, 48)
        Me.BtnEteint.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnEteint.Name = "BtnEteint"
        Me.BtnEteint.Size = New System.Drawing.Size(78, 34)
        Me.BtnEteint.TabIndex = 33
        Me.BtnEteint.Text = "Eteint"
        Me.BtnEteint.UseVisualStyleBackColor = True
        '
        'BoutonRecalPointRecap
        '
        Me.BoutonRecalPointRecap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoutonRecalPointRecap.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonRecalPointRecap.Location = New System.Drawing.Point(6, 6)
        Me.BoutonRecalPointRecap.Name = "BoutonRecalPointRecap"
        Me.BoutonRecalPointRecap.Size = New System.Drawing.Size(596, 37)
        Me.BoutonRecalPointRecap.TabIndex = 0
        Me.BoutonRecalPointRecap.Text = "RECALCULER TOUS LES RECAP TRS"
        Me.BoutonRecalPointRecap.UseVisualStyleBackColor = True
        '
        'BoiteOnglet
        '
        Me.BoiteOnglet.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoiteOnglet.Controls.Add(Me.BoiteOngletPage1)
        Me.BoiteOnglet.Controls.Add(Me.BoiteOngletPage2)
        Me.BoiteOnglet.Location = New System.Drawing.Point(12, 12)
        Me.BoiteOnglet.Name = "BoiteOnglet"
        Me.BoiteOnglet.SelectedIndex = 0
        Me.BoiteOnglet.Size = New System.Drawing.Size(618, 441)
        Me.BoiteOnglet.TabIndex = 1
        '
        'BoutonFermer
        '
        Me.BoutonFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoutonFermer.AutoSize = True
        Me.BoutonFermer.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoutonFermer.Image = My.Resources.Resources.Bouton_Fermer_Petit
        Me.BoutonFermer.Location = New System.Drawing.Point(636, 343)
        Me.BoutonFermer.Name = "BoutonFermer"
        Me.BoutonFermer.Size = New System.Drawing.Size(107, 106)
        Me.BoutonFermer.TabIndex = 0
        Me.BoutonFermer.Text = "FERMER"
        Me.BoutonFermer.UseVisualStyleBackColor = True
        '
        'Form_OutilSysteme
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 465)
        Me.Controls.Add(Me.BoiteOnglet)
        Me.Controls.Add(Me.BoutonFermer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_OutilSysteme"
        Me.Text = "Outils système"
        Me.BoiteOngletPage1.ResumeLayout(False)
        Me.BoiteOnglet.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BoutonFermer As Button
    Friend WithEvents BoiteOngletPage2 As TabPage
    Friend WithEvents BoiteOngletPage1 As TabPage
    Friend WithEvents BoiteOnglet As TabControl
    Friend WithEvents BoutonRecalPointRecap As Button
    Friend WithEvents BtnAllume As Button
    Friend WithEvents BtnEteint As Button
End Class
