Public Class InstallationTests
    <Fact>
    Public Sub PremiereInstallation_EcritLesFichiersPuisRedemarre()
        Dim Essai As New Pilotage
        ' After the restart the base upgrade is refused, which closes the program.
        Dim Journal As String = Essai.Executer(Essai.ScriptInstallation().Concat({"Confirmez-vous|Non", "Problème avec la structure|OK"}))
        For Each Fichier As String In {"System.Mdw", "Base TRS VELDANIA.Accdb", "EchTab\ParamLiaisonGP.Xml", "EchTab\css\stylePrincipal.css", "EchTab\HTMLMAC.txt", "EchTab\HTMLAtVELDANIA.txt", "EchTab\lsCodeMac.Txt", "EchTab\lsCodeTRS.Txt", "EchTab\Images\SAFC.png"}
            Assert.True(File.Exists(Path.Combine(Essai.Installation, Fichier.Replace("\", Path.DirectorySeparatorChar))), Fichier)
        Next
        Assert.True(Directory.Exists(Path.Combine(Essai.Installation, "EchGP")))
        Assert.Contains("<Mac1>M01</Mac1>", File.ReadAllText(Path.Combine(Essai.Installation, "EchTab", "ParamLiaisonGP.Xml")))
        Assert.Contains("Form_ParametreParDefaut", Journal)
        ' The restarted program finds the installed base and asks for its upgrade.
        Assert.Contains("La mise à jour n° 1 va être installée", Journal)
        Assert.Contains("ParamDef\HeuresEquip\HeureDebEquipe01LU=", Essai.Lire("registre-fin.txt"), StringComparison.OrdinalIgnoreCase)
    End Sub
End Class
