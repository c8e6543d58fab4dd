Imports System.Windows.Forms
Imports WeltaVex
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class Jobs22Tests

    Private Shared Sub Ok(f As Form)
        If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick()
        If f.Visible Then f.DialogResult = DialogResult.OK
    End Sub

    Private Shared Project As ProjectMan.Project

    ''' <summary>"Új..." in the project manager palette, the wizard filled in: floors Földszint 0 and Emelet 3000.</summary>
    Private Shared Function NewProject() As ProjectMan.Project
        Run()
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) all(x)).Concat({c})
        Dim pm As ProjectManUserControl = Application.OpenForms.Cast(Of Form)().SelectMany(all).OfType(Of ProjectManUserControl)().First()
        pm.BeginInvoke(Sub()
                           pm.ComboBox.DroppedDown = True
                           pm.ComboBox.DroppedDown = False
                           pm.ComboBox.SelectedIndex = pm.ComboBox.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = "Új...")
                       End Sub)
        Run(Sub(f)
                Dim wf As WizardForm = CType(f, WizardForm)
                Dim cdp As ClientDataPage = CType(wf.Pages(0), ClientDataPage)
                cdp.ProjectName = "Demo" : cdp.ProjectPath = IO.Path.Combine(IO.Path.GetTempPath(), "jobs22-" & Guid.NewGuid().ToString("N"))
                cdp.ClientName = "Kiss Béla" : cdp.Country = 1 : cdp.City = "Budapest" : cdp.Zip = "1111" : cdp.Address = "Fő utca 1"
                Dim sdp As SiteDataPage = CType(wf.Pages(1), SiteDataPage)
                sdp.PropertyID = "123/4" : sdp.Country = 1 : sdp.City = "Budapest" : sdp.Zip = "1111" : sdp.Address = "Fő utca 1"
                CType(wf.Pages(3), FloorsPage).AddFloor("Földszint", 0, Nothing)
                CType(wf.Pages(3), FloorsPage).AddFloor("Emelet", 3000, Nothing)
                For i As Integer = 1 To 5
                    wf.NextButton.PerformClick()
                Next
            End Sub, "")
        Return pm.ActiveProject
    End Function

    ''' <summary>The model space's entities of the active drawing, read through the host API.</summary>
    Private Shared Function Entities() As List(Of Entity)
        Run()
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Acad.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim space As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead)
            Return space.Cast(Of ObjectId)().Where(Function(id) Not id.IsErased).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ' J35: a pipe run with an elbow; the connections' vectors and indexes, circles at a connection and its partner;
    ' HCAD_TESTBLOCK groups the two pipes into a block that keeps their data.
    <Fact>
    Public Sub J35ConnectionsOfAnElbowAreDrawnAndCheckedWithTheirPartner()
        Dim before As List(Of Entity) = Entities()
        Run(AddressOf Ok, "HCAD_PIPE", "1", "100000,0", "103000,0", "103000,2000", "")
        Dim elbow As Entity = Entities().First(Function(e) TypeOf e Is BlockReference AndAlso Not before.Any(Function(b) b.Handle = e.Handle))
        before = Entities()
        Run("HCAD_DRAWCONNECTION", elbow.Handle.ToString(), "HCAD_CHECKCONNECTION", elbow.Handle.ToString(), "0")
        Dim added As List(Of Entity) = Entities().Where(Function(e) Not before.Any(Function(b) b.Handle = e.Handle)).ToList()
        Assert.Equal({"0", "1"}, added.OfType(Of DBText)().Select(Function(t) t.TextString).ToArray())
        Assert.Equal(2, added.OfType(Of Line)().Count())
        Dim circles As Circle() = added.OfType(Of Circle)().ToArray()
        Assert.Equal(2, circles.Length)
        Assert.Equal(20.0, circles(0).Radius)
        Assert.True(circles(0).Center.DistanceTo(circles(1).Center) < 0.001)
        Dim pipes As Entity() = before.OfType(Of Line)().Where(Function(l) l.StartPoint.X >= 100000).ToArray()
        Run("HCAD_TESTBLOCK", pipes(0).Handle.ToString(), pipes(1).Handle.ToString())
        Dim block As BlockReference = Entities().OfType(Of BlockReference)().Last()
        Assert.StartsWith("PLBlock_", block.Name)
        Assert.DoesNotContain(Entities(), Function(e) e.Handle = pipes(0).Handle)
        Using tr As Transaction = block.Database.TransactionManager.StartTransaction()
            Dim parts As Entity() = CType(tr.GetObject(block.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToArray()
            Assert.Equal(2, parts.Count(Function(e) Not e.ExtensionDictionary.IsNull))
        End Using
    End Sub

    ' J34: a roof drain, its rain-drainage pipe down 2900 mm and on along 25000 mm: holders at both ends of the
    ' straight down pipe (the open run gets none); then one placed by hand.
    <Fact>
    Public Sub J34PipeHoldersOnTheStraightRunsFromARoofDrain()
        If Project Is Nothing Then Project = NewProject()
        Dim before As List(Of Entity) = Entities()
        Run(AddressOf Ok, "HCAD_ROOFDRAINPC", "15", "200000,0", "0", "*cancel*", "HCAD_PIPE", "6", "200000,0,-100", "200000,0,-3000", "225000,0,-3000", "")
        before = Entities()
        Run("HCAD_GENERATEFIXHOLD", "HCAD_FIXHOLD", "212000,0")
        Dim holders As List(Of BlockReference) = Entities().Where(Function(e) Not before.Any(Function(b) b.Handle = e.Handle)).Cast(Of BlockReference)().ToList()
        Assert.Equal({"iso_fixhold", "iso_fixhold", "iso_fixhold"}, holders.Select(Function(h) h.Name).ToArray())
        Assert.Equal({New Point3d(200000, 0, -100), New Point3d(200000, 0, -2940), New Point3d(212000, 0, 0)}, holders.Select(Function(h) h.Position).ToArray())
    End Sub
End Class
