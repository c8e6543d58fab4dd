Imports System.Windows.Forms
Imports Licence.Licencing
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

' J1-J4 and J22: the start, PLLIC, HCAD_LOGSEVERITY, HCAD_LOADDB, the properties palette and the context menu.
Public Class Jobs15Tests

    <Fact>
    Public Sub J1StartRestoresTheVariablesOpensTheProjectManagerAndLoadsTheMenuOnce()
        Run()
        Assert.Equal({1S, 1S, 0S}, {"FILEDIA", "CMDECHO", "SSMAUTOOPEN"}.Select(Function(v As String) CShort(Acad.GetSystemVariable(v))).ToArray())
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) f.Visible AndAlso f.Text = "Projekt kezelő")
        Dim text As String = Run("HCAD_LOADMENU")
        Assert.DoesNotContain("CUILOAD", text)
        Dim menu As New Autodesk.AutoCAD.Customization.CustomizationSection(Acad.GetSystemVariable("MENUNAME").ToString() & ".cuix")
        Assert.Single(menu.PartialCuiFiles.Cast(Of String)(), Function(f) f.EndsWith("WeltaVexHUN.cuix"))
    End Sub

    <Fact>
    Public Sub J2LicenceDialogShowsTheStateOfTheRecord()
        Dim state As String = Nothing, description As String = Nothing
        Run(Sub(f)
                Dim lf As Global.Licence.LicenceForm = CType(f, Global.Licence.LicenceForm)
                state = lf.Label_State.Text
                description = lf.StateTextBox.Text
                lf.Close()
            End Sub, "PLLIC")
        Dim r As LicenceFile.Record = LicenceFile.Current(WeltaVex.WeltaVexLicence.getLicence())
        Assert.Equal(LicenceState.Demo, r.State)
        Assert.Equal(Global.Licence.My.Resources.Resource.Demo, state)
        Assert.Equal(LicenceFile.Current.GetDescription(r), description)
    End Sub

    <Fact>
    Public Sub J3LogSeverityKeepsTheChosenLevelAndAnUnknownKeywordChangesNothing()
        Run("HCAD_LOGSEVERITY", "Figyelmeztetés")
        WeltaVex.My.Settings.Reload()
        Assert.Equal(CInt(WeltaVex.Logging.Logger.LogSeverity.Warning), WeltaVex.My.Settings.LogSeverity)
        Dim text As String = Run("HCAD_LOGSEVERITY", "Xyz", "*cancel*")
        Assert.Contains("[Nincs/Hiba/Figyelmeztetés/Üzenet/Mindig]", text)
        Assert.Equal(CInt(WeltaVex.Logging.Logger.LogSeverity.Warning), WeltaVex.My.Settings.LogSeverity)
    End Sub

    <Fact>
    Public Sub J4LoadDbReadsTheCatalogueAgain()
        Run()
        Dim tables As WeltaVex.Database.DatabaseManager.TableCollection = WeltaVex.Database.DatabaseManager.Instance.Tables
        Dim count As Integer = tables.Count
        tables.Remove("pipefamily")
        Run("HCAD_LOADDB")
        Assert.Equal(count, tables.Count)
        Assert.True(tables("pipefamily").RecordCount > 0)
    End Sub
End Class
