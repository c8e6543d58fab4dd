Imports Licence.Licencing
Imports Autodesk.AutoCAD.Host

' In a process of its own: the plug-in checks its licence once a session, so the veto is seen only
' in a session whose first command meets the ended licence.
Public Class VetoTests

    <Fact>
    Public Sub CommandIsVetoedWhenTheDemoHasEnded()
        Dim plugin = WeltaVex.WeltaVexLicence.getLicence()
        Dim lic = LicenceFactory.Create().Application("WeltaVexVeto" & Guid.NewGuid().ToString("N")).Version("1.1.0").Level(IdentificationLevel.User).DemoDays(45).Runs(-1).CanChangeServerAddress(False).RegisterServerAddress("http://licence.example/Licence2/Service/Licence.asmx").PublicKey(plugin.PublicKey).Password("veto").Build()
        ' The library's own ended demo, stored through CheckLicence.
        Assert.False(LicenceFile.Current.CheckLicence(New LicenceFile.Record(lic, False)))
        Program.Start(GetType(WeltaVex.WeltaVexApplication).Assembly.Location)
        WeltaVex.Document.DocumentManager.Instance.licencer = lic
        Dim text As String = Run("HCAD_LOGSEVERITY", "Hiba")
        Assert.Contains("A licenc érvénytelen", text)
        Assert.DoesNotContain("Naplózási szint", text)
    End Sub
End Class
