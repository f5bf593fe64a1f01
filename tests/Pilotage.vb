Imports System.Diagnostics
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program through Pilote.exe in a folder of its own (own HOME, so its own registry and application data),
''' answers its dialogs from the script given, and waits until it, and any process Application.Restart started, ends.
''' </summary>
Public Class Pilotage
    Public ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "trs-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Installation As String = Path.Combine(Dossier, "inst")

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Dossier, "home"))
        Directory.CreateDirectory(Installation)
    End Sub

    ''' <summary>Script lines of the first install: folder, machine M01, default hours saved, restart.</summary>
    Public Function ScriptInstallation() As String()
        Return {"Installation|OK", "Browse For Folder|dossier=" & Installation, "Merci d'entrer|texte=M01", "Form_ParametreParDefaut|clic=BtnEnrParametre;clic=BtnFermerFormulaire", "MessageBoxForm|OBLIGATOIRE|OK", "L'application doit maintenant redémarrer|OK"}
    End Function

    Private Shared Modele As Pilotage
    ''' <summary>UDP port of the program in the tests (TRS_PORT_UDP, else 8901); a box played by a test listens on PortUDP - 100.</summary>
    Public Shared ReadOnly PortUDP As Integer = If(Environment.GetEnvironmentVariable("TRS_PORT_UDP"), "8901")

    ''' <summary>
    ''' Gives this run an installed program: a copy of the files of a real first install taken to revision 31 (made once
    ''' per test run), and the registry lines that point at them, to pass to Demarrer or Executer with others.
    ''' </summary>
    Public Function Installee() As List(Of String)
        If Modele Is Nothing Then
            Modele = New Pilotage
            Modele.Demarrer(Modele.ScriptInstallation().Concat({"Confirmez-vous|Oui", "délicate|Oui", "Mise à jour application TRS terminée|OK", "Form_MessageInfo|clic=BtnOK"}), {"NoDeSocketUDP=" & PortUDP})
            Assert.True(Modele.AttendreJournal("pret", 120), "installation")
            Modele.Quitter()
        End If
        For Each Dossier As String In Directory.GetDirectories(Modele.Installation, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(Installation & Dossier.Substring(Modele.Installation.Length))
        Next
        For Each Fichier As String In Directory.GetFiles(Modele.Installation, "*", SearchOption.AllDirectories)
            File.Copy(Fichier, Installation & Fichier.Substring(Modele.Installation.Length))
        Next
        ' Paths written with "\", as the install writes them; the program gives its watcher the exchange folder with the system's
        ' separator, which MONO_IOMAP does not reach.
        Return New List(Of String) From {"CheminEnNomBDDTrs=" & Installation & "\Base TRS VELDANIA.Accdb", "DossierEchangeGPSuiviTRS=" & Installation & "\EchGP", "DossierEchangeTabletteTRS=" & Installation & "\EchTab", "NoDeSocketUDP=" & PortUDP}
    End Function

    ''' <summary>Runs the program until every process ends (at most DelaiMax seconds) and returns the journal of dialogs.</summary>
    Public Function Executer(Script As IEnumerable(Of String), Optional Registre As IEnumerable(Of String) = Nothing, Optional DelaiMax As Integer = 120) As String
        Demarrer(Script, Registre)
        Return Attendre(DelaiMax)
    End Function

    ''' <summary>Starts the program and returns at once.</summary>
    Public Sub Demarrer(Script As IEnumerable(Of String), Optional Registre As IEnumerable(Of String) = Nothing)
        File.WriteAllLines(Path.Combine(Dossier, "script.txt"), Script)
        File.Delete(Path.Combine(Dossier, "journal.txt"))
        File.Delete(Path.Combine(Dossier, "pids.txt"))
        If Registre IsNot Nothing Then File.WriteAllLines(Path.Combine(Dossier, "registre.txt"), Registre)
        Dim Depart As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pilote.exe") & """") With {.UseShellExecute = False}
        Depart.EnvironmentVariables("HOME") = Path.Combine(Dossier, "home")
        Depart.EnvironmentVariables("PILOTE_DOSSIER") = Dossier
        Depart.EnvironmentVariables("LANG") = "fr_FR.ISO-8859-1"
        Depart.EnvironmentVariables("MONO_IOMAP") = "all"
        Process.Start(Depart)
        Thread.Sleep(2000)
    End Sub

    ''' <summary>Waits until Fois lines of the journal hold Texte (at most DelaiMax seconds); False if they never do.</summary>
    Public Function AttendreJournal(Texte As String, Optional DelaiMax As Integer = 60, Optional Fois As Integer = 1) As Boolean
        Dim Fin As Date = Now.AddSeconds(DelaiMax)
        Do Until Lire("journal.txt").Split({vbLf}, StringSplitOptions.None).Count(Function(Ligne) Ligne.Contains(Texte)) >= Fois
            If Now > Fin Then Return False
            Thread.Sleep(250)
        Loop
        Return True
    End Function

    ''' <summary>Has the running program do Actions (Pilote's actions, on the main form) and waits until it has.</summary>
    Public Sub Commande(Actions As String)
        File.WriteAllText(Path.Combine(Dossier, "commande.txt"), Actions)
        Dim Fin As Date = Now.AddSeconds(30)
        Do While File.Exists(Path.Combine(Dossier, "commande.txt")) AndAlso Now < Fin
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Quits the running program from its tray menu, then waits as Attendre does.</summary>
    Public Function Quitter(Optional DelaiMax As Integer = 120) As String
        Commande("Formulaire_SuiviTRS.QUITTERToolStripMenuItem_Click")
        Return Attendre(DelaiMax)
    End Function

    ''' <summary>Waits until every process of the program ends (at most DelaiMax seconds, then kills them) and returns the journal.</summary>
    Public Function Attendre(Optional DelaiMax As Integer = 120) As String
        Dim Fin As Date = Now.AddSeconds(DelaiMax)
        Do While Now < Fin AndAlso Pids().Any(AddressOf Vivant)
            Thread.Sleep(500)
        Loop
        For Each Pid As Integer In Pids().Where(AddressOf Vivant)
            Process.GetProcessById(Pid).Kill()
        Next
        Return Lire("journal.txt")
    End Function

    Public Function Lire(Fichier As String) As String
        Dim Chemin As String = Path.Combine(Dossier, Fichier)
        Return If(File.Exists(Chemin), File.ReadAllText(Chemin), "")
    End Function

    Private Function Pids() As IEnumerable(Of Integer)
        Return Lire("pids.txt").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(Ligne) CInt(Ligne))
    End Function

    Private Shared Function Vivant(Pid As Integer) As Boolean
        Try
            Return Not Process.GetProcessById(Pid).HasExited
        Catch
            Return False
        End Try
    End Function
End Class

Public Module Attente
    ''' <summary>Waits until Condition holds (at most Secondes); False if it never does.</summary>
    Public Function Attendre(Condition As Func(Of Boolean), Optional Secondes As Double = 20) As Boolean
        Dim Fin As Date = Now.AddSeconds(Secondes)
        Do Until Condition()
            If Now > Fin Then Return False
            Thread.Sleep(100)
        Loop
        Return True
    End Function
End Module
