Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Test driver: starts the program as its own start does (My.Application), and answers its dialogs from a script,
''' as a user would. Application.Restart starts the driver again with the same environment.
''' PILOTE_DOSSIER holds script.txt, one rule a line: "text|action" (action after the last |) answers the first open form whose type, title
''' or message contains the text (a text starting with "1:" answers once); "@seconds|action" acts once that many seconds after the start of each process.
''' Actions, separated by ';': Oui, Non, OK, Annuler (dialog result); texte=... (input box); dossier=... (folder dialog);
''' clic=Control (click); champ=Control=value (control text, or True/False for a check box); lire=Control (text, checked
''' state, or a grid's rows, cells joined by ",", rows by ";", to the journal); visible=Form (whether that open form
''' shows, to the journal); Form.Method (call a form's handler; a Validating handler's Cancel goes to the journal);
''' "FormType:" before an action aims it at that open form.
''' registre.txt ("Sub\Name=Value" lines under ParamTRS) is written before the first start, then deleted.
''' commande.txt, written by a test while the program runs, holds actions done at once (on the main form), then deleted.
''' Written: journal.txt (forms met, actions, "pret" once the program listens for UDP), pids.txt, registre-fin.txt
''' (ParamTRS at each exit).
''' </summary>
Module Pilote
    Private Const ClefParamTRS As String = "HKEY_CURRENT_USER\Software\Veldania Info\ParamTRS"
    Private Dossier As String
    Private Regles As New List(Of String())
    Private Vus As New HashSet(Of Form)
    Private Debut As Date = Now
    Private Pret As Boolean

    Sub Main(Args As String())
        Dossier = Environment.GetEnvironmentVariable("PILOTE_DOSSIER")
        File.AppendAllText(Path.Combine(Dossier, "pids.txt"), Process.GetCurrentProcess().Id & vbLf)
        Dim Preregle As String = Path.Combine(Dossier, "registre.txt")
        If File.Exists(Preregle) Then
            For Each Ligne As String In File.ReadAllLines(Preregle)
                Dim Nom As String = Ligne.Split("="c)(0)
                Dim Sous As String = If(Nom.Contains("\"), "\" & Nom.Substring(0, Nom.LastIndexOf("\"c)), "")
                Registry.SetValue(ClefParamTRS & Sous, Nom.Substring(Nom.LastIndexOf("\"c) + 1), Ligne.Substring(Nom.Length + 1))
            Next
            File.Delete(Preregle)
        End If
        For Each Ligne As String In File.ReadAllLines(Path.Combine(Dossier, "script.txt"))
            If Ligne.Contains("|") Then Regles.Add({Ligne.Substring(0, Ligne.LastIndexOf("|"c)), Ligne.Substring(Ligne.LastIndexOf("|"c) + 1)})
        Next
        Dim Minuteur As New Timer With {.Interval = 200}
        AddHandler Minuteur.Tick, AddressOf Repondre
        Minuteur.Start()
        AddHandler Application.ApplicationExit, Sub() File.WriteAllText(Path.Combine(Dossier, "registre-fin.txt"), Lister(Registry.CurrentUser.OpenSubKey("Software\Veldania Info\ParamTRS"), ""))
        Dim Appli As New GESTION_TRS_VELDANIA_2016.My.MyApplication
        Appli.Run(Args)
    End Sub

    Private Function Lister(Clef As RegistryKey, Prefixe As String) As String
        If Clef Is Nothing Then Return ""
        Dim Texte As String = ""
        For Each Nom As String In Clef.GetValueNames()
            Texte &= Prefixe & Nom & "=" & CStr(Clef.GetValue(Nom)) & vbLf
        Next
        For Each Sous As String In Clef.GetSubKeyNames()
            Texte &= Lister(Clef.OpenSubKey(Sous), Prefixe & Sous & "\")
        Next
        Return Texte
    End Function

    Private Sub Journal(Texte As String)
        File.AppendAllText(Path.Combine(Dossier, "journal.txt"), Format(Now, "HH:mm:ss") & "|" & Texte.Replace(vbCr, " ").Replace(vbLf, " ") & vbLf)
    End Sub

    Private Sub Repondre(sender As Object, e As EventArgs)
        If Not Pret AndAlso GESTION_TRS_VELDANIA_2016.Module_GestionTRS.ThreadDeReceptionOuvertON Then
            Pret = True
            Journal("pret")
        End If
        Dim Commande As String = Path.Combine(Dossier, "commande.txt")
        If File.Exists(Commande) Then
            Dim Actions As String = File.ReadAllText(Commande).Trim()
            File.Delete(Commande)
            Journal("commande|" & Actions)
            Agir(Nothing, Actions)
        End If
        For Each Regle As String() In Regles.ToArray()
            If Regle(0).StartsWith("@") AndAlso (Now - Debut).TotalSeconds >= Val(Regle(0).Substring(1)) Then
                Regles.Remove(Regle)
                Journal("@" & Regle(0) & "|" & Regle(1))
                Agir(Nothing, Regle(1))
            End If
        Next
        For Each Fenetre As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not Fenetre.Visible OrElse Vus.Contains(Fenetre) Then Continue For
            Dim Message As Object = Fenetre.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(Fenetre)
            Dim Description As String = Fenetre.GetType().Name & "|" & Fenetre.Text & "|" & If(Message, String.Join(" ", Fenetre.Controls.OfType(Of Label).Select(Function(Etiquette) Etiquette.Text)))
            Dim Regle As String() = Regles.FirstOrDefault(Function(R) Not R(0).StartsWith("@") AndAlso Description.Contains(If(R(0).StartsWith("1:"), R(0).Substring(2), R(0))))
            If Regle IsNot Nothing AndAlso Regle(0).StartsWith("1:") Then Regles.Remove(Regle)
            Vus.Add(Fenetre)
            Journal(Description & "|" & If(Regle Is Nothing, "-", Regle(1)))
            If Regle IsNot Nothing Then Agir(Fenetre, Regle(1))
        Next
    End Sub

    Private Sub Agir(Fenetre As Form, Actions As String)
        For Each Action As String In Actions.Split(";"c)
            AgirUne(Fenetre, Action)
        Next
    End Sub

    Private Sub AgirUne(Fenetre As Form, Action As String)
        Dim Cible As String = Action.Split(":"c)(0)
        If Action.Contains(":") AndAlso Not Cible.Contains("=") AndAlso Not Cible.Contains(".") Then
            Fenetre = Application.OpenForms.Cast(Of Form).First(Function(F) F.GetType().Name = Cible)
            Action = Action.Substring(Cible.Length + 1)
        End If
        Dim Valeur As String = Action.Substring(Action.IndexOf("="c) + 1)
        Select Case Action.Split("="c)(0)
            Case "Oui" : Fenetre.DialogResult = DialogResult.Yes
            Case "Non" : Fenetre.DialogResult = DialogResult.No
            Case "OK" : Fenetre.DialogResult = DialogResult.OK
            Case "Annuler" : Fenetre.DialogResult = DialogResult.Cancel
            Case "texte"
                Fenetre.Controls.OfType(Of TextBox).First().Text = Valeur
                Fenetre.DialogResult = DialogResult.OK
            Case "dossier"
                Dim Dialogue As Object = Fenetre.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Fenetre)
                Dialogue.SelectedPath = Valeur
                Fenetre.DialogResult = DialogResult.OK
            Case "clic"
                Dim Bouton As Button = CType(Fenetre.Controls.Find(Valeur, True)(0), Button)
                Fenetre.BeginInvoke(New MethodInvoker(AddressOf Bouton.PerformClick))
            Case "champ"
                Dim Champ As Control = Fenetre.Controls.Find(Valeur.Split("="c)(0), True)(0)
                If TypeOf Champ Is CheckBox Then
                    CType(Champ, CheckBox).Checked = CBool(Valeur.Substring(Valeur.IndexOf("="c) + 1))
                Else
                    Champ.Text = Valeur.Substring(Valeur.IndexOf("="c) + 1)
                End If
            Case "visible" : Journal("visible|" & Valeur & "|" & Application.OpenForms(Valeur).Visible)
            Case "lire"
                Dim Controle As Control = Fenetre.Controls.Find(Valeur, True)(0)
                If TypeOf Controle Is DataGridView Then
                    Journal("lire|" & Valeur & "|" & String.Join(";", CType(Controle, DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(Ligne) String.Join(",", Ligne.Cells.Cast(Of DataGridViewCell).Select(Function(Cellule) Cellule.Value)))))
                Else
                    Journal("lire|" & Valeur & "|" & If(TypeOf Controle Is CheckBox, CStr(CType(Controle, CheckBox).Checked), Controle.Text))
                End If
            Case Else
                Dim Formulaire As Form = Application.OpenForms.Cast(Of Form).First(Function(F) F.GetType().Name = Action.Split("."c)(0))
                Dim Methode As MethodInfo = Formulaire.GetType().GetMethod(Action.Split("."c)(1), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                ' EventArgs, or CancelEventArgs for a Validating handler, whose answer is written to the journal.
                Dim Arguments As EventArgs = CType(Activator.CreateInstance(Methode.GetParameters()(1).ParameterType), EventArgs)
                ' Posted, so that this timer goes on answering the dialogs the handler opens.
                Formulaire.BeginInvoke(New MethodInvoker(
                    Sub()
                        Methode.Invoke(Formulaire, New Object() {Formulaire, Arguments})
                        If TypeOf Arguments Is System.ComponentModel.CancelEventArgs Then Journal(Action & "|Cancel=" & CType(Arguments, System.ComponentModel.CancelEventArgs).Cancel)
                    End Sub))
        End Select
    End Sub
End Module
