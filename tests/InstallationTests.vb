Public Class InstallationTests
    <Fact>
    Public Sub PremiereInstallation_EcritLesFichiersPuisRedemarre()
        Dim Essai As New Pilotage
        ' After the restart the base upgrade is refused, which closes the program.
        ' Monday's first shift typed in the default-hours window is copied to Tuesday-Friday (install mode).
        Dim Script As List(Of String) = Essai.ScriptInstallation().ToList()
        Script(3) = "Form_ParametreParDefaut|champ=HeureDebEquipe01LU=06:30:00;" & Script(3).Split("|"c)(1)
        Dim Journal As String = Essai.Executer(Script.Concat({"Confirmez-vous|Non", "Problème avec la structure|OK"}))
        For Each Fichier As String In {"System.Mdw", "Base TRS VELDANIA.Accdb", "EchTab\ParamLiaisonGP.Xml", "EchTab\css\stylePrincipal.css", "EchTab\HTMLMAC.txt", "EchTab\HTMLAtVELDANIA.txt", "EchTab\lsCodeMac.Txt", "EchTab\lsCodeTRS.Txt", "EchTab\Images\SAFC.png"}
            Assert.True(File.Exists(Path.Combine(Essai.Installation, Fichier.Replace("\", Path.DirectorySeparatorChar))), Fichier)
        Next
        Assert.True(Directory.Exists(Path.Combine(Essai.Installation, "EchGP")))
        ' The code list is written in the system's code page and read back by Load as ISO-8859-1.
        Assert.Contains("ARRET|Arrêt normal|", File.ReadAllText(Path.Combine(Essai.Installation, "EchTab", "lsCodeTRS.Txt"), Text.Encoding.GetEncoding("iso-8859-1")))
        Assert.Contains("<Mac1>M01</Mac1>", File.ReadAllText(Path.Combine(Essai.Installation, "EchTab", "ParamLiaisonGP.Xml")))
        Assert.Contains("Form_ParametreParDefaut", Journal)
        ' The restarted program finds the installed base and asks for its upgrade.
        Assert.Contains("La mise à jour n° 1 va être installée", Journal)
        For Each Jour As String In {"LU", "MA", "ME", "JE", "VE"}
            Assert.Contains("ParamDef\HeuresEquip\HeureDebEquipe01" & Jour & "=06:30:00", Essai.Lire("registre-fin.txt"), StringComparison.OrdinalIgnoreCase)
        Next
        Assert.Contains("ParamDef\HeuresEquip\HeureDebEquipe01SA=00:00:00", Essai.Lire("registre-fin.txt"), StringComparison.OrdinalIgnoreCase)
    End Sub
End Class
