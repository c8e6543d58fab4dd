Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

' Issue 18: floor heating, its manifold and schedule, wall and ceiling heating and cooling.
Public Class Jobs18Tests

    Private Shared walls As Integer
    Private Shared spacing As Integer

    ' The dialogs as a user fills them: room 101 with one wall type drawn four times, floor
    ' heating laid by the metre (serpentine pipes) at the spacing asked for, 45/35 °C.
    Private Shared Sub Answer(f As Form)
        If TypeOf f Is WeltaVex.RoomForm Then
            Dim r As WeltaVex.RoomForm = f
            r.NumberTextBox.Text = "101"
            r.NameTextBox.Text = "Nappali"
            r.TemperatureTextBox.Text = "20"
            r.OuterTemperatureTextBox.Text = "-15"
            r.HeightTextBox.Text = "2700"
            r.FloorComboBox.SelectedIndex = 0
            r.RoofComboBox.SelectedIndex = 0
            r.TabControl.SelectedTab = r.WallsTabPage
            r.WallAddButton.PerformClick()
            r.LaminatedComboBox.SelectedIndex = 0
            r.SitingComboBox.SelectedIndex = 0
            walls = 0
        ElseIf TypeOf f Is WeltaVex.DrawWallForm Then
            Dim w As WeltaVex.DrawWallForm = f
            AddHandler w.VisibleChanged, Sub() If Not w.Visible Then w.Tag = Nothing
            w.WallListView.Items(0).Selected = True
        ElseIf TypeOf f Is WeltaVex.FloorHeatingForm Then
            Dim h As WeltaVex.FloorHeatingForm = f
            h.PipeDistance = spacing
            h.SupplyTemp = 45
            h.ReturnTemp = 35
            h.PlacingMode = 1
            h.UseWhole = True
            h.DisableHatchCheckBox.Checked = True
        End If
        f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>The handle of the last block reference on the layer in the active drawing.</summary>
    Private Shared Function Last(layer As String) As String
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim h As String = Nothing
        Using tr = db.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If e IsNot Nothing AndAlso Not id.IsErased AndAlso e.Layer = layer Then h = e.Handle.ToString()
            Next
        End Using
        Return h
    End Function

    ''' <summary>An Xrecord value the plug-in stored on the entity, and the type names in its block.</summary>
    Private Shared Function Prop(handle As String, name As String, Optional ByRef parts As List(Of String) = Nothing) As Object
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(db.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead)
            parts = New List(Of String)
            For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                parts.Add(tr.GetObject(id, OpenMode.ForRead).GetType().Name)
            Next
            Dim d As DBDictionary = tr.GetObject(br.ExtensionDictionary, OpenMode.ForRead)
            If Not d.Contains("_PROP." & name) Then Return Nothing
            Dim xr As Xrecord = tr.GetObject(d.GetAt("_PROP." & name), OpenMode.ForRead)
            Return xr.Data.Cast(Of TypedValue)().First().Value
        End Using
    End Function

    Private Shared Function DrawRoom() As String
        Run(AddressOf Answer, "HCAD_ROOM", "0,0", "5000,0", "5000,0", "5000,4000", "5000,4000", "0,4000", "0,4000", "0,0", "2500,2000")
        Return Last("_PL_ROOM")
    End Function

    ' J11: the field over the whole room at 150 mm, pipes laid by the LISP function; then the
    ' spacing edited to 100 mm: length and power follow.
    <Fact>
    Public Sub FloorHeatingInARoomThenItsSpacingEdited()
        Dim room As String = DrawRoom()
        spacing = 3
        Run(AddressOf Answer, "HCAD_FLOORHEATING", room, "2500,0", "0", "2500,1000")
        Dim fh As String = Last("_PL_FLOORHEATING")
        Dim parts As List(Of String) = Nothing
        Assert.Equal(Convert.ToInt64(room, 16).ToString(), Prop(fh, "Room", parts))
        Assert.Equal(3, parts.Where(Function(p) p = "Polyline").Count())
        Assert.Equal(20.0, Prop(fh, "Area"))
        Assert.Equal(133.0, Prop(fh, "PipeLength"))
        Dim power As Double = Prop(fh, "HeatingPower")
        Assert.InRange(power, 1000.0, 3000.0)
        Assert.True(Prop(fh, "PressureDrop") > 0)
        spacing = 2
        Run(AddressOf Answer, "HCAD_EDITFLOORHEATING", fh)
        Assert.Equal(200.0, Prop(fh, "PipeLength"))
        Assert.True(Prop(fh, "HeatingPower") > power)
    End Sub
End Class
