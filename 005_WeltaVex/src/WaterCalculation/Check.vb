' Checks the drawing's pipe network for open connection points that belong to the selected system,
' then runs the item collection and reports any problems. checkObjects walks every entity from the
' document and marks each unconnected point with doc.showError. It records the owning files once
' each in a table. If a system 6 or 7 pipe has an open end under HS, the collection step is
' skipped. Otherwise the ByRef counters and name strings are filled by Collect.collectItems. A
' message box listing the affected file names follows whenever any open connection was found.
Imports System.Windows.Forms
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan

Namespace WaterCalculation
Public Class Check

    Public Sub checkObjects(ByVal prj As Project, ByVal system As PipeSys, ByVal doc As DocumentReplacer, ByRef pccount As Integer, ByRef retval As Integer, ByRef actualpc As Integer, ByRef docnames As String, ByRef volthiba As Integer, ByRef volthiba_nemleallas As Integer, ByRef docnames_nemleallas As String, Optional ByVal mode As Integer = 0)
        Cursor.Current = Cursors.WaitCursor
        Dim pcorras As Boolean = False
        Dim vezetekhiba As Boolean = False
        ' Keyed by document, so each file appears once in the final message however many of its
        ' points are open; the value is the document's name.
        Dim hibasfajlok As New Hashtable

        Dim items = doc.getEntitiesOnLayer("")
        'A vezetékek csatlakozásának ellenörzése
        Dim docnames_vissza As New List(Of String)
        ' Each returned entity must be a PipeSystemReplacer; the For Each cast fails at run time
        ' on any other type.
        For Each item As PipeSystemReplacer In items
            If Not docnames_vissza.Contains(item.Doc.Name) Then
                docnames_vissza.Add(item.Doc.Name)
            End If

            Dim data As PipeSystemReplacer = item

            For Each connection As ConnectionReplacer In item.Connections
                Dim conn = connection.Connection
                ' Only points whose Connected value is 0 are treated as open; all others are
                ' ignored.
                If conn.Connected.Value = 0 Then
                    ' Equipment connections are filtered by the connection's own system. Other
                    ' open points use the system of the owning fitting or pipe. Owners of any
                    ' other type are not reported.
                    If TypeOf conn Is EquipmentConnection Then
                        Dim eqconnfit = CType(conn, EquipmentConnection)
                        ' System value 3 is accepted as matching when HS is being checked.
                        If eqconnfit.System = system Or (eqconnfit.System = 3 And system = PipeSys.HS) Then
                            If Not hibasfajlok.ContainsKey(item.Doc) Then
                                hibasfajlok.Add(item.Doc, item.Doc.Name)
                            End If
                            doc.showError(data, conn.Point, "Nincs csatlakoztatva egy objektum!")
                            pcorras = True
                        End If
                    ElseIf TypeOf (data.PipeSystem) Is Fitting Then
                        If (CType(data.PipeSystem, Fitting).System = system Or (CType(data.PipeSystem, Fitting).System = 3 And system = PipeSys.HS)) Then
                            If Not hibasfajlok.ContainsKey(item.Doc) Then
                                hibasfajlok.Add(item.Doc, item.Doc.Name)
                            End If
                            doc.showError(data, conn.Point, "Nincs csatlakoztatva egy objektum!")
                            pcorras = True

                        End If
                    ElseIf TypeOf (data.PipeSystem) Is Pipe Then
                        ' Pipes of system 3 also count as HS; those of system 6 or 7 are reported by
                        ' the block below.
                        If ((CType(data.PipeSystem, Pipe).System = system Or (CType(data.PipeSystem, Pipe).System = 3) And system = PipeSys.HS) And Not ((CType(data.PipeSystem, Pipe).System = 7 Or (CType(data.PipeSystem, Pipe).System = 6)) And system = PipeSys.HS)) Then
                            If Not hibasfajlok.ContainsKey(item.Doc) Then
                                hibasfajlok.Add(item.Doc, item.Doc.Name)
                            End If
                            doc.showError(data, conn.Point, "Nincs csatlakoztatva egy objektum!")
                            pcorras = True
                        End If
                        ' This error also sets vezetekhiba, which prevents collectItems from
                        ' running below.
                        If ((CType(data.PipeSystem, Pipe).System = 7 Or (CType(data.PipeSystem, Pipe).System = 6)) And system = PipeSys.HS) Then
                            If Not hibasfajlok.ContainsKey(item.Doc) Then
                                hibasfajlok.Add(item.Doc, item.Doc.Name)
                            End If
                            doc.showError(data, conn.Point, "Nincs csatlakoztatva egy objektum!")
                            vezetekhiba = True
                            pcorras = True

                        End If


                    End If
                End If
            Next
        Next

        ' Other unconnected points still let collection run, so the counters are filled and the
        ' error box appears afterwards.
        If Not vezetekhiba Then
            Dim coll As New Collect()
            coll.collectItems(prj, doc, system, pccount, retval, actualpc, docnames, volthiba, volthiba_nemleallas, docnames_nemleallas, mode)
        End If

        If pcorras Then
            Dim merge As String = ""
            For Each key As Object In hibasfajlok.Keys
                Dim ertek As String = hibasfajlok(key).ToString
                ' Reduces a full file name to its last path segment, for example "dir\plan.dwg"
                ' becomes "plan.dwg".
                If ertek.Contains("\") Then
                    ertek = ertek.Substring(ertek.LastIndexOf("\") + 1)
                End If
                ' Prefixing vbLf puts each file name on its own line under the message header.
                merge &= vbLf & ertek
            Next
            Cursor.Current = Cursors.Default
            MessageBox.Show("Objektumok csatlakozás nélkül. Kérem ellenőrizze:" & merge, "Ellenőrzés hiba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
End Namespace
