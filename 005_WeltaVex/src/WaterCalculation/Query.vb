' Runs a pipe labelling query: the user picks a pipe, chooses in a dialog which values to show,
' then picks a position, and a text label is created on a layer chosen from the pipe's system.
' executeQuery drives these steps in that order and stops without a message as soon as any step is
' cancelled or refused. getQuerySettings sets up the dialog from the pipe's system, and its result
' decides which lines getDataStringFromSelectedObject joins with line feeds. The system number
' that function writes back selects the layer name from LayerNameBySystemProp.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports WeltaVex.Objects

Namespace WaterCalculation

Partial Class Query

    ''' <summary>
    ''' Member names are used as label layer names, looked up by the pipe's numeric system; e.g.
    ''' system 3 gives _PL_ANNOTAT_HR. The values are not in declaration order.
    ''' </summary>
    Public Enum LayerNameBySystemProp
        _PL_ANNOTAT_CW = 0
        _PL_ANNOTAT_HW = 1
        _PL_ANNOTAT_SO = 5
        _PL_ANNOTAT_CI = 4
        _PL_ANNOTAT_HR = 3
        _PL_ANNOTAT_HS = 2
        _PL_ANNOTAT_FS = 6
        _PL_ANNOTAT_FR = 7
        _PL_ANNOTAT_RD = 8
    End Enum

    Public Sub executeQuery(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim result As String = String.Empty
        Dim labelPlace As New Point3d()

        Dim ldr As LabelDialogResult = New LabelDialogResult()
        ' Stays -1 unless getDataStringFromSelectedObject writes the system back; -1 has no enum
        ' member, so no label would be created.
        Dim intSys As Integer = -1

        Dim oid As ObjectId = New ObjectId()
        If selectACorrctObject(doc, oid) Then
            Dim wrpr = WrapperCache.instance.Retrieve(doc, oid, False)
            If TypeOf wrpr Is ILabelable Then
                Dim labelable As ILabelable = DirectCast(wrpr, ILabelable)
                If getQuerySettings(ldr, labelable.System) Then
                    ' The length is passed in apart from the wrapper; the text builder uses it
                    ' only for the length line.
                    If getDataStringFromSelectedObject(doc, oid, result, ldr, intSys, labelable.Length) Then
                        If getLabelsBasePoint(ed, labelPlace) Then

                            ' A system number without an enum member makes GetName return Nothing,
                            ' and then no label is created.
                            Dim laynam As String = [Enum].GetName(GetType(LayerNameBySystemProp), intSys)
                            If laynam IsNot Nothing Then
                                AcadHelper.CreateLabel(laynam, doc, oid, result, labelPlace, ldr.TextSize, ldr.Diameter)
                            End If


                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Public Shared Sub newLine(ByRef s As String)
        ' Adds a line feed only to non-empty text, so the first value of a label never starts with
        ' an empty line; e.g. "" stays "" while "%%C20mm" gets a line feed appended.
        If Not s.Equals(String.Empty) Then
            s = String.Format("{0}" & vbLf, s)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the pick until the object's wrapper is a WaterPipe, SoilPipe or Pipe, or the user
    ''' cancels. Each rejected pick nests one more call, and its DBObject is disposed only when that
    ''' nested call returns. oid is written even for a rejected object and is overwritten by the
    ''' next pick.
    ''' </summary>
    Private Function selectACorrctObject(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef oid As ObjectId) As Boolean

        Dim peo As New PromptEntityOptions(vbLf & "Válasszon egy rajzi elemet:")
        peo.AllowNone = False
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        If per.Status <> PromptStatus.OK Then

            Return False
        End If

        Using dbobj As DBObject = WrapperCache.instance.GetDBObject(doc, per.ObjectId)
            oid = dbobj.ObjectId
            Dim wrpr = WrapperCache.instance.Retrieve(doc, dbobj.Handle, False)
            If TypeOf wrpr Is WaterPipe OrElse TypeOf wrpr Is SoilPipe OrElse TypeOf wrpr Is Pipe Then
                ed.WriteMessage(" rajzi elem kiválasztva.")
                Return True
            Else
                ed.WriteMessage(" nem megfelelő rajzi elem lett kiválasztva.")
                Return selectACorrctObject(doc, oid)
            End If
        End Using

    End Function

    ''' <summary>
    ''' Builds the label text line by line in a fixed order: diameter, length, family name, speed,
    ''' then either pressure and used pressure for ILabelableExt or gradient and fill for
    ''' ILabelableExtSoil. It appends to the incoming result, so callers pass an empty string, and
    ''' it writes the pipe's system into sys. It returns True in every case and leaves result and
    ''' sys unchanged when the object is not ILabelable.
    ''' </summary>
    Public Shared Function getDataStringFromSelectedObject(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal objectId As ObjectId, ByRef result As String, ByVal ldr As LabelDialogResult, ByRef sys As Integer, ByVal fullength As Double) As Boolean

        Dim wrpr = WrapperCache.instance.Retrieve(doc, objectId, False)
        If TypeOf (wrpr) Is ILabelable Then
            Dim labelable As ILabelable = DirectCast(wrpr, ILabelable)
            If ldr.Diameter Then
                ' %%C is the AutoCAD text code for the diameter sign, so a diameter of 20 reads as
                ' the sign followed by 20mm.
                result = String.Format("%%C{0}mm", labelable.Diameter)
            End If
            If ldr.PipeLength Then
                newLine(result)
                ' Vacuum pipes show length in metres with 2 decimals and others in whole
                ' millimetres; e.g. 2500 gives 2.5m or 2500mm.
                If TypeOf wrpr Is VacuumPipe Then
                    result += Math.Round(fullength / 1000, 2) & "m"
                Else
                    result += Math.Round(fullength, 0) & "mm"
                End If
            End If
            If ldr.PipeType Then
                Dim calc As New SoilCalc()
                Dim fcname = SoilCalc.GetFamilyName(labelable.Family)
                newLine(result)
                result += String.Format("{0}", fcname)
            End If
            If ldr.Speed Then
                Dim str As String
                newLine(result)
                ' Zero prints as a plain 0 instead of 0.00; other values use two decimals in the
                ' current culture, e.g. 1.234 gives v=1.23m/s.
                If labelable.v_flow = 0 Then
                    str = "0"
                Else
                    str = labelable.v_flow.ToString("F2")
                End If
                result += String.Format("v={0}m/s", str)

            End If


            ' ILabelableExt is tested first, so an object implementing both extensions gets only
            ' the pressure lines.
            If TypeOf labelable Is ILabelableExt Then
                Dim labelableext As ILabelableExt = DirectCast(labelable, ILabelableExt)
                If ldr.Pressure Then
                    newLine(result)
                    Dim str As String
                    ' Pressures are shown without decimals, again with a plain 0 for zero.
                    If labelableext.p_s = 0 Then
                        str = "0"
                    Else
                        str = labelableext.p_s.ToString("F0")
                    End If
                    result += String.Format("p={0}Pa", str)
                End If
                If ldr.UsedPressure Then
                    newLine(result)
                    Dim str As String
                    If labelableext.p_losstill = 0 Then
                        str = "0"
                    Else
                        str = labelableext.p_losstill.ToString("F0")
                    End If
                    result += String.Format("dp={0}Pa", str)
                End If
            ElseIf TypeOf labelable Is ILabelableExtSoil Then
                Dim labelableextsoil As ILabelableExtSoil = DirectCast(labelable, ILabelableExtSoil)
                If ldr.Angle Then
                    newLine(result)
                    result += String.Format("{0}%%d%%d/%%d", labelableextsoil.gradient)
                End If
                If ldr.Fill Then
                    newLine(result)
                    Dim str As String
                    ' The fill ratio uses two decimals, with a plain 0 for zero.
                    If labelableextsoil.hperd = 0 Then
                        str = "0"
                    Else
                        str = labelableextsoil.hperd.ToString("F2")
                    End If
                    result += String.Format("h/d={0}", str)
                End If
            End If
            sys = labelable.System
        End If
        Return True
    End Function

    Public Shared Function getQuerySettings(ByRef labelDialogResult As LabelDialogResult, ByVal system__1 As PipeSys) As Boolean
        Dim ld As LabelDialog = New LabelDialog()
        ' Rain drain options are enabled only for RainDrain and disabled for every other system.
        If system__1 = PipeSys.RainDrain Then
            ld.enableRD()
        Else
            ld.disableRD()
        End If
        ' Cold and HS disable both the hot and sewage options, Hot disables sewage and Soil
        ' disables hot; other systems leave both as they are.
        Select Case system__1
            Case PipeSys.Cold, PipeSys.HS
                ld.disableHot()
                ld.disableSewage()
            Case PipeSys.Hot
                ld.disableSewage()
            Case PipeSys.Soil
                ld.disableHot()
        End Select

        Dim dr As DialogResult = VersionShift.ShowModal(ld, True)
        ' labelDialogResult is replaced only on OK; on any other result it keeps what the caller
        ' passed in and False is returned.
        If dr = Windows.Forms.DialogResult.OK Then
            labelDialogResult = ld.getLabelDialogResult
            Return True
        End If
        Return False
    End Function


End Class
End Namespace
