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

    ''' <summary>Runs the program until every process ends (at most DelaiMax seconds) and returns the journal of dialogs.</summary>
    Public Function Executer(Script As IEnumerable(Of String), Optional Registre As IEnumerable(Of String) = Nothing, Optional DelaiMax As Integer = 120) As String
        File.WriteAllLines(Path.Combine(Dossier, "script.txt"), Script)
        If Registre IsNot Nothing Then File.WriteAllLines(Path.Combine(Dossier, "registre.txt"), Registre)
        Dim Depart As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pilote.exe") & """") With {.UseShellExecute = False}
        Depart.EnvironmentVariables("HOME") = Path.Combine(Dossier, "home")
        Depart.EnvironmentVariables("PILOTE_DOSSIER") = Dossier
        Depart.EnvironmentVariables("LANG") = "fr_FR.UTF-8"
        Depart.EnvironmentVariables("MONO_IOMAP") = "all"
        Process.Start(Depart)
        Dim Fin As Date = Now.AddSeconds(DelaiMax)
        Thread.Sleep(2000)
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
