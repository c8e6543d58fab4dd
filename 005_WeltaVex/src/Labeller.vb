' Provides two AutoCAD commands that place MText labels in model space, one for radiators and one
' for equipment. Each run ensures its own label layer and first removes every entity on it. It
' then walks all entities returned by AcadHelper.GetEntities, wraps each through the WrapperCache
' and labels only the matching wrapper type. Drawing changes go through the cache session opened
' by StartCache. EndCache closes that session on success, and AbortCache is used on any exception
' or when the equipment annotation table is missing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class Labeller

  <CommandMethod("HCAD_LABELRADIATOR")> _
  Public Sub LabelRadiator()
    Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

    Try
      Objects.WrapperCache.Instance.StartCache(doc)

      Dim layer As String = "_PL_LABEL_RADIATOR"
      Objects.WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Magenta)
      ' Clearing the label layer before adding new labels makes a repeated run replace the earlier
      ' labels instead of stacking duplicates.
      AcadHelper.RemoveEntities(doc, layer)

      Dim ids As ObjectIdCollection = AcadHelper.GetEntities(doc, "")
      ' The meter is stepped once per entity, not once per radiator, so its limit is the full
      ' entity count.
      Dim pm As New ProgressMeter

      pm.Start()
      pm.SetLimit(ids.Count)

      For Each id As ObjectId In ids

        Dim wr As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(doc, id, False)
        If TypeOf wr Is Objects.Radiator Then
          Dim rad As Objects.Radiator = wr

          Dim ent As New MText

          Dim shift As Double = -100.0
          ' The label sits 100 units left of the radiator unless the rotation is below 0.1 or
          ' between 3.0 and 3.5, where it moves 300 left. For example, rotation 3.14 at X=1000,
          ' Y=500 puts the label at X=700, Y=650.
          If rad.Rotation < 0.1 Or (rad.Rotation > 3.0 And rad.Rotation < 3.5) Then shift = -300.0
          ent.Location = New Autodesk.AutoCAD.Geometry.Point3d(rad.Position.X + shift, rad.Position.Y + 150.0, rad.Position.Z)
          ent.Contents = rad.TypeName
          ent.Contents += vbLf
          ' The label has three lines: type name, then height x length, then heating power in W.
          ent.Contents += rad.Height.ToString + "x" + rad.Length.ToString
          ent.Contents += vbLf
          ent.Contents += rad.HeatingPower.ToString + " W"
          ent.TextHeight = 125.0
          ent.Layer = layer

          Using bt As BlockTable = Objects.WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId), _
            btr As BlockTableRecord = Objects.WrapperCache.Instance.GetDBObject(doc, bt(BlockTableRecord.ModelSpace))

            Objects.WrapperCache.Instance.AddToBlockTable(doc, ent)
          End Using

        End If

        pm.MeterProgress()
        ' DoEvents lets the progress meter repaint and keeps the window responsive during a long
        ' pass over the drawing.
        System.Windows.Forms.Application.DoEvents()

      Next

      pm.Stop()

      Objects.WrapperCache.Instance.EndCache(doc)

    Catch ex As System.Exception
      Objects.WrapperCache.Instance.AbortCache(doc)
      ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
    End Try

  End Sub

  <CommandMethod("HCAD_LABELEQUIPMENT")> _
  Public Sub LabelEquipment()
    Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

    Objects.WrapperCache.Instance.StartCache(doc)

    Try

      Dim layer As String = "_PL_LABEL_EN"
      Objects.WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Red)
      AcadHelper.RemoveEntities(doc, layer)

      ' Annotation text is looked up by each equipment's type id in the TypeIdAnnotation table.
      Dim annotationTable As Database.Table = Database.DatabaseManager.Instance("TypeIdAnnotation")
      If annotationTable Is Nothing Then
        MsgBox(String.Format("A " & _
                             "tábla ({0:G}) nem létezik az adatbázisban!", "TypeIdAnnotation"))
        ' This early exit skips both EndCache and the Catch, so the cache session is aborted here
        ' before leaving.
        Objects.WrapperCache.Instance.AbortCache(doc)
        Exit Sub
      End If

      Dim ids As ObjectIdCollection = AcadHelper.GetEntities(doc, "")
      For Each id As ObjectId In ids

        Dim wr As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(doc, id, False)
        If TypeOf wr Is Objects.Equipment Then
          ' The index is fetched and filtered again for every equipment entity. Only the first
          ' matching record's Annotation field is used, and equipment with no match gets no label.
          Dim idx As Database.Table.Index = annotationTable.GetIndex("TypeID", "TypeID")
          idx.SetFilter(CType(wr, Objects.Equipment).TypeId)

          If idx.FilterDataSet.RecordCount > 0 Then
            idx.FilterDataSet.First()
            Dim mtext As New MText()
            mtext.Layer = layer
            mtext.Contents = CStr(idx.FilterDataSet.Fields.FieldByName("Annotation").Value)
            mtext.TextHeight = 125.0
            Objects.WrapperCache.Instance.AddToBlockTable(doc, mtext)

            Dim br As BlockReference = Objects.WrapperCache.Instance.GetDBObject(doc, wr.Handle)
            ' The MText is built at the origin and then displaced by the vector from the origin to
            ' the block reference's position, which puts it at the insertion point. The handle
            ' must resolve to a BlockReference; otherwise the conversion throws and the run is
            ' aborted in the Catch.
            mtext.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(br.Position)))
          End If
        End If
      Next

      Objects.WrapperCache.Instance.EndCache(doc)


    Catch ex As System.Exception
      Objects.WrapperCache.Instance.AbortCache(doc)
      ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
    End Try
  End Sub
End Class
