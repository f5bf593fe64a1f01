<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ParametreParDefaut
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ParametreParDefaut))
        Me.LabelHeureDebEquipe01 = New System.Windows.Forms.Label()
        Me.HeureDebEquipe01LU = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01LU = New System.Windows.Forms.DateTimePicker()
        Me.LabelHeureFinEquipe01 = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02LU = New System.Windows.Forms.DateTimePicker()
        Me.LabelHeureFinEquipe02 = New System.Windows.Forms.Label()
        Me.HeureDebEquipe02LU = New System.Windows.Forms.DateTimePicker()
        Me.LabelHeureDebEquipe02 = New System.Windows.Forms.Label()
        Me.LabelLU = New System.Windows.Forms.Label()
        Me.LabelMA = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02MA = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe02MA = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01MA = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe01MA = New System.Windows.Forms.DateTimePicker()
        Me.LabelME = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02ME = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe02ME = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01ME = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe01ME = New System.Windows.Forms.DateTimePicker()
        Me.LabelJE = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02JE = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe02JE = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01JE = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe01JE = New System.Windows.Forms.DateTimePicker()
        Me.LabelVE = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02VE = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe02VE = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01VE = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe01VE = New System.Windows.Forms.DateTimePicker()
        Me.LabelSA = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02SA = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe02SA = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01SA = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe01SA = New System.Windows.Forms.DateTimePicker()
        Me.LabelDI = New System.Windows.Forms.Label()
        Me.HeureFinEquipe02DI = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe02DI = New System.Windows.Forms.DateTimePicker()
        Me.HeureFinEquipe01DI = New System.Windows.Forms.DateTimePicker()
        Me.HeureDebEquipe01DI = New System.Windows.Forms.DateTimePicker()
        Me.LabelTitreHorDef = New System.Windows.Forms.Label()
        Me.LabelExpliHorDef = New System.Windows.Forms.Label()
        Me.BtnEnrParametre = New System.Windows.Forms.Button()
        Me.BtnFermerFormulaire = New System.Windows.Forms.Button()
        Me.BtnDefNoL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelHeureDebEquipe01
        '
        Me.LabelHeureDebEquipe01.Location = New System.Drawing.Point(13, 137)
        Me.LabelHeureDebEquipe01.Name = "LabelHeureDebEquipe01"
        Me.LabelHeureDebEquipe01.Size = New System.Drawing.Size(136, 20)
        Me.LabelHeureDebEquipe01.TabIndex = 210
        Me.LabelHeureDebEquipe01.Text = "Heure début équipe 01:"
        Me.LabelHeureDebEquipe01.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureDebEquipe01LU
        '
        Me.HeureDebEquipe01LU.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01LU.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01LU.Location = New System.Drawing.Point(155, 137)
        Me.HeureDebEquipe01LU.Name = "HeureDebEquipe01LU"
        Me.HeureDebEquipe01LU.ShowUpDown = True
        Me.HeureDebEquipe01LU.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01LU.TabIndex = 220
        '
        'HeureFinEquipe01LU
        '
        Me.HeureFinEquipe01LU.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01LU.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01LU.Location = New System.Drawing.Point(155, 166)
        Me.HeureFinEquipe01LU.Name = "HeureFinEquipe01LU"
        Me.HeureFinEquipe01LU.ShowUpDown = True
        Me.HeureFinEquipe01LU.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01LU.TabIndex = 320
        '
        'LabelHeureFinEquipe01
        '
        Me.LabelHeureFinEquipe01.Location = New System.Drawing.Point(13, 166)
        Me.LabelHeureFinEquipe01.Name = "LabelHeureFinEquipe01"
        Me.LabelHeureFinEquipe01.Size = New System.Drawing.Size(136, 20)
        Me.LabelHeureFinEquipe01.TabIndex = 310
        Me.LabelHeureFinEquipe01.Text = "Heure Fin équipe 01:"
        Me.LabelHeureFinEquipe01.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureFinEquipe02LU
        '
        Me.HeureFinEquipe02LU.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02LU.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02LU.Location = New System.Drawing.Point(155, 237)
        Me.HeureFinEquipe02LU.Name = "HeureFinEquipe02LU"
        Me.HeureFinEquipe02LU.ShowUpDown = True
        Me.HeureFinEquipe02LU.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02LU.TabIndex = 520
        '
        'LabelHeureFinEquipe02
        '
        Me.LabelHeureFinEquipe02.Location = New System.Drawing.Point(13, 237)
        Me.LabelHeureFinEquipe02.Name = "LabelHeureFinEquipe02"
        Me.LabelHeureFinEquipe02.Size = New System.Drawing.Size(136, 20)
        Me.LabelHeureFinEquipe02.TabIndex = 510
        Me.LabelHeureFinEquipe02.Text = "Heure Fin équipe 02:"
        Me.LabelHeureFinEquipe02.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeureDebEquipe02LU
        '
        Me.HeureDebEquipe02LU.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02LU.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02LU.Location = New System.Drawing.Point(155, 208)
        Me.HeureDebEquipe02LU.Name = "HeureDebEquipe02LU"
        Me.HeureDebEquipe02LU.ShowUpDown = True
        Me.HeureDebEquipe02LU.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02LU.TabIndex = 420
        '
        'LabelHeureDebEquipe02
        '
        Me.LabelHeureDebEquipe02.Location = New System.Drawing.Point(13, 208)
        Me.LabelHeureDebEquipe02.Name = "LabelHeureDebEquipe02"
        Me.LabelHeureDebEquipe02.Size = New System.Drawing.Size(136, 20)
        Me.LabelHeureDebEquipe02.TabIndex = 410
        Me.LabelHeureDebEquipe02.Text = "Heure début équipe 02:"
        Me.LabelHeureDebEquipe02.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLU
        '
        Me.LabelLU.Location = New System.Drawing.Point(155, 114)
        Me.LabelLU.Name = "LabelLU"
        Me.LabelLU.Size = New System.Drawing.Size(72, 20)
        Me.LabelLU.TabIndex = 110
        Me.LabelLU.Text = "Lundi"
        Me.LabelLU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelMA
        '
        Me.LabelMA.Location = New System.Drawing.Point(233, 114)
        Me.LabelMA.Name = "LabelMA"
        Me.LabelMA.Size = New System.Drawing.Size(72, 20)
        Me.LabelMA.TabIndex = 120
        Me.LabelMA.Text = "Mardi"
        Me.LabelMA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeureFinEquipe02MA
        '
        Me.HeureFinEquipe02MA.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02MA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02MA.Location = New System.Drawing.Point(233, 237)
        Me.HeureFinEquipe02MA.Name = "HeureFinEquipe02MA"
        Me.HeureFinEquipe02MA.ShowUpDown = True
        Me.HeureFinEquipe02MA.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02MA.TabIndex = 530
        '
        'HeureDebEquipe02MA
        '
        Me.HeureDebEquipe02MA.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02MA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02MA.Location = New System.Drawing.Point(233, 208)
        Me.HeureDebEquipe02MA.Name = "HeureDebEquipe02MA"
        Me.HeureDebEquipe02MA.ShowUpDown = True
        Me.HeureDebEquipe02MA.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02MA.TabIndex = 430
        '
        'HeureFinEquipe01MA
        '
        Me.HeureFinEquipe01MA.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01MA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01MA.Location = New System.Drawing.Point(233, 166)
        Me.HeureFinEquipe01MA.Name = "HeureFinEquipe01MA"
        Me.HeureFinEquipe01MA.ShowUpDown = True
        Me.HeureFinEquipe01MA.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01MA.TabIndex = 1066
        '
        'HeureDebEquipe01MA
        '
        Me.HeureDebEquipe01MA.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01MA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01MA.Location = New System.Drawing.Point(233, 137)
        Me.HeureDebEquipe01MA.Name = "HeureDebEquipe01MA"
        Me.HeureDebEquipe01MA.ShowUpDown = True
        Me.HeureDebEquipe01MA.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01MA.TabIndex = 230
        '
        'LabelME
        '
        Me.LabelME.Location = New System.Drawing.Point(311, 114)
        Me.LabelME.Name = "LabelME"
        Me.LabelME.Size = New System.Drawing.Size(72, 20)
        Me.LabelME.TabIndex = 130
        Me.LabelME.Text = "Mercredi"
        Me.LabelME.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeureFinEquipe02ME
        '
        Me.HeureFinEquipe02ME.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02ME.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02ME.Location = New System.Drawing.Point(311, 237)
        Me.HeureFinEquipe02ME.Name = "HeureFinEquipe02ME"
        Me.HeureFinEquipe02ME.ShowUpDown = True
        Me.HeureFinEquipe02ME.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02ME.TabIndex = 540
        '
        'HeureDebEquipe02ME
        '
        Me.HeureDebEquipe02ME.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02ME.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02ME.Location = New System.Drawing.Point(311, 208)
        Me.HeureDebEquipe02ME.Name = "HeureDebEquipe02ME"
        Me.HeureDebEquipe02ME.ShowUpDown = True
        Me.HeureDebEquipe02ME.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02ME.TabIndex = 440
        '
        'HeureFinEquipe01ME
        '
        Me.HeureFinEquipe01ME.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01ME.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01ME.Location = New System.Drawing.Point(311, 166)
        Me.HeureFinEquipe01ME.Name = "HeureFinEquipe01ME"
        Me.HeureFinEquipe01ME.ShowUpDown = True
        Me.HeureFinEquipe01ME.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01ME.TabIndex = 330
        '
        'HeureDebEquipe01ME
        '
        Me.HeureDebEquipe01ME.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01ME.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01ME.Location = New System.Drawing.Point(311, 137)
        Me.HeureDebEquipe01ME.Name = "HeureDebEquipe01ME"
        Me.HeureDebEquipe01ME.ShowUpDown = True
        Me.HeureDebEquipe01ME.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01ME.TabIndex = 240
        '
        'LabelJE
        '
        Me.LabelJE.Location = New System.Drawing.Point(389, 114)
        Me.LabelJE.Name = "LabelJE"
        Me.LabelJE.Size = New System.Drawing.Size(72, 20)
        Me.LabelJE.TabIndex = 140
        Me.LabelJE.Text = "Jeudi."
        Me.LabelJE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeureFinEquipe02JE
        '
        Me.HeureFinEquipe02JE.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02JE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02JE.Location = New System.Drawing.Point(389, 237)
        Me.HeureFinEquipe02JE.Name = "HeureFinEquipe02JE"
        Me.HeureFinEquipe02JE.ShowUpDown = True
        Me.HeureFinEquipe02JE.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02JE.TabIndex = 550
        '
        'HeureDebEquipe02JE
        '
        Me.HeureDebEquipe02JE.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02JE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02JE.Location = New System.Drawing.Point(389, 208)
        Me.HeureDebEquipe02JE.Name = "HeureDebEquipe02JE"
        Me.HeureDebEquipe02JE.ShowUpDown = True
        Me.HeureDebEquipe02JE.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02JE.TabIndex = 450
        '
        'HeureFinEquipe01JE
        '
        Me.HeureFinEquipe01JE.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01JE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01JE.Location = New System.Drawing.Point(389, 166)
        Me.HeureFinEquipe01JE.Name = "HeureFinEquipe01JE"
        Me.HeureFinEquipe01JE.ShowUpDown = True
        Me.HeureFinEquipe01JE.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01JE.TabIndex = 340
        '
        'HeureDebEquipe01JE
        '
        Me.HeureDebEquipe01JE.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01JE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01JE.Location = New System.Drawing.Point(389, 137)
        Me.HeureDebEquipe01JE.Name = "HeureDebEquipe01JE"
        Me.HeureDebEquipe01JE.ShowUpDown = True
        Me.HeureDebEquipe01JE.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01JE.TabIndex = 250
        '
        'LabelVE
        '
        Me.LabelVE.Location = New System.Drawing.Point(467, 114)
        Me.LabelVE.Name = "LabelVE"
        Me.LabelVE.Size = New System.Drawing.Size(72, 20)
        Me.LabelVE.TabIndex = 150
        Me.LabelVE.Text = "Vendredi"
        Me.LabelVE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeureFinEquipe02VE
        '
        Me.HeureFinEquipe02VE.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02VE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02VE.Location = New System.Drawing.Point(467, 237)
        Me.HeureFinEquipe02VE.Name = "HeureFinEquipe02VE"
        Me.HeureFinEquipe02VE.ShowUpDown = True
        Me.HeureFinEquipe02VE.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02VE.TabIndex = 560
        '
        'HeureDebEquipe02VE
        '
        Me.HeureDebEquipe02VE.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02VE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02VE.Location = New System.Drawing.Point(467, 208)
        Me.HeureDebEquipe02VE.Name = "HeureDebEquipe02VE"
        Me.HeureDebEquipe02VE.ShowUpDown = True
        Me.HeureDebEquipe02VE.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02VE.TabIndex = 460
        '
        'HeureFinEquipe01VE
        '
        Me.HeureFinEquipe01VE.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01VE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01VE.Location = New System.Drawing.Point(467, 166)
        Me.HeureFinEquipe01VE.Name = "HeureFinEquipe01VE"
        Me.HeureFinEquipe01VE.ShowUpDown = True
        Me.HeureFinEquipe01VE.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01VE.TabIndex = 350
        '
        'HeureDebEquipe01VE
        '
        Me.HeureDebEquipe01VE.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01VE.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01VE.Location = New System.Drawing.Point(467, 137)
        Me.HeureDebEquipe01VE.Name = "HeureDebEquipe01VE"
        Me.HeureDebEquipe01VE.ShowUpDown = True
        Me.HeureDebEquipe01VE.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01VE.TabIndex = 260
        '
        'LabelSA
        '
        Me.LabelSA.Location = New System.Drawing.Point(545, 114)
        Me.LabelSA.Name = "LabelSA"
        Me.LabelSA.Size = New System.Drawing.Size(72, 20)
        Me.LabelSA.TabIndex = 160
        Me.LabelSA.Text = "Samedi"
        Me.LabelSA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeureFinEquipe02SA
        '
        Me.HeureFinEquipe02SA.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02SA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02SA.Location = New System.Drawing.Point(545, 237)
        Me.HeureFinEquipe02SA.Name = "HeureFinEquipe02SA"
        Me.HeureFinEquipe02SA.ShowUpDown = True
        Me.HeureFinEquipe02SA.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02SA.TabIndex = 570
        '
        'HeureDebEquipe02SA
        '
        Me.HeureDebEquipe02SA.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02SA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02SA.Location = New System.Drawing.Point(545, 208)
        Me.HeureDebEquipe02SA.Name = "HeureDebEquipe02SA"
        Me.HeureDebEquipe02SA.ShowUpDown = True
        Me.HeureDebEquipe02SA.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02SA.TabIndex = 470
        '
        'HeureFinEquipe01SA
        '
        Me.HeureFinEquipe01SA.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01SA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01SA.Location = New System.Drawing.Point(545, 166)
        Me.HeureFinEquipe01SA.Name = "HeureFinEquipe01SA"
        Me.HeureFinEquipe01SA.ShowUpDown = True
        Me.HeureFinEquipe01SA.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01SA.TabIndex = 360
        '
        'HeureDebEquipe01SA
        '
        Me.HeureDebEquipe01SA.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01SA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01SA.Location = New System.Drawing.Point(545, 137)
        Me.HeureDebEquipe01SA.Name = "HeureDebEquipe01SA"
        Me.HeureDebEquipe01SA.ShowUpDown = True
        Me.HeureDebEquipe01SA.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01SA.TabIndex = 270
        '
        'LabelDI
        '
        Me.LabelDI.Location = New System.Drawing.Point(622, 114)
        Me.LabelDI.Name = "LabelDI"
        Me.LabelDI.Size = New System.Drawing.Size(72, 20)
        Me.LabelDI.TabIndex = 170
        Me.LabelDI.Text = "Dimanche"
        Me.LabelDI.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeureFinEquipe02DI
        '
        Me.HeureFinEquipe02DI.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe02DI.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe02DI.Location = New System.Drawing.Point(622, 237)
        Me.HeureFinEquipe02DI.Name = "HeureFinEquipe02DI"
        Me.HeureFinEquipe02DI.ShowUpDown = True
        Me.HeureFinEquipe02DI.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe02DI.TabIndex = 580
        '
        'HeureDebEquipe02DI
        '
        Me.HeureDebEquipe02DI.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe02DI.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe02DI.Location = New System.Drawing.Point(622, 208)
        Me.HeureDebEquipe02DI.Name = "HeureDebEquipe02DI"
        Me.HeureDebEquipe02DI.ShowUpDown = True
        Me.HeureDebEquipe02DI.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe02DI.TabIndex = 480
        '
        'HeureFinEquipe01DI
        '
        Me.HeureFinEquipe01DI.CustomFormat = "HH:mm:ss"
        Me.HeureFinEquipe01DI.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureFinEquipe01DI.Location = New System.Drawing.Point(622, 166)
        Me.HeureFinEquipe01DI.Name = "HeureFinEquipe01DI"
        Me.HeureFinEquipe01DI.ShowUpDown = True
        Me.HeureFinEquipe01DI.Size = New System.Drawing.Size(72, 20)
        Me.HeureFinEquipe01DI.TabIndex = 370
        '
        'HeureDebEquipe01DI
        '
        Me.HeureDebEquipe01DI.CustomFormat = "HH:mm:ss"
        Me.HeureDebEquipe01DI.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.HeureDebEquipe01DI.Location = New System.Drawing.Point(622, 137)
        Me.HeureDebEquipe01DI.Name = "HeureDebEquipe01DI"
        Me.HeureDebEquipe01DI.ShowUpDown = True
        Me.HeureDebEquipe01DI.Size = New System.Drawing.Size(72, 20)
        Me.HeureDebEquipe01DI.TabIndex = 280
        '
        'LabelTitreHorDef
        '
        Me.LabelTitreHorDef.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitreHorDef.Location = New System.Drawing.Point(19, 9)
        Me.LabelTitreHorDef.Name = "LabelTitreHorDef"
        Me.LabelTitreHorDef.Size = New System.Drawing.Size(675, 26)
        Me.LabelTitreHorDef.TabIndex = 10
        Me.LabelTitreHorDef.Text = "Horaires par défaut"
        Me.LabelTitreHorDef.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelExpliHorDef
        '
        Me.LabelExpliHorDef.Location = New System.Drawing.Point(16, 45)
        Me.LabelExpliHorDef.Name = "LabelExpliHorDef"
        Me.LabelExpliHorDef.Size = New System.Drawing.Size(678, 58)
        Me.LabelExpliHorDef.TabIndex = 20
        Me.LabelExpliHorDef.Text = resources.GetString("LabelExpliHorDef.Text")
        Me.LabelExpliHorDef.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BtnEnrParametre
        '
        Me.BtnEnrParametre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEnrParametre.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnEnrParametre.Image = My.Resources.Resources.Disquette
        Me.BtnEnrParametre.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnEnrParametre.Location = New System.Drawing.Point(491, 364)
        Me.BtnEnrParametre.Name = "BtnEnrParametre"
        Me.BtnEnrParametre.Size = New System.Drawing.Size(203, 74)
        Me.BtnEnrParametre.TabIndex = 10110
        Me.BtnEnrParametre.Text = "Enregistrer les paramètres"
        Me.BtnEnrParametre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnEnrParametre.UseVisualStyleBackColor = True
        '
        'BtnFermerFormulaire
        '
        Me.BtnFermerFormulaire.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnFermerFormulaire.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnFermerFormulaire.Image = My.Resources.Resources.Bouton_Fermer_70_x_70
        Me.BtnFermerFormulaire.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnFermerFormulaire.Location = New System.Drawing.Point(12, 364)
        Me.BtnFermerFormulaire.Name = "BtnFermerFormulaire"
        Me.BtnFermerFormulaire.Size = New System.Drawing.Size(189, 74)
        Me.BtnFermerFormulaire.TabIndex = 10010
        Me.BtnFermerFormulaire.Text = "Fermer le formulaire"
        Me.BtnFermerFormulaire.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnFermerFormulaire.UseVisualStyleBackColor = True
        '
        'BtnDefNoL
        '
        Me.BtnDefNoL.Location = New System.Drawing.Point(636, 17)
        Me.BtnDefNoL.Name = "BtnDefNoL"
        Me.BtnDefNoL.Size = New System.Drawing.Size(57, 40)
        Me.BtnDefNoL.TabIndex = 1
        Me.BtnDefNoL.Text = "DEF"
        Me.BtnDefNoL.UseVisualStyleBackColor = True
        Me.BtnDefNoL.Visible = False
        '
        'Form_ParametreParDefaut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(706, 450)
        Me.Controls.Add(Me.BtnDefNoL)
        Me.Controls.Add(Me.BtnEnrParametre)
        Me.Controls.Add(Me.BtnFermerFormulaire)
        Me.Controls.Add(Me.LabelExpliHorDef)
        Me.Controls.Add(Me.LabelTitreHorDef)
        Me.Controls.Add(Me.LabelDI)
        Me.Controls.Add(Me.HeureFinEquipe02DI)
        Me.Controls.Add(Me.HeureDebEquipe02DI)
        Me.Controls.Add(Me.HeureFinEquipe01DI)
        Me.Controls.Add(Me.HeureDebEquipe01DI)
        Me.Controls.Add(Me.LabelSA)
        Me.Controls.Add(Me.HeureFinEquipe02SA)
        Me.Controls.Add(Me.HeureDebEquipe02SA)
        Me.Controls.Add(Me.HeureFinEquipe01SA)
        Me.Controls.Add(Me.HeureDebEquipe01SA)
        Me.Controls.Add(Me.LabelVE)
        Me.Controls.Add(Me.HeureFinEquipe02VE)
        Me.Controls.Add(Me.HeureDebEquipe02VE)
        Me.Controls.Add(Me.HeureFinEquipe01VE)
        Me.Controls.Add(Me.HeureDebEquipe01VE)
        Me.Controls.Add(Me.LabelJE)
        Me.Controls.Add(Me.HeureFinEquipe02JE)
        Me.Controls.Add(Me.HeureDebEquipe02JE)
        Me.Controls.Add(Me.HeureFinEquipe01JE)
        Me.Controls.Add(Me.HeureDebEquipe01JE)
        Me.Controls.Add(Me.LabelME)
        Me.Controls.Add(Me.HeureFinEquipe02ME)
        Me.Controls.Add(Me.HeureDebEquipe02ME)
        Me.Controls.Add(Me.HeureFinEquipe01ME)
        Me.Controls.Add(Me.HeureDebEquipe01ME)
        Me.Controls.Add(Me.LabelMA)
        Me.Controls.Add(Me.HeureFinEquipe02MA)
        Me.Controls.Add(Me.HeureDebEquipe02MA)
        Me.Controls.Add(Me.HeureFinEquipe01MA)
        Me.Controls.Add(Me.HeureDebEquipe01MA)
        Me.Controls.Add(Me.LabelLU)
        Me.Controls.Add(Me.HeureFinEquipe02LU)
        Me.Controls.Add(Me.LabelHeureFinEquipe02)
        Me.Controls.Add(Me.HeureDebEquipe02LU)
        Me.Controls.Add(Me.LabelHeureDebEquipe02)
        Me.Controls.Add(Me.HeureFinEquipe01LU)
        Me.Controls.Add(Me.LabelHeureFinEquipe01)
        Me.Controls.Add(Me.HeureDebEquipe01LU)
        Me.Controls.Add(Me.LabelHeureDebEquipe01)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_ParametreParDefaut"
        Me.Text = "Paramètres par défaut"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelHeureDebEquipe01 As Label
    Friend WithEvents HeureDebEquipe01LU As DateTimePicker
    Friend WithEvents HeureFinEquipe01LU As DateTimePicker
    Friend WithEvents LabelHeureFinEquipe01 As Label
    Friend WithEvents HeureFinEquipe02LU As DateTimePicker
    Friend WithEvents LabelHeureFinEquipe02 As Label
    Friend WithEvents HeureDebEquipe02LU As DateTimePicker
    Friend WithEvents LabelHeureDebEquipe02 As Label
    Friend WithEvents LabelLU As Label
    Friend WithEvents LabelMA As Label
    Friend WithEvents HeureFinEquipe02MA As DateTimePicker
    Friend WithEvents HeureDebEquipe02MA As DateTimePicker
    Friend WithEvents HeureFinEquipe01MA As DateTimePicker
    Friend WithEvents HeureDebEquipe01MA As DateTimePicker
    Friend WithEvents LabelME As Label
    Friend WithEvents HeureFinEquipe02ME As DateTimePicker
    Friend WithEvents HeureDebEquipe02ME As DateTimePicker
    Friend WithEvents HeureFinEquipe01ME As DateTimePicker
    Friend WithEvents HeureDebEquipe01ME As DateTimePicker
    Friend WithEvents LabelJE As Label
    Friend WithEvents HeureFinEquipe02JE As DateTimePicker
    Friend WithEvents HeureDebEquipe02JE As DateTimePicker
    Friend WithEvents HeureFinEquipe01JE As DateTimePicker
    Friend WithEvents HeureDebEquipe01JE As DateTimePicker
    Friend WithEvents LabelVE As Label
    Friend WithEvents HeureFinEquipe02VE As DateTimePicker
    Friend WithEvents HeureDebEquipe02VE As DateTimePicker
    Friend WithEvents HeureFinEquipe01VE As DateTimePicker
    Friend WithEvents HeureDebEquipe01VE As DateTimePicker
    Friend WithEvents LabelSA As Label
    Friend WithEvents HeureFinEquipe02SA As DateTimePicker
    Friend WithEvents HeureDebEquipe02SA As DateTimePicker
    Friend WithEvents HeureFinEquipe01SA As DateTimePicker
    Friend WithEvents HeureDebEquipe01SA As DateTimePicker
    Friend WithEvents LabelDI As Label
    Friend WithEvents HeureFinEquipe02DI As DateTimePicker
    Friend WithEvents HeureDebEquipe02DI As DateTimePicker
    Friend WithEvents HeureFinEquipe01DI As DateTimePicker
    Friend WithEvents HeureDebEquipe01DI As DateTimePicker
    Friend WithEvents LabelTitreHorDef As Label
    Friend WithEvents LabelExpliHorDef As Label
    Friend WithEvents BtnEnrParametre As Button
    Friend WithEvents BtnFermerFormulaire As Button
    Friend WithEvents BtnDefNoL As Button
End Class
