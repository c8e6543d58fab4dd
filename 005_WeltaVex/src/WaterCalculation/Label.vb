' Writes data labels for one pipe system onto a layer chosen for that system, and string
' comparisons here are case-insensitive. createLabel asks for label settings, clears the layer,
' then scans the drawing's entities. Each unlabelled, non-arc ILabelable of the system is expanded
' by getPipeFullLength into the whole run of connected labelable pipes. One label carrying the
' run's total length is then placed on the longest straight of that run. For rain drainage, roof
' drains are collected during the scan and labelled afterwards from their own properties.
' examinedPipes is shared by both methods, so each pipe is counted in at most one run.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports WeltaVex.Utilities
Imports System.Collections.Generic
Imports WeltaVex.Objects

Namespace WaterCalculation
Friend Class Label

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Holds the handles already counted in a run. It is never cleared, so a second createLabel on
    ''' the same instance skips pipes handled earlier.
    ''' </summary>
    Private examinedPipes As New ArrayList
    Private labelSettings As LabelDialogResult

    Public Sub createLabel(ByVal system__1 As PipeSys, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

        ' The cache is closed on every path: EndCache on cancel and on completion, and AbortCache
        ' when anything throws. The exception is not rethrown.
        WrapperCache.Instance.StartCache(doc)

        Try
            labelSettings = New LabelDialogResult()

            If Query.getQuerySettings(labelSettings, system__1) = False Then
                WrapperCache.Instance.EndCache(doc)
                Exit Sub
            End If

            Dim layer As String = ""
            ' A system not listed here leaves layer empty, so nothing is removed or labelled, but
            ' the cache is still ended.
            Select Case system__1
                Case PipeSys.Cold
                    layer = "_PL_LABEL_CW"
                    WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Blue)
                Case PipeSys.Hot
                    layer = "_PL_LABEL_HW"
                    WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Red)
                Case PipeSys.Soil
                    layer = "_PL_LABEL_SO"
                    WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Green)
                Case PipeSys.HS
                    layer = "_PL_LABEL_HE"
                    WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Red)
                Case PipeSys.RainDrain
                    layer = "_PL_LABEL_RD"
                    WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.Red)
            End Select

            If layer <> "" Then

                ' Existing labels on the layer are removed first, so running the command again
                ' replaces them instead of adding duplicates.
                AcadHelper.RemoveEntities(doc, layer)

                Dim ids As ObjectIdCollection = AcadHelper.GetEntities(doc, "")

                Dim meter As New ProgressMeter
                meter.Start("Csövek adatainak listázása...")
                ' The meter advances only for ILabelable entities, so it may stop short of its
                ' limit.
                meter.SetLimit(ids.Count)

                Dim dict As New Dictionary(Of Wrapper, ObjectId)

                For Each objID As ObjectId In ids
                    Dim entityWrapper As Wrapper = WrapperCache.Instance.Retrieve(doc, objID, False)

                    ' Ha RoofDrain, előkészítés SDR_célvonalhoz
                    If system__1 = PipeSys.RainDrain AndAlso TypeOf entityWrapper Is RoofDrain Then
                        dict.Add(entityWrapper, objID)
                    End If

                    If TypeOf entityWrapper Is ILabelable Then
                        Dim wr As ILabelable = DirectCast(entityWrapper, ILabelable)

                        If wr IsNot Nothing Then
                            ' Besides an exact match, the raw system value 3 is accepted for HS
                            ' and 4 for Hot.
                            If wr.System = system__1 OrElse (wr.System = 3 AndAlso (system__1 = PipeSys.HS)) OrElse (wr.System = 4 AndAlso system__1 = PipeSys.Hot) Then
                                If Not wr.Arc AndAlso examinedPipes.IndexOf(wr.Get_Handle_I) = -1 Then
                                    'ha a teljes távolságot vesszük, akkor bejárjuk fixholdón átmenve

                                    Dim longpipe As ILabelable = wr
                                    ' longpipe starts as this pipe and is replaced by the longest
                                    ' straight in the run. For example, a 3000 pipe joined to a
                                    ' 400 pipe gives dist 3400, and the label goes on the 3000
                                    ' pipe.
                                    Dim dist As Double = getPipeFullLength(wr, doc, longpipe)

                                    ' Kis és 1mm-nél rövidebbeket kihagyjuk
                                    If dist < 500 AndAlso Not wr.System = PipeSys.RainDrain Then
                                        Continue For
                                    End If
                                    If dist < 1 Then
                                        Continue For
                                    End If

                                    Using dbo As DBObject = WrapperCache.Instance.GetDBObject(doc, longpipe.Get_Handle_I)
                                        ' Only a Line gets a label; if the longest pipe is another
                                        ' entity type, the run stays counted but unlabelled.
                                        If Not dbo Is Nothing AndAlso TypeOf dbo Is Line Then
                                            Dim datastr As String = String.Empty
                                            Dim count As Integer = 0
                                            Query.getDataStringFromSelectedObject(doc, dbo.ObjectId, datastr, labelSettings, count, dist)
                                            AcadHelper.CreateLabel(layer, doc, dbo.ObjectId, datastr, Nothing, labelSettings.TextSize, labelSettings.Diameter)
                                        End If
                                    End Using
                                End If
                            End If

                            meter.MeterProgress()
                            System.Windows.Forms.Application.DoEvents()
                        End If

                    End If

                Next

                ' Ha RoofDrain, cellvonak feliratozása
                If system__1 = PipeSys.RainDrain Then

                    For Each drainWrapper As Wrapper In dict.Keys
                        Dim rd As RoofDrain = DirectCast(drainWrapper, RoofDrain)
                        Dim datastr As String = String.Empty
                        If labelSettings.RDName Then
                            datastr &= rd.RoofDrainName
                        End If
                        If labelSettings.RDNumber Then
                            ' Each field after the name is prefixed with a line feed even when
                            ' nothing comes before it, so a label without the name starts with an
                            ' empty line.
                            datastr &= vbLf
                            datastr &= rd.Number.ToString
                        End If
                        If labelSettings.RDRainflow Then
                            datastr &= vbLf
                            datastr &= Math.Round((rd.RainFlow), 2).ToString & " l/s"
                        End If
                        If labelSettings.RDRunoff Then
                            ' A failure while reading the runoff is swallowed, and the line feed
                            ' already appended stays in the text.
                            Try
                                datastr &= vbLf
                                datastr &= Math.Round(rd.RoofObject.Runoff, 2).ToString
                            Catch ex As System.Exception

                            End Try

                        End If
                        ' A drain with every field switched off gets no label.
                        If Not String.IsNullOrEmpty(datastr) Then
                            AcadHelper.CreateLabel(layer, doc, dict(drainWrapper), datastr, Nothing, labelSettings.TextSize, labelSettings.Diameter)
                        End If

                    Next


                End If

                meter.Stop()

            End If
            WrapperCache.Instance.EndCache(doc)

        Catch
            WrapperCache.Instance.AbortCache(doc)

        End Try
    End Sub

    ''' <summary>
    ''' Walks connected ILabelable elements depth-first with an explicit stack, sums their lengths
    ''' and returns the longest non-arc one through longPipe. Each handle is marked when popped and
    ''' skipped if already marked, so branches and loops count each pipe once. Neighbours that are
    ''' not ILabelable are never pushed, so the run ends at them.
    ''' </summary>
    Private Function getPipeFullLength(ByVal Iwrapper As ILabelable, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef longPipe As ILabelable) As Double
        getPipeFullLength = 0
        Dim pending As New Stack
        Dim currentIW As ILabelable
        Dim currentHandle As Handle

        pending.Push(Iwrapper.Get_Handle_I)

        While pending.Count > 0
            currentHandle = pending.Pop()
            If examinedPipes.IndexOf(currentHandle) <> -1 Then
                Continue While
            End If
            currentIW = DirectCast(WrapperCache.Instance.Retrieve(doc, currentHandle, False), ILabelable)

            getPipeFullLength += currentIW.Length
            examinedPipes.Add(currentIW.Get_Handle_I)

            ' Only a strictly longer straight replaces the current candidate, so on a tie the
            ' earlier one is kept.
            If currentIW.Arc = False AndAlso longPipe.Length < currentIW.Length Then
                longPipe = currentIW
            End If

            Dim currentList As List(Of PipeSystemConnection) = currentIW.Get_Conns_I
            For ix As Integer = 0 To currentIW.ConnectionCount_I - 1
                If examinedPipes.IndexOf(currentList(ix).Connected) = -1 Then
                    Dim targetIW As Wrapper = WrapperCache.Instance.Retrieve(doc, currentList(ix).Connected, False)

                    If TypeOf targetIW Is ILabelable Then
                        Dim ilabeleable As ILabelable = TryCast(targetIW, ILabelable)
                        If Not ilabeleable Is Nothing Then
                            pending.Push(ilabeleable.Get_Handle_I)
                        End If
                    End If
                End If
            Next
        End While
    End Function


End Class
End Namespace
