Imports Licence.Licencing
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class StartTests

    ' The start: Initialize, the queued menu and project manager commands, then a typed command,
    ' which the licence check lets through in the demo that a first run starts.
    <Fact>
    Public Sub PluginStartsLoadsItsMenuAndRunsACommandBehindTheLicenceCheck()
        Dim text As String = Run("HCAD_LOGSEVERITY", "Hiba")
        Dim menu As New Autodesk.AutoCAD.Customization.CustomizationSection(Application.GetSystemVariable("MENUNAME").ToString() & ".cuix")
        Assert.Contains(menu.PartialCuiFiles.Cast(Of String)(), Function(f) f.EndsWith("WeltaVexHUN.cuix"))
        Assert.Contains("Naplózási szint (jelenlegi:", text)
        Dim r = LicenceFile.Current(WeltaVex.WeltaVexLicence.getLicence())
        Assert.True(LicenceFile.IsValidLicence(r.State))
    End Sub
End Class
