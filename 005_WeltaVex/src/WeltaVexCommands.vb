' Registers the add-in's AutoCAD commands. Most of them hand the real work to singleton managers:
' DrawingManager, ProjectManager, WrapperCache, DatabaseManager and ErrorHandler. Commands that
' change the drawing run their work between DrawingManager.StartDrawing and EndDrawing, and call
' CancelDrawing instead when the user cancels or an exception is caught. Commands that act on a
' picked entity open a WrapperCache session with StartCache, Retrieve the entity's wrapper, close
' the session with EndCache in a Finally block, and only then check the wrapper's type. Fitting
' and equipment commands read an integer family through GetFamilyFromEditor, and the copy, move,
' rotate, mirror and smart-move commands collect entities through GetSelection before handing them
' to a jig. The menu loader swaps in the add-in's partial CUI file and posts AutoLISP command
' strings through native accore.dll exports to restore system variables afterwards.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class WeltaVexCommands

    <DllImport("accore.dll", CharSet:=CharSet.Ansi, _
     CallingConvention:=CallingConvention.Cdecl, _
     EntryPoint:="acedCmd")> _
    Public Shared Function acedCmd(ByVal vlist As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' These two declarations bind the same accore.dll export under its MSVC-decorated names. The
    ''' 64-bit name encodes a 64-bit const wchar_t pointer (PEB_W) and the 32-bit name a plain one
    ''' (PB_W), so only one of them resolves in a given process. The wrapper acedPostCommand at the
    ''' end of the class chooses between them at run time.
    ''' </summary>
    <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode, _
        EntryPoint:="?acedPostCommand@@YAHPEB_W@Z")> _
    Public Shared Function acedPostCommand64(ByVal CommandStr As String) As Integer
    End Function
    <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode, _
        EntryPoint:="?acedPostCommand@@YAHPB_W@Z")> _
    Public Shared Function acedPostCommand32(ByVal CommandStr As String) As Integer
    End Function

    ''' <summary>
    ''' Only Autodesk.AutoCAD.Runtime.Exception is caught here. It is shown through ErrorHandler in
    ''' an OK-only box, and any other exception type leaves the command uncaught.
    ''' ShowExtendedProperties receives Nothing for both arguments.
    ''' </summary>
    <CommandMethod("HCAD_EXTENDEDPROPS")> _
    Public Sub ExtendedProperties()
        Try
            Document.DocumentManager.Instance.ShowExtendedProperties(Nothing, Nothing)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Same error pattern as ExtendedProperties: only AutoCAD runtime exceptions are caught and
    ''' reported, then the command ends.
    ''' </summary>
    <CommandMethod("HCAD_PROJECTMAN")> _
    Public Sub Project()
        Try
            ProjectMan.ProjectManager.Instance.Show()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' When CanDrawing returns False, nothing is started and the command ends without a message.
    ''' Once StartDrawing has run, the work is closed either by EndDrawing after JoinPipes returns,
    ''' or by CancelDrawing when JoinPipes throws an AutoCAD runtime exception. The error is shown
    ''' only after the cancel.
    ''' </summary>
    <CommandMethod("HCAD_JOINPIPES")> _
    Public Sub JoinPipes()
        If Drawing.DrawingManager.Instance.CanDrawing() Then
            Drawing.DrawingManager.Instance.StartDrawing()
            Try
                Objects.Pipe.JoinPipes(Drawing.DrawingManager.Instance.Document)
                Drawing.DrawingManager.Instance.EndDrawing()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' CancelDrawing runs before the message box, so the aborted drawing session is
                ' closed while the error is displayed.
                Drawing.DrawingManager.Instance.CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' CommandFlags.Session runs the command in the application execution context rather than
    ''' inside one document's command. This lets ConnectFloors work beyond the document that was
    ''' active when the command was typed.
    ''' </summary>
    <CommandMethod("HCAD_CONNECTFLOORS", CommandFlags.Session)> _
    Public Sub ConnectFloors()
        Try
            ProjectMan.ProjectManager.Instance.ConnectFloors()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the JoinPipes pattern. CorrectAll receives the DrawingManager's document, and a
    ''' runtime exception rolls the session back with CancelDrawing.
    ''' </summary>
    <CommandMethod("HCAD_CORRECT")> _
    Public Sub Correct()
        If Drawing.DrawingManager.Instance.CanDrawing() Then
            Drawing.DrawingManager.Instance.StartDrawing()
            Try
                Objects.Wrapper.CorrectAll(Drawing.DrawingManager.Instance.Document)
                Drawing.DrawingManager.Instance.EndDrawing()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Drawing.DrawingManager.Instance.CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    <CommandMethod("HCAD_LOADDB", CommandFlags.UsePickSet)> _
    Public Sub LoadDB()
        Try
            Database.DatabaseManager.Instance.Deserialize()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' These three commands delegate entirely to DrawingManager, with no error handling at this
    ''' level. UsePickSet lets the callee see a selection made before the command was started.
    ''' </summary>
    <CommandMethod("HCAD_OPENING", CommandFlags.UsePickSet)> _
    Public Sub DefineOpenings()
        Drawing.DrawingManager.Instance.DefineOpenings()
    End Sub

    <CommandMethod("HCAD_LAMINATED", CommandFlags.UsePickSet)> _
    Public Sub DefineLaminated()
        Drawing.DrawingManager.Instance.DefineLaminatedStructures()
    End Sub

    <CommandMethod("HCAD_ROOM", CommandFlags.UsePickSet)> _
    Public Sub DrawRoom()
        Drawing.DrawingManager.Instance.DrawRoom()
    End Sub

    <CommandMethod("HCAD_ROOMREAD", CommandFlags.UsePickSet)> _
    Public Sub DrawRoomWW()
        ' The room dialog opens only when CheckProject returns True. Otherwise the command ends
        ' here.
        If ProjectMan.ProjectManager.Instance.CheckProject() Then
            Dim dlg = New ReadRoom
            VersionShift.ShowModal(dlg, True)
        End If
    End Sub

    ''' <summary>
    ''' The user picks one entity, which is resolved to its wrapper inside a short cache session.
    ''' Editing is delegated to DrawingManager only when the wrapper is exactly a Room; any other
    ''' pick, including a non-wrapper entity that yields Nothing, only prints a message. Cancelling
    ''' the pick ends the command silently.
    ''' </summary>
    <CommandMethod("HCAD_EDITROOM", CommandFlags.UsePickSet)> _
    Public Sub EditRoom()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon egy helyiséget")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            ' The cache session must be open for Retrieve and is closed immediately afterwards.
            ' The wrapper is used after EndCache, and EditRoom receives only the ObjectId, not the
            ' wrapper.
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                ' EndCache sits in Finally, so the session is closed even when Retrieve throws.
                ' The exception itself still propagates out of the command.
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            ' GetType Is compares exact runtime types, so a class derived from Room is rejected
            ' here. SelectRoom further down uses TryCast and accepts derived types.
            If (Not wrp Is Nothing AndAlso wrp.GetType Is GetType(Objects.Room)) Then
                Drawing.DrawingManager.Instance.EditRoom(per.ObjectId)
            Else
                ed.WriteMessage(vbCrLf + "A kiválasztott elem nem helyiség!")
            End If
        End If
    End Sub

    <CommandMethod("HCAD_FLOORHEATING", CommandFlags.UsePickSet)> _
    Public Sub DrawFloorHeating()
        ' Backslashes are doubled because the path goes inside an AutoLISP string literal, where a
        ' backslash starts an escape. For example, a folder D:\Add\In becomes
        ' D:\\Add\\In\\WeltaVex.VLX in the posted expression.
        Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("(load """ + My.Application.Info.DirectoryPath.Replace("\", "\\") + "\\WeltaVex.VLX"") ", True, False, False)

        ' SendStringToExecute only queues the AutoLISP load. The load does not finish before the
        ' room prompt below; it runs after this command returns. DrawFloorHeating is called only
        ' when SelectRoom returned a Room.
        Dim rm As Objects.Room = SelectRoom()
        If (Not rm Is Nothing) Then
            Drawing.DrawingManager.Instance.DrawFloorHeating(rm)
        End If
    End Sub

    ''' <summary>
    ''' Same pick-and-check flow as EditRoom, but the wrapper test at the branch below uses TypeOf.
    ''' </summary>
    <CommandMethod("HCAD_EDITFLOORHEATING", CommandFlags.UsePickSet)> _
    Public Sub EditFloorHeating()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon padlófűtést")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            ' TypeOf accepts FloorHeating and any class derived from it. The manifold and room
            ' commands require the exact type.
            If (Not wrp Is Nothing AndAlso TypeOf wrp Is Objects.FloorHeating) Then
                Drawing.DrawingManager.Instance.EditFloorHeating(per.ObjectId)
            Else
                ed.WriteMessage(vbCrLf + "A választott elem nem padlófűtés!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three manifold commands share one pick-and-check flow and differ only in which
    ''' DrawingManager method receives the picked ObjectId. Each requires the wrapper's runtime type
    ''' to be exactly FloorHeatingManifold.
    ''' </summary>
    <CommandMethod("HCAD_SHOWFLOORHEATINGMANIFOLDCOLLECTOR", CommandFlags.UsePickSet)> _
    Public Sub ShowHeatingManifoldCollector()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon egy padlófűtési osztógyűjtőt")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            If (Not wrp Is Nothing AndAlso wrp.GetType Is GetType(Objects.FloorHeatingManifold)) Then
                Drawing.DrawingManager.Instance.ShowFloorHeatingManifoldCollector(per.ObjectId)
            Else
                ed.WriteMessage(vbCrLf + "A kiválasztott elem nem padlófűtési osztógyűjtő!")
            End If
        End If
    End Sub

    <CommandMethod("HCAD_ADDITEMSTOFLOORHEATINGMANIFOLDCOLLECTOR", CommandFlags.UsePickSet)> _
    Public Sub AddItemsToFloorHeatingManifoldCollector()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon egy padlófűtési osztógyűjtőt")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            If (Not wrp Is Nothing AndAlso wrp.GetType Is GetType(Objects.FloorHeatingManifold)) Then
                Drawing.DrawingManager.Instance.AddItemsToFloorHeatingManifoldCollector(per.ObjectId)
            Else
                ed.WriteMessage(vbCrLf + "A kiválasztott elem nem padlófűtési osztógyűjtő!")
            End If
        End If
    End Sub

    <CommandMethod("HCAD_EDITFLOORHEATINGMANIFOLDCOLLECTOR", CommandFlags.UsePickSet)> _
    Public Sub EditFloorHeatingManifoldCollector()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon egy padlófűtési osztógyűjtőt")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            If (Not wrp Is Nothing AndAlso wrp.GetType Is GetType(Objects.FloorHeatingManifold)) Then
                Drawing.DrawingManager.Instance.EditFloorHeatingManifoldCollector(per.ObjectId)
            Else
                ed.WriteMessage(vbCrLf + "A kiválasztott elem nem padlófűtési osztógyűjtő!")
            End If
        End If
    End Sub

    Public Shared Function IsFloorHeatingEQFitting(ByVal eqf As Objects.EQFitting) As Boolean
        Return True
    End Function

    <CommandMethod("HCAD_PIPE", CommandFlags.UsePickSet)> _
    Public Sub DrawPipe()
        ' GetFamilyFromEditor returns -1 when the prompt does not end with OK. In that case
        ' nothing is drawn.
        Dim id As Integer = GetFamilyFromEditor()
        If (id <> -1) Then
            Drawing.DrawingManager.Instance.DrawPipe(id)
        End If
    End Sub

    <CommandMethod("HCAD_PLANPIPE", CommandFlags.UsePickSet)> _
    Public Sub DrawPlanPipe()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawPlanPipe(id)
    End Sub

    ''' <summary>
    ''' Each fitting and equipment command pairs a dialog form type with the object type to create.
    ''' DrawEQFitting receives both types together with the family the user typed. Commands that
    ''' share a form, such as all the couplings with FittingForm, differ only in the object type.
    ''' </summary>
    <CommandMethod("HCAD_COUPLING", CommandFlags.UsePickSet)> _
    Public Sub DrawCoupling()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.Coupling), id)
    End Sub

    <CommandMethod("HCAD_CLEANERCOUPLING", CommandFlags.UsePickSet)> _
    Public Sub DrawCleanerCoupling()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.CleanerCoupling), id)
    End Sub

    <CommandMethod("HCAD_LONGCOUPLING", CommandFlags.UsePickSet)> _
    Public Sub DrawLongCoupling()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.LongCoupling), id)
    End Sub

    <CommandMethod("HCAD_SHORTCOUPLING", CommandFlags.UsePickSet)> _
    Public Sub DrawShortCoupling()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.ShortCoupling), id)
    End Sub

    <CommandMethod("HCAD_CROSS", CommandFlags.UsePickSet)> _
    Public Sub DrawCross()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.Cross), id)
    End Sub

    <CommandMethod("HCAD_ELBOW", CommandFlags.UsePickSet)> _
    Public Sub DrawElbow()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.Elbow), id)
    End Sub

    <CommandMethod("HCAD_PLUG", CommandFlags.UsePickSet)> _
    Public Sub DrawPlug()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.Plug), id)
    End Sub

    <CommandMethod("HCAD_TEE", CommandFlags.UsePickSet)> _
    Public Sub DrawTee()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.Tee), id)
    End Sub

    <CommandMethod("HCAD_VALVE", CommandFlags.UsePickSet)> _
    Public Sub DrawValve()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(ValveForm), GetType(Objects.Valve), id)
    End Sub

    <CommandMethod("HCAD_STRANG", CommandFlags.UsePickSet)> _
    Public Sub DrawStrang()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(StrangValveForm), GetType(Objects.StrangValve), id)
    End Sub

    <CommandMethod("HCAD_CPRESS", CommandFlags.UsePickSet)> _
    Public Sub DrawCPress()
        ' The family is passed as the fixed value 14 instead of being prompted, and the dialog
        ' type is shared with the strang valve command.
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(StrangValveForm), GetType(Objects.CPress), 14)
    End Sub

    <CommandMethod("HCAD_WALLPIECE", CommandFlags.UsePickSet)> _
    Public Sub DrawWallPiece()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.WallPiece), id)
    End Sub

    <CommandMethod("HCAD_Y", CommandFlags.UsePickSet)> _
    Public Sub DrawY()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(FittingForm), GetType(Objects.Y), id)
    End Sub

    <CommandMethod("HCAD_PUBLICCONNECTION", CommandFlags.UsePickSet)> _
    Public Sub DrawPublicConnection()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentForm), GetType(Objects.PublicConnection), id)
    End Sub

    <CommandMethod("HCAD_ROOFDRAINPC", CommandFlags.UsePickSet)> _
    Public Sub DrawRoofDrainPC()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(RoofDrainPCForm), GetType(Objects.RoofDrainPC), id)
    End Sub

    <CommandMethod("HCAD_ENDPOINT", CommandFlags.UsePickSet)> _
    Public Sub DrawEndPoint()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentForm), GetType(Objects.EndPoint), id)
    End Sub

    <CommandMethod("HCAD_EQUIPMENT", CommandFlags.UsePickSet)> _
    Public Sub DrawEquipment()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentForm), GetType(Objects.Equipment), id)
    End Sub

    <CommandMethod("HCAD_EQFITTING", CommandFlags.UsePickSet)> _
    Public Sub DrawEQFitting()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentFittingForm), GetType(Objects.EQFitting), id)
    End Sub

    <CommandMethod("HCAD_SANITARYMANIFOLD", CommandFlags.UsePickSet)> _
    Public Sub DrawSanitaryManifold()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentFittingForm), GetType(Objects.SanitaryManifold), id)
    End Sub

    <CommandMethod("HCAD_CENTRALHEATINGMANIFOLD", CommandFlags.UsePickSet)> _
    Public Sub DrawCentralHeatingManifold()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentFittingForm), GetType(Objects.CentralHeatingManifold), id)
    End Sub

    <CommandMethod("HCAD_FLOORHEATINGMANIFOLD", CommandFlags.UsePickSet)> _
    Public Sub DrawFloorHeatingManifold()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentFittingForm), GetType(Objects.FloorHeatingManifold), id)
    End Sub

    <CommandMethod("HCAD_WATERHEATER", CommandFlags.UsePickSet)> _
    Public Sub DrawWaterHeater()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentForm), GetType(Objects.WaterHeater), id)
    End Sub

    <CommandMethod("HCAD_FURNACE", CommandFlags.UsePickSet)> _
    Public Sub DrawFurnace()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(EquipmentForm), GetType(Objects.Furnace), id)
    End Sub

    <CommandMethod("HCAD_PUMP", CommandFlags.UsePickSet)> _
    Public Sub DrawPump()
        Dim id As Integer = GetFamilyFromEditor()
        Drawing.DrawingManager.Instance.DrawEQFitting(GetType(PumpForm), GetType(Objects.Pump), id)
    End Sub

    <CommandMethod("HCAD_RADIATOR", CommandFlags.UsePickSet)> _
    Public Sub DrawRadiator()
        ' Without an open project the command stops with a message box before any prompt is shown.
        If (ProjectMan.ProjectManager.Instance.Project Is Nothing) Then
            MsgBox("Nem tudok projektet megnyitni!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The family is read first and the room second. The radiator is drawn only when a Room was
        ' picked, and the family value is passed on as returned.
        Dim id As Integer = GetFamilyFromEditor()
        Dim rm As Objects.Room = SelectRoom()
        If (Not rm Is Nothing) Then
            Drawing.DrawingManager.Instance.DrawRadiator(id, rm)
        End If
    End Sub

    ''' <summary>
    ''' Diagnostic command. It resolves the picked entity as a PipeSystem, asks for a connection
    ''' index, and marks that connection's point with a circle of radius 20. When the connection is
    ''' linked, it also marks the point of the matching connection on the linked object. All
    ''' geometry is added while the cache session is open.
    ''' </summary>
    <CommandMethod("HCAD_CHECKCONNECTION", CommandFlags.UsePickSet)> _
    Public Sub DrawConnection()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Choose object")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                ' CType throws InvalidCastException when the picked entity's wrapper is not a
                ' PipeSystem. The Finally block still closes the cache, but the exception leaves
                ' the command.
                Dim ps As Objects.PipeSystem = CType(Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False), Objects.PipeSystem)
                Dim per2 As PromptIntegerResult = ed.GetInteger("Connection Id")

                If (per2.Status = PromptStatus.OK) Then
                    Dim i As Integer = per2.Value
                    ' Accepts only 0 through ConnectionCount - 1. For example, with
                    ' ConnectionCount 3, the values 0, 1 and 2 are drawn, while 3 or -1 draw
                    ' nothing and end without a message.
                    If (i >= 0 AndAlso i < ps.ConnectionCount) Then
                        Dim pt = ps(i).Point
                        ' The normal (0,0,1) places the circle in a plane parallel to XY through
                        ' the connection point.
                        Dim n As New Vector3d(0, 0, 1)
                        Dim c As New Circle(pt, n, 20)
                        Objects.WrapperCache.Instance.AddToBlockTable(Core.Application.DocumentManager.MdiActiveDocument, c)
                        If (ps(i).isConnected) Then
                            ' Connected holds the id of the linked object and ConnectedIndex the
                            ' connection on that object. The partner is retrieved and cast to
                            ' PipeSystem the same way as the picked one, and its connection point
                            ' is used as the second circle's centre.
                            Dim bpt = CType(Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, ps(i).Connected, False), Objects.PipeSystem)(ps(i).ConnectedIndex).Point
                            n = New Vector3d(0, 0, 1)
                            Dim bc As New Circle(bpt, n, 20)
                            Objects.WrapperCache.Instance.AddToBlockTable(Core.Application.DocumentManager.MdiActiveDocument, bc)
                        End If
                    End If
                End If

            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Diagnostic command. For each connection of the picked PipeSystem, it draws a line from the
    ''' connection point along ten times its Vector, plus a text label with the connection index at
    ''' the point.
    ''' </summary>
    <CommandMethod("HCAD_DRAWCONNECTION", CommandFlags.UsePickSet)> _
    Public Sub CheckConnection()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Choose object")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                Dim ps As Objects.PipeSystem = CType(Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False), Objects.PipeSystem)

                For i As Integer = 0 To ps.ConnectionCount - 1
                    ' For example, connection 2 at (100,50,0) with Vector (1,0,0) gives a line to
                    ' (110,50,0) and the label "2" of height 15 at (100,50,0). The line's length
                    ' scales with the vector's own length.
                    Dim l As New Line(ps(i).Point, ps(i).Point + ps(i).Vector * 10)
                    Dim t As New DBText
                    ' SetDatabaseDefaults gives the text the current database's default layer,
                    ' style and colour before position, height and string are set.
                    t.SetDatabaseDefaults()
                    t.Position = ps(i).Point
                    t.Height = 15
                    t.TextString = i.ToString
                    Objects.WrapperCache.Instance.AddToBlockTable(Core.Application.DocumentManager.MdiActiveDocument, l)
                    Objects.WrapperCache.Instance.AddToBlockTable(Core.Application.DocumentManager.MdiActiveDocument, t)
                Next

            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moves a radiator into another room in two picks. The radiator is resolved in one cache
    ''' session. The room is resolved, the radiator is detached from its old room, and it is
    ''' attached to the new one in a second session, so all of the room changes happen while the
    ''' cache is open.
    ''' </summary>
    <CommandMethod("HCAD_JOINROOMRADIATOR", CommandFlags.UsePickSet)> _
    Public Sub JoinRoomRadiator()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon radiátort!")
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        Dim rd As Objects.Radiator = Nothing

        If (per.Status = PromptStatus.OK) Then
            'radiator kivalasztasa

            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            ' The radiator wrapper must be exactly of type Radiator. Otherwise the command prints
            ' a message and ends before the room is asked for.
            If (Not wrp Is Nothing AndAlso wrp.GetType Is GetType(Objects.Radiator)) Then
                rd = TryCast(wrp, Objects.Radiator)

                If (rd Is Nothing) Then
                    ed.WriteMessage(vbCrLf + "A választott elem nem radiátor!")
                    Exit Sub
                End If
            Else
                ed.WriteMessage(vbCrLf + "A választott elem nem radiátor!")
                Exit Sub
            End If

            'helyisegvalasztas
            peo = New PromptEntityOptions("Válasszon egy helyiséget")
            per = ed.GetEntity(peo)
            If (per.Status = PromptStatus.OK) Then
                Dim wrp2 As Objects.Wrapper = Nothing
                ' This second session stays open across the whole reassignment below because the
                ' old room is retrieved and both wrappers are modified inside it.
                Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

                Try
                    wrp2 = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
                    If (Not wrp2 Is Nothing AndAlso wrp2.GetType Is GetType(Objects.Room)) Then
                        Dim rm As Objects.Room = TryCast(wrp2, Objects.Room)
                        If (rm Is Nothing) Then
                            ed.WriteMessage(vbCrLf + "A kiválasztott elem nem helyiség!")
                            ' Exit Sub inside Try still runs the Finally block, so the cache is
                            ' closed on this path too.
                            Exit Sub
                        End If

                        ' rd.Parent leads to the room that currently holds the radiator. When it
                        ' does not resolve to a Room, the detach step is skipped and the radiator
                        ' is only attached to the new room.
                        Dim orm As Objects.Room = TryCast(Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, rd.Parent, False), Objects.Room)
                        If Not orm Is Nothing Then
                            orm.EraseHeater(rd, Core.Application.DocumentManager.MdiActiveDocument)
                        End If

                        ' The order is detach from the old room, attach to the new room, then
                        ' point the radiator's Parent at the new room's handle. The handle is
                        ' stored as a boxed Long. Both wrappers are then marked Modified against
                        ' the DrawingManager's document so each side of the link is updated.
                        rm.SetHeater(rd)
                        rd.SetValue("Parent", CObj(CLng(rm.Handle.Value)))
                        rd.Modified(Drawing.DrawingManager.Instance.Document)
                        rm.Modified(Drawing.DrawingManager.Instance.Document)
                    Else
                        ed.WriteMessage(vbCrLf + "A kiválasztott elem nem helyiség!")
                    End If
                Finally
                    Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the integer the user typed, or -1 for any status other than OK, such as a cancel. A
    ''' typed -1 therefore looks the same to callers as a cancelled prompt. The prompt goes to the
    ''' DrawingManager's document editor, not necessarily MdiActiveDocument's.
    ''' </summary>
    Private Function GetFamilyFromEditor() As Integer
        Dim ed As Editor = Drawing.DrawingManager.Instance.Document.Editor
        Dim familyopt As New PromptIntegerOptions("Válasszon családot!")
        Dim familyres As PromptIntegerResult = ed.GetInteger(familyopt)

        If (familyres.Status = PromptStatus.OK) Then
            Return familyres.Value
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the picked entity's ObjectId, or a default ObjectId, whose IsNull is True, when the
    ''' prompt does not end with OK.
    ''' </summary>
    Private Function GetEntity() As ObjectId
        Dim ed As Editor = Drawing.DrawingManager.Instance.Document.Editor
        Dim peo As New PromptEntityOptions("Válasszon elemet")
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If (per.Status = PromptStatus.OK) Then
            Return per.ObjectId
        End If

        Return New ObjectId
    End Function

    ''' <summary>
    ''' StartDrawing runs before the selection. Every exit path therefore ends the session:
    ''' EndDrawing after a successful jig, and CancelDrawing when the selection is abandoned, the
    ''' jig returns False, or any exception is caught. The jig receives wrapper entities and other
    ''' entities separately.
    ''' </summary>
    <CommandMethod("HCAD_COPY", CommandFlags.UsePickSet)> _
    Public Sub Copy()
        Try
            Drawing.DrawingManager.Instance.StartDrawing()
            Dim ids As New Dictionary(Of ObjectId, Objects.Wrapper)
            Dim nonen As New List(Of ObjectId)

            ' Passing nonen lets a selection of only non-wrapper entities count as valid, so
            ' GetSelection returns True without requiring any wrapper.
            If (GetSelection(Drawing.DrawingManager.Instance.Document, ids, nonen)) Then
                Dim j As New Drawing.WrappersJig(Core.Application.DocumentManager.MdiActiveDocument.Editor, ids, nonen)
                ' Copy returns False when the user cancels the jig, and the pending drawing
                ' session is then cancelled.
                If (Not j.Copy()) Then
                    Drawing.DrawingManager.Instance.CancelDrawing()
                    Exit Sub
                End If
            Else
                Drawing.DrawingManager.Instance.CancelDrawing()
                Exit Sub
            End If

            Drawing.DrawingManager.Instance.EndDrawing()
        Catch ex As System.Exception
            Drawing.DrawingManager.Instance.CancelDrawing()
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Copy, with the jig's Move operation.
    ''' </summary>
    <CommandMethod("HCAD_MOVE", CommandFlags.UsePickSet)> _
    Public Sub Move()
        Try
            Drawing.DrawingManager.Instance.StartDrawing()
            Dim ids As New Dictionary(Of ObjectId, Objects.Wrapper)
            Dim nonen As New List(Of ObjectId)

            If (GetSelection(Drawing.DrawingManager.Instance.Document, ids, nonen)) Then
                Dim j As New Drawing.WrappersJig(Core.Application.DocumentManager.MdiActiveDocument.Editor, ids, nonen)
                If (Not j.Move()) Then
                    Drawing.DrawingManager.Instance.CancelDrawing()
                    Exit Sub
                End If
            Else
                Drawing.DrawingManager.Instance.CancelDrawing()
                Exit Sub
            End If

            Drawing.DrawingManager.Instance.EndDrawing()
        Catch ex As System.Exception
            Drawing.DrawingManager.Instance.CancelDrawing()
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Copy, with the jig's Rotate operation.
    ''' </summary>
    <CommandMethod("HCAD_ROTATE", CommandFlags.UsePickSet)> _
    Public Sub Rotate()
        Try
            Drawing.DrawingManager.Instance.StartDrawing()
            Dim ids As New Dictionary(Of ObjectId, Objects.Wrapper)
            Dim nonen As New List(Of ObjectId)

            If (GetSelection(Drawing.DrawingManager.Instance.Document, ids, nonen)) Then
                Dim j As New Drawing.WrappersJig(Core.Application.DocumentManager.MdiActiveDocument.Editor, ids, nonen)
                If (Not j.Rotate()) Then
                    Drawing.DrawingManager.Instance.CancelDrawing()
                    Exit Sub
                End If
            Else
                Drawing.DrawingManager.Instance.CancelDrawing()
                Exit Sub
            End If

            Drawing.DrawingManager.Instance.EndDrawing()
        Catch ex As System.Exception
            Drawing.DrawingManager.Instance.CancelDrawing()
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Copy, with the jig's Mirror operation.
    ''' </summary>
    <CommandMethod("HCAD_MIRROR", CommandFlags.UsePickSet)> _
    Public Sub Mirror()
        Try
            Drawing.DrawingManager.Instance.StartDrawing()
            Dim ids As New Dictionary(Of ObjectId, Objects.Wrapper)
            Dim nonen As New List(Of ObjectId)

            If (GetSelection(Drawing.DrawingManager.Instance.Document, ids, nonen)) Then
                Dim j As New Drawing.WrappersJig(Core.Application.DocumentManager.MdiActiveDocument.Editor, ids, nonen)
                If (Not j.Mirror()) Then
                    Drawing.DrawingManager.Instance.CancelDrawing()
                    Exit Sub
                End If
            Else
                Drawing.DrawingManager.Instance.CancelDrawing()
                Exit Sub
            End If

            Drawing.DrawingManager.Instance.EndDrawing()
        Catch ex As System.Exception
            Drawing.DrawingManager.Instance.CancelDrawing()
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Same session handling as Copy. Because no list for other entities is passed, GetSelection
    ''' drops non-wrapper entities and keeps prompting until at least one wrapper is chosen.
    ''' </summary>
    <CommandMethod("HCAD_SMARTMOVE", CommandFlags.UsePickSet)> _
    Public Sub SmartMove()
        Try
            Drawing.DrawingManager.Instance.StartDrawing()
            Dim ids As New Dictionary(Of ObjectId, Objects.Wrapper)

            If (GetSelection(Drawing.DrawingManager.Instance.Document, ids)) Then
                Dim j As New Drawing.SmartMoveJig(ids, Core.Application.DocumentManager.MdiActiveDocument.Editor)
                If (Not j.Move()) Then
                    Drawing.DrawingManager.Instance.CancelDrawing()
                    Exit Sub
                End If
            Else
                Drawing.DrawingManager.Instance.CancelDrawing()
                Exit Sub
            End If

            Drawing.DrawingManager.Instance.EndDrawing()
        Catch ex As System.Exception
            Drawing.DrawingManager.Instance.CancelDrawing()
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Fills wrappers with the selected entities that resolve to a wrapper, and nonpipe with the
    ''' rest when a list is supplied. It tries the pickfirst set first and prompts in a loop while
    ''' nothing usable is selected. It returns False on cancel and True once something usable has
    ''' been collected. For example, a pickfirst set of two pipes and one line, with a nonpipe list,
    ''' returns True at once with 2 wrappers and 1 other id.
    ''' </summary>
    Private Function GetSelection(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, _
        ByRef wrappers As Dictionary(Of ObjectId, Objects.Wrapper), _
        Optional ByRef nonpipe As List(Of ObjectId) = Nothing) As Boolean

        ' SelectImplied reads the set selected before the command started. It is available because
        ' every caller's command is declared with UsePickSet.
        Dim res As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied()

        ' A cancelled implied selection ends the whole operation. Other non-OK statuses, such as
        ' an empty pickfirst set, fall through to the prompt loop.
        If (res.Status = PromptStatus.Cancel) Then
            Return False
        End If

        ' wrappers is passed ByRef from the caller and is emptied here, so anything left in it
        ' from before is discarded.
        wrappers.Clear()

        If (res.Status = PromptStatus.OK) Then
            For j As Integer = 0 To res.Value.Count - 1
                Dim id As ObjectId = res.Value(j).ObjectId
                ' Retrieve returns Nothing for entities that have no wrapper. Those ids go to
                ' nonpipe only when the caller supplied the list; otherwise they are ignored.
                Dim wrp As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(doc, id, False)

                If (Not wrp Is Nothing) Then
                    wrappers.Add(id, wrp)
                ElseIf (Not nonpipe Is Nothing) Then
                    nonpipe.Add(id)
                End If
            Next
        End If

        ' With a nonpipe list, any entity ends the loop. Without one, only a wrapper does. nonpipe
        ' needs no clearing between rounds because the loop repeats only while it is still empty.
        While wrappers.Count = 0 AndAlso (nonpipe Is Nothing OrElse nonpipe.Count = 0)
            Dim pso As New PromptSelectionOptions
            pso.AllowSubSelections = False

            ' The pickfirst set is cleared before prompting, so the interactive prompt starts from
            ' an empty selection.
            Core.Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(New ObjectId() {})
            res = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(pso)

            If (res.Status = PromptStatus.Cancel) Then
                Return False
            End If

            wrappers.Clear()

            ' Inside the loop, any status other than OK or Cancel also returns False, so a failed
            ' prompt does not loop forever.
            If (res.Status = PromptStatus.OK) Then
                For j As Integer = 0 To res.Value.Count - 1
                    Dim id As ObjectId = res.Value(j).ObjectId
                    Dim wrp As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(doc, id, False)

                    If (Not wrp Is Nothing) Then
                        wrappers.Add(id, wrp)
                    ElseIf (Not nonpipe Is Nothing) Then
                        nonpipe.Add(id)
                    End If
                Next
            Else
                Return False
            End If
        End While

        Return True
    End Function

    <CommandMethod("PLLIC", CommandFlags.UsePickSet)> _
    Public Sub PLLIC()
        Document.DocumentManager.Instance.licencer.ShowForm()
    End Sub

    ''' <summary>
    ''' Returns the picked entity's wrapper as a Room, or Nothing when the pick is cancelled, the
    ''' entity has no wrapper, or the wrapper is not a Room. In the last two cases a message is
    ''' printed first; a cancel prints nothing.
    ''' </summary>
    Private Function SelectRoom() As Objects.Room
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon egy helyiséget")
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        Dim rm As Objects.Room = Nothing

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            If (Not wrp Is Nothing) Then
                ' TryCast accepts Room and any class derived from it, unlike the exact type test
                ' in EditRoom.
                rm = TryCast(wrp, Objects.Room)
            End If

            If (rm Is Nothing) Then
                ed.WriteMessage(vbCrLf + "A kiválasztott elem nem helyiség!")
            End If
        End If

        Return rm
    End Function

    ''' <summary>
    ''' Same flow as SelectRoom, but it casts the wrapper to Roof and prints the roof message on a
    ''' mismatch.
    ''' </summary>
    Private Function SelectRoof() As Objects.Roof
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions("Válasszon egy tetőt")
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        Dim rm As Objects.Roof = Nothing

        If (per.Status = PromptStatus.OK) Then
            Dim wrp As Objects.Wrapper = Nothing
            Objects.WrapperCache.Instance.StartCache(Core.Application.DocumentManager.MdiActiveDocument)

            Try
                wrp = Objects.WrapperCache.Instance.Retrieve(Core.Application.DocumentManager.MdiActiveDocument, per.ObjectId, False)
            Finally
                Objects.WrapperCache.Instance.EndCache(Core.Application.DocumentManager.MdiActiveDocument)
            End Try

            If (Not wrp Is Nothing) Then
                rm = TryCast(wrp, Objects.Roof)
            End If

            If (rm Is Nothing) Then
                ed.WriteMessage(vbCrLf + "A kiválasztott elem nem tető!")
            End If
        End If

        Return rm
    End Function

    Private Shared Sub LoadCUI(ByVal file As String)
        ' The menu file is expected in a CUI subfolder next to the add-in assembly; for example,
        ' the name WeltaVexHUN resolves to CUI\WeltaVexHUN.cuix under the assembly folder.
        Dim cuifile As String = My.Application.Info.DirectoryPath + "\CUI\" + file + ".cuix"
        ' MENUNAME holds the main customization file's path without extension, so ".cuix" is
        ' appended to open it as a CustomizationSection. Its PartialCuiFiles lists the paths of
        ' the partial menus already loaded.
        Dim currentmenu As String = (Core.Application.GetSystemVariable("MENUNAME")).ToString + ".cuix"
        Dim cuistd As New Autodesk.AutoCAD.Customization.CustomizationSection(currentmenu)
        Dim doccol As Autodesk.AutoCAD.Customization.PartialCuiFileCollection = cuistd.PartialCuiFiles

        ' The match is on the exact path, so if this same file is already loaded nothing is done.
        ' Otherwise, any loaded partial menu whose path contains "weltavex" (any case) is unloaded
        ' first, so it does not clash with the one loaded below. Only the first match is unloaded.
        If (Not doccol.Contains(cuifile)) Then
            ' The partial file collection is enumerated through its StringCollection base to walk
            ' the loaded paths as strings.
            Dim rs As System.Collections.Specialized.StringEnumerator = CType(doccol, System.Collections.Specialized.StringCollection).GetEnumerator

            While rs.MoveNext()
                Dim j As String = rs.Current
                If (j.ToLower().Contains("weltavex")) Then
                    ' The unload is posted as an AutoLISP command and runs queued rather than
                    ' immediately. It unloads by the group name "weltavex", not by the matched
                    ' path.
                    acedPostCommand("(command ""_.cuiunload"" ""weltavex"") ")
                    Exit While
                End If
            End While

            If (IO.File.Exists(cuifile)) Then
                ' CUILOAD is queued with the full quoted path and a line feed to submit it. It
                ' reads the file name from the command line because LoadMenu sets FILEDIA to 0
                ' first.
                Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("_CUILOAD """ & cuifile & """" & vbLf, True, False, False)
            Else
                ' A missing file raises an exception instead of loading. LoadMenu catches it and
                ' shows it through ErrorHandler, and the system variables are still restored.
                Throw New System.Exception(String.Format("CUI fájl nem található: {0}!", cuifile))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves CMDECHO and FILEDIA, turns both off so the queued menu commands run without echo or
    ''' file dialogs, loads the menu, and then restores them. NoUndoMarker keeps the command from
    ''' adding an undo mark.
    ''' </summary>
    <CommandMethod("HCAD_LOADMENU", CommandFlags.NoUndoMarker)> _
    Public Shared Sub LoadMenu()
        Dim cmdecho As Object = Core.Application.GetSystemVariable("CMDECHO")
        Dim filedia As Object = Core.Application.GetSystemVariable("FILEDIA")
        Core.Application.SetSystemVariable("CMDECHO", 0)
        Core.Application.SetSystemVariable("FILEDIA", 0)

        Try
            LoadCUI("WeltaVexHUN")
        Catch ex As System.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        Finally
            ' The saved values are restored through posted commands rather than SetSystemVariable.
            ' This queues the restore as commands too, instead of applying it at once while the
            ' queued CUILOAD is still pending. The values are written back with ToString, so a
            ' saved 1 becomes the argument 1.
            acedPostCommand("(command ""_.FILEDIA"" " & filedia.ToString & ") ")
            acedPostCommand("(command ""_.CMDECHO"" " & cmdecho.ToString & ") ")
            ' SSMAUTOOPEN is set to 0 on every run, whatever its value was before.
            acedPostCommand("(command ""_.SSMAUTOOPEN"" 0) ")
        End Try
    End Sub

    ''' <summary>
    ''' Calls the 32-bit decorated export first. In a 64-bit process that entry point does not
    ''' exist, so the call throws and the 64-bit export is used instead. The bare Catch falls back
    ''' on any exception from the first call, while an exception from the second call propagates to
    ''' the caller. The native return value is passed through unchanged.
    ''' </summary>
    Public Shared Function acedPostCommand(ByVal CommandStr As String) As Integer
        Dim i As Integer

        Try
            i = acedPostCommand32(CommandStr)
        Catch
            i = acedPostCommand64(CommandStr)
        End Try

        Return i
    End Function

End Class
