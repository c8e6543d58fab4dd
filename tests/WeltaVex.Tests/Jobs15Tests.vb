Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports Licence.Licencing
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

' J1-J4 and J22: the start, PLLIC, HCAD_LOGSEVERITY, HCAD_LOADDB, the properties palette and the context menu.
Public Class Jobs15Tests

    ''' <summary>
    ''' J1: after the start the system variables are restored, the project manager palette is open,
    ''' and a second load of the menu does not add it again.
    ''' </summary>
    <Fact>
    Public Sub J1StartRestoresTheVariablesOpensTheProjectManagerAndLoadsTheMenuOnce()
        ' Run with no lines only makes sure the host is started, so the start's own work has been
        ' done.
        Run()
        ' After the start, FILEDIA and CMDECHO must read 1 and SSMAUTOOPEN 0.
        Assert.Equal({1S, 1S, 0S}, {"FILEDIA", "CMDECHO", "SSMAUTOOPEN"}.Select(Function(v As String) CShort(Acad.GetSystemVariable(v))).ToArray())
        ' The project manager palette, titled "Projekt kezelő", is visible without any command
        ' being typed.
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) f.Visible AndAlso f.Text = "Projekt kezelő")
        Dim text As String = Run("HCAD_LOADMENU")
        ' The menu is already loaded, so HCAD_LOADMENU must not issue CUILOAD again.
        Assert.DoesNotContain("CUILOAD", text)
        Dim menu As New Autodesk.AutoCAD.Customization.CustomizationSection(Acad.GetSystemVariable("MENUNAME").ToString() & ".cuix")
        ' The main customization file must list exactly one partial file ending in
        ' WeltaVexHUN.cuix; a second load that added it again would fail here.
        Assert.Single(menu.PartialCuiFiles.Cast(Of String)(), Function(f) f.EndsWith("WeltaVexHUN.cuix"))
    End Sub

    <Fact>
    Public Sub J2LicenceDialogShowsTheStateOfTheRecord()
        Dim state As String = Nothing, description As String = Nothing
        ' PLLIC opens the LicenceForm modally. The answer action reads its two texts and closes
        ' it, which lets the command finish.
        Run(Sub(f)
                Dim lf As Global.Licence.LicenceForm = CType(f, Global.Licence.LicenceForm)
                state = lf.Label_State.Text
                description = lf.StateTextBox.Text
                lf.Close()
            End Sub, "PLLIC")
        ' The plug-in's own licence record is read after the dialog, to compare its state and
        ' description with what the dialog showed.
        Dim r As LicenceFile.Record = LicenceFile.Current(WeltaVex.WeltaVexLicence.getLicence())
        Assert.Equal(LicenceState.Demo, r.State)
        Assert.Equal(Global.Licence.My.Resources.Resource.Demo, state)
        Assert.Equal(LicenceFile.Current.GetDescription(r), description)
    End Sub

    <Fact>
    Public Sub J3LogSeverityKeepsTheChosenLevelAndAnUnknownKeywordChangesNothing()
        ' The keyword Figyelmeztetés chooses the Warning level.
        Run("HCAD_LOGSEVERITY", "Figyelmeztetés")
        ' Reload reads the settings back from storage, so the check sees what the command saved
        ' rather than a cached value.
        WeltaVex.My.Settings.Reload()
        Assert.Equal(CInt(WeltaVex.Logging.Logger.LogSeverity.Warning), WeltaVex.My.Settings.LogSeverity)
        ' An unknown keyword makes the prompt ask again with its keyword list; "*cancel*" then
        ' ends the command.
        Dim text As String = Run("HCAD_LOGSEVERITY", "Xyz", "*cancel*")
        Assert.Contains("[Nincs/Hiba/Figyelmeztetés/Üzenet/Mindig]", text)
        ' The cancelled prompt left the level at Warning.
        Assert.Equal(CInt(WeltaVex.Logging.Logger.LogSeverity.Warning), WeltaVex.My.Settings.LogSeverity)
    End Sub

    <Fact>
    Public Sub J4LoadDbReadsTheCatalogueAgain()
        ' Run with no lines makes sure the host has started and the catalogue is loaded before a
        ' table is removed.
        Run()
        Dim tables As WeltaVex.Database.DatabaseManager.TableCollection = WeltaVex.Database.DatabaseManager.Instance.Tables
        tables.Remove("pipefamily")
        Run("HCAD_LOADDB")
        ' The collection fetched before the reload is the one read from here, so HCAD_LOADDB
        ' refilled that same collection with the removed table.
        Assert.True(tables("pipefamily").RecordCount > 0)
    End Sub

    ' J22: right-clicking plug-in objects. A roof comes from the plug-in's own roof drawing (a fictive one, placed
    ' by its stamp), which no command reaches; a plain line stands for an object that can't be edited.
    <Fact>
    Public Sub J22PropertiesPaletteWritesAChangeBackAndTheEditItemOpensTheRoofEditor()
        ' Each answered dialog is recorded: a message box by the text in its private msgbox_text
        ' field, any other form by its type name.
        Dim forms As New List(Of String)
        Dim answer As Action(Of Form) = Sub(f)
                                            Dim msg As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                            forms.Add(If(msg Is Nothing, f.GetType().Name, CStr(msg.GetValue(f))))
                                            ' A RoofForm whose Fictive box is enabled is made
                                            ' fictive with area 120; the palette's Area check
                                            ' below expects that 120.
                                            If TypeOf f Is WeltaVex.RoofForm AndAlso CType(f, WeltaVex.RoofForm).FictiveCheckBox.Enabled Then
                                                CType(f, WeltaVex.RoofForm).Fictive = True
                                                CType(f, WeltaVex.RoofForm).AreaTextBox.Text = "120"
                                            End If
                                            ' Every dialog is answered with OK, the message box
                                            ' too.
                                            f.DialogResult = DialogResult.OK
                                        End Sub
        Run()
        Dim line, roof As String
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Acad.DocumentManager.MdiActiveDocument.Database
        ' A plain line is appended to the current space; its handle, as text, is what RIGHTCLICK
        ' takes to select it.
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim l As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0), New Autodesk.AutoCAD.Geometry.Point3d(100, 0, 0))
            CType(tr.GetObject(db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord).AppendEntity(l)
            tr.AddNewlyCreatedDBObject(l, True)
            line = l.Handle.ToString()
            tr.Commit()
        End Using
        ' Choosing the properties item of the line's context menu opens the properties palette.
        Run(answer, "RIGHTCLICK", line, "PlanPipe tulajdonságok")
        ' Exactly one visible form must hold the palette's WrapperUserControl.
        Dim palette As WeltaVex.WrapperUserControl = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).SelectMany(Function(f) f.Controls.OfType(Of WeltaVex.WrapperUserControl)()).Single()
        ' DrawRoof is queued on the palette's thread, so it runs while the host waits at its
        ' command line; the next Run feeds it the point 2000,2000 and then LIST.
        palette.BeginInvoke(Sub() WeltaVex.Drawing.DrawingManager.Instance.DrawRoof())
        ' The negative lookahead accepts only a _PL_ROOF block reference that has no later
        ' _PL_ROOF in the LIST output, so the handle taken is the newest roof's.
        roof = Regex.Match(Run(answer, "", "2000,2000", "LIST"), "BlockReference  handle (\w+)  layer _PL_ROOF(?![\s\S]*_PL_ROOF)").Groups(1).Value
        Run(answer, "RIGHTCLICK", roof, "PlanPipe tulajdonságok")
        Assert.Equal("1 objektum kiválasztva", palette.SelectedTextBox.Text)
        Dim shown As Object = palette.PropertyGrid.SelectedObjects.Single()
        ' The grid shows the roof object with the area the RoofForm answer typed.
        Assert.Equal(120.0, System.ComponentModel.TypeDescriptor.GetProperties(shown)("Area").GetValue(shown))
        ' The property is set through its descriptor, as the PropertyGrid itself would set it.
        System.ComponentModel.TypeDescriptor.GetProperties(shown)("Comment1").SetValue(shown, "Déli oldal")
        ' LIST must show, under the roof's handle and after any number of lines indented four
        ' spaces, the Comment1 Xrecord holding the new text with group code 1.
        Assert.Matches("handle " & roof & "  layer _PL_ROOF[^\n]*\n(    .*\n)*    Xrecord _PROP.Comment1: \(1 Déli oldal\)", Run("LIST"))
        ' Cleared so that only the two edit attempts below are recorded.
        forms.Clear()
        ' Editing the roof opens the RoofForm; editing the line brings a message box with the "not
        ' editable" exception text.
        Run(answer, "RIGHTCLICK", roof, "PlanPipe szerkesztés", "RIGHTCLICK", line, "PlanPipe szerkesztés")
        Assert.Equal({"RoofForm", "Exception: Az elem nem szerkeszthető!"}, forms.ToArray())
        ' The user closes the palette and leaves nothing selected (Esc) for the commands after.
        palette.FindForm().Close()
        ' Nothing stays selected for the commands of later tests.
        Acad.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(Nothing)
    End Sub
End Class
