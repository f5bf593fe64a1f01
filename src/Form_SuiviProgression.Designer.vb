<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_SuiviProgression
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_SuiviProgression))
        Me.BarreDeProgres = New System.Windows.Forms.ProgressBar()
        Me.TextBoxSuiviProgression = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'BarreDeProgres
        '
        Me.BarreDeProgres.Location = New System.Drawing.Point(9, 111)
        Me.BarreDeProgres.Name = "BarreDeProgres"
        Me.BarreDeProgres.Size = New System.Drawing.Size(263, 35)
        Me.BarreDeProgres.TabIndex = 20
        '
        'TextBoxSuiviProgression
        '
        Me.TextBoxSuiviProgression.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSuiviProgression.Location = New System.Drawing.Point(9, 12)
        Me.TextBoxSuiviProgression.Multiline = True
        Me.TextBoxSuiviProgression.Name = "TextBoxSuiviProgression"
        Me.TextBoxSuiviProgression.Size = New System.Drawing.Size(263, 93)
        Me.TextBoxSuiviProgression.TabIndex = 10
        Me.TextBoxSuiviProgression.Text = "SUIVI PROGRESSION"
        Me.TextBoxSuiviProgression.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Form_SuiviProgression
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(279, 149)
        Me.Controls.Add(Me.TextBoxSuiviProgression)
        Me.Controls.Add(Me.BarreDeProgres)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_SuiviProgression"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Suivi progression"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BarreDeProgres As ProgressBar
    Friend WithEvents TextBoxSuiviProgression As TextBox
End Class
