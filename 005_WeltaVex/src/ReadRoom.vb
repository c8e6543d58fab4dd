' Windows form that reads rooms from an XML file into a grid and places or updates matching room
' objects in the active AutoCAD drawing. Button1_Click first records which rooms the drawing
' already holds, by source file and item ID (GeneratedRoomList). It then streams the XML, filling
' a shared row buffer for each room element and grouping the added rows by item path (AddToList,
' AddToDict). DataGridView_Requery then rebuilds the grid as a bold header row per group followed
' by that group's rows. Clicking a row's button either places the room after splitting its name
' and showing a correction dialog, or asks DrawingManager to update an existing room. Option
' Compare Text makes = and <> on strings in this file case-insensitive, including element names
' and button captions.
Option Compare Text
Imports System.Xml
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports WeltaVex.Drawing
Public Class ReadRoom
    ''' <summary>
    ''' rowlength is the number of data columns and also the index of the button column; VB array
    ''' bounds are inclusive, so row has 11 slots, 0-9 for data and 10 for the button caption.
    ''' </summary>
    Dim rowlength As Integer = 10
    ''' <summary>
    ''' Buffer reused for every room: cleared when a WinWatt32Room starts and passed to Rows.Add
    ''' when it ends.
    ''' </summary>
    Dim row(rowlength) As String

    ''' <summary>
    ''' Filled in parallel by GeneratedRoomList: index i of both lists describes the same drawing
    ''' room (source file, source item ID).
    ''' </summary>
    Dim generatedrooms_path As New ArrayList
    Dim generatedrooms_id As New ArrayList
    ''' <summary>
    ''' Set by the contour question on a placement click and passed to both placement and update
    ''' calls; it keeps its last value between clicks and is False before the first placement.
    ''' </summary>
    Dim areaseld As Boolean = False
    Private Sub ReadRoom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Helyiségek beolvasása"
        Button1.Text = "XML fájl beolvasása"

        ' Captions for data columns 0-9, in the order Button1_Click fills them (mostly column =
        ' actID - 1).
        Me.DataGridView1.Columns(0).HeaderText = "Név"
        Me.DataGridView1.Columns(1).HeaderText = "Terület (m²)"
        Me.DataGridView1.Columns(2).HeaderText = "Magasság (m)"
        Me.DataGridView1.Columns(3).HeaderText = "Funkció"
        Me.DataGridView1.Columns(4).HeaderText = "Hőszükséglet (W)"
        Me.DataGridView1.Columns(5).HeaderText = "Téli belső hőmérséklet (°C)"
        Me.DataGridView1.Columns(6).HeaderText = "Hőterhelés (W)"
        Me.DataGridView1.Columns(7).HeaderText = "Nyári belső hőmérséklet (°C)"
        Me.DataGridView1.Columns(8).HeaderText = "Légcsere /óra"
        Me.DataGridView1.Columns(9).HeaderText = "Téli külső hőmérséklet (°C)"

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.OpenFileDialog1.DefaultExt = ".xml"
        Me.OpenFileDialog1.Filter = "XML documents (.xml)|*.xml"
        Me.OpenFileDialog1.FileName = ""

        ' Rows are cleared before the dialog opens, so cancelling also empties the grid before the
        ' rebuild at the end.
        Me.DataGridView1.Rows.Clear()

        ' On cancel FileName stays the empty string set above, which the second test catches; And
        ' evaluates both sides.
        If DialogResult.OK = Me.OpenFileDialog1.ShowDialog() And Not Me.OpenFileDialog1.FileName.Equals("") Then
            Cursor.Current = Cursors.WaitCursor

            Dim actpath As String = ""

            ' kialakítunk egy typeid-t és rowtagid szurokhoz
            areatype_id = New Dictionary(Of String, List(Of DataGridViewRow))
            areatypes = New List(Of String)
            id_index = New Dictionary(Of String, Integer)
            ' Snapshot of rooms already in the drawing, taken once before parsing so roomexists
            ' can mark rows as existing.
            Me.GeneratedRoomList()

            Me.Label1.Text = Me.OpenFileDialog1.FileName
            ' actID is a small state machine: 1-12 sends the next text to row(actID - 1), 100 and
            ' 10000 send it to the room ID and item path, and 15, 30, 40 and 12345 are waiting
            ' states whose own text is ignored and that only enable a nested element; 0 or -1
            ' means idle.
            Dim actID As Integer = -1
            ' Element depth relative to the current room: 1 on WinWatt32Room, 2 for its children,
            ' 3 for grandchildren, 4 below, 0 outside any room.
            Dim HeatingData As Integer = 0
            Dim rowtagid As String = ""
            Dim isnametype As Integer = -1
            ' 1 while a Heating marked yes awaits its Power, 0 when heating is not yes, -1 after
            ' Power or once Cooling starts; Temp, OutsideTemp and Filtration are read only at 0 or
            ' 1, so inside a yes block they must come before Power.
            Dim ishestype As Integer = -1
            Dim iscoolingtype As Integer = -1
            ' Largest integer cooling Value of the current room; -1 means none was read, and it is
            ' reset after each room.
            Dim maxhutes As Integer = -1
            Dim coolingNode As Integer = 0
            Using reader As XmlTextReader = New XmlTextReader(Me.OpenFileDialog1.FileName)
                ' With no resolver, external resources such as a DTD are not fetched while
                ' reading.
                reader.XmlResolver = Nothing
                While reader.Read()
                    Select Case reader.NodeType
                        Case XmlNodeType.Element 'Display beginning of element.
                            If reader.Name = "WinWatt32Room" Then ' helyiség kezdete
                                ' Clears slots 0-9 only; slot 10 is written when the room ends.
                                For ii As Integer = 0 To rowlength - 1
                                    row(ii) = ""
                                    rowtagid = ""
                                Next
                                HeatingData = 1
                            Else
                                ' Depth grows only inside a room, so elements outside
                                ' WinWatt32Room leave it at 0.
                                If HeatingData > 0 Then HeatingData += 1
                            End If
                            If reader.Name = "ItemHeader" And HeatingData = 2 Then ' név mező előtti elem
                                actID = 15
                            End If
                            ' ItemName counts only directly after ItemHeader set 15, e.g.
                            ' WinWatt32Room > ItemHeader > ItemName puts its text in row(0);
                            ' isnametype then enables ItemPath and ID at the same depth.
                            If reader.Name = "ItemName" And HeatingData = 3 And actID = 15 Then ' név mező
                                actID = 1
                                isnametype = 1
                            End If
                            If reader.Name = "ItemPath" And HeatingData = 3 And isnametype = 1 Then ' név mező
                                actID = 10000
                            End If
                            ' ID ends the name block, so an ItemPath that follows it is not read.
                            If reader.Name = "ID" And HeatingData = 3 And isnametype = 1 Then ' name-id
                                actID = 100
                                isnametype = -1
                            End If

                            If reader.Name = "Area" And HeatingData = 2 Then ' terület
                                actID = 2
                            End If
                            If reader.Name = "Height" And HeatingData = 2 Then 'magasság
                                actID = 3
                            End If
                            If reader.Name = "Heating" And HeatingData = 2 Then 'fűtési adatok
                                actID = 30
                                ishestype = 0
                                Try
                                    ' GetAttribute(0) throws when the element has no attributes;
                                    ' the empty Catch then leaves ishestype at 0, so heating
                                    ' temperatures are still read but Power is not.
                                    If reader.GetAttribute(0) = "yes" Then
                                        ishestype = 1
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            If reader.Name = "Power" And HeatingData = 3 And ishestype = 1 Then 'günetkeknek hőszükséglet
                                actID = 5
                                ishestype = -1
                            End If
                            ' A Temp under Cooling never matches here because Cooling set
                            ' ishestype to -1, which leaves actID at 40 for the cooling Temp check
                            ' further down.
                            If reader.Name = "Temp" And HeatingData = 3 And ishestype > -1 Then 'fűtési hőmérséklet
                                actID = 6
                            End If

                            If reader.Name = "OutsideTemp" And HeatingData = 3 And ishestype > -1 Then 'fűtési hőmérséklet
                                actID = 10
                            End If

                            ' Filtration only arms 12345; the air-change number is the text of its
                            ' AirChangeFact child one level deeper, stored in column 8.
                            If reader.Name = "Filtration" And HeatingData = 3 And ishestype > -1 Then 'légcsere
                                actID = 12345
                            End If
                            If reader.Name = "AirChangeFact" And HeatingData = 4 And actID = 12345 Then 'légcsere
                                actID = 9
                            End If

                            If reader.Name = "Function" And HeatingData = 2 Then 'funkció
                                actID = 4
                            End If

                            If reader.Name = "Cooling" And HeatingData = 2 Then 'hütési adatok
                                actID = 40
                                iscoolingtype = 0
                                ' Clearing ishestype stops a Temp inside Cooling from being taken
                                ' as the heating temperature.
                                ishestype = -1
                                Try
                                    If reader.GetAttribute(0) = "yes" Then
                                        iscoolingtype = 1
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            ' Each Value four levels deep in a cooling block marked yes flags the
                            ' next text as a candidate for maxhutes.
                            If reader.Name = "Value" And actID = 40 And HeatingData = 4 And iscoolingtype = 1 Then 'gethutesi valódi érték 
                                coolingNode = 1
                            End If
                            ' The cooling Temp goes to column 7; the text branch then restores
                            ' actID to 40 so later Value elements still count.
                            If reader.Name = "Temp" And actID = 40 And HeatingData = 3 And iscoolingtype = 1 Then 'günthulteni hütési hői valódi érték 
                                actID = 8
                            End If

                            ' An empty element has no end tag, so its depth step is undone here;
                            ' depth 1, the room itself, is never lowered.
                            If reader.IsEmptyElement And HeatingData > 1 Then HeatingData -= 1
                        Case XmlNodeType.Text 'Display the text in each element.
                            ' Only values 1 to 12 are column slots; the waiting states fall
                            ' through, so their text is discarded.
                            If actID > 0 And actID < 13 Then
                                row(actID - 1) = reader.Value
                                If actID = 8 Then 'günthutesi hőmérs hely záto értéke 8 ->40
                                    actID = 40
                                Else
                                    actID = 0
                                End If

                            ElseIf actID = 100 Then 'room id
                                rowtagid = reader.Value
                                actID = 0
                            ElseIf actID = 10000 Then
                                ' The item path becomes this room's group key and is registered as
                                ' a group name at once.
                                actpath = reader.Value
                                AddToList(actpath)
                                actID = 0
                            ElseIf coolingNode = 1 Then 'ezek az értékek nyári profíl hülteni értékek, ezek maxaál lesznek tekintve (autocad csak egyet képes listázni)
                                Try
                                    ' Non-integer text makes CInt throw and the empty Catch skips
                                    ' it; Values 1200, abc, 1500 give maxhutes 1500.
                                    If CInt(reader.Value) > maxhutes Then
                                        maxhutes = CInt(reader.Value)
                                    End If
                                Catch ex As Exception
                                End Try
                                coolingNode = 0

                            End If
                        Case XmlNodeType.EndElement 'Display the end of the element.
                            If reader.Name = "WinWatt32Room" Then
                                row(rowlength) = "Lehelyez" 'a következő lépés, a cellasorok generálása : a lehelyezés feladatsora 
                                ' The cooling maximum fills column 6, the heat-load column; no tag
                                ' sets that slot otherwise, so it stays empty.
                                If maxhutes > -1 Then
                                    row(6) = maxhutes.ToString
                                End If
                                maxhutes = -1
                                ' Rows.Add takes the 11 buffer values as cells; the Tag keeps the
                                ' room ID later passed to the placement and update calls.
                                Dim ind As Integer = Me.DataGridView1.Rows.Add(row)
                                Me.DataGridView1.Rows(ind).Tag = rowtagid
                                ' Matches on the chosen file path and the room ID,
                                ' case-insensitively.
                                If Me.roomexists(OpenFileDialog1.FileName, rowtagid) Then
                                    Me.DataGridView1.Rows(ind).DefaultCellStyle.BackColor = Color.LightGreen 'jelöli, ha már létezik 
                                    Me.DataGridView1.Rows(ind).Cells(rowlength).Value = "Frissít" ' itt módosítja a gomb szövegét, hogy a létező szoba, frissíteni fogja az adott szitutációhoz képest
                                End If

                                HeatingData = 0
                                Try
                                    ' Dictionary.Add throws on a repeated room ID; the handler
                                    ' reports it and leaves, so DataGridView_Requery is skipped
                                    ' and the grid keeps flat, ungrouped rows.
                                    id_index.Add(rowtagid, ind)
                                Catch ex As Exception
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show("Hibás XML! Azonos azonosítójú helyiségek!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End Try

                                ' A room without an ItemPath is grouped under the empty string.
                                Me.AddToDict(actpath, rowtagid)
                                actpath = ""
                            Else

                                ' Nested end tags step the depth back so sibling elements compare
                                ' against the right level.
                                If HeatingData > 1 Then HeatingData -= 1

                            End If


                    End Select
                End While
            End Using
            Me.Show()
            Me.Focus()
        Else
            Me.Label1.Text = ""
        End If
        ' Runs on both paths; before any file is loaded the group fields are Nothing, and the Try
        ' inside the rebuild catches that.
        DataGridView_Requery()
        DataGridView1.ClearSelection()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        Dim GridView = CType(sender, DataGridView)
        ' Only button-column clicks on data rows act; group header rows have no value in the
        ' button cell and are stopped by the Nothing check.
        If TypeOf GridView.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
            If e.RowIndex >= 0 Then
                If GridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing Then
                    ' Any caption other than Lehelyez, including Frissít, takes the update branch.
                    If GridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString = "Lehelyez" Then ' ha az oszlop button (és ezért sitirozott módon lehelyezés) vagy frissítés

                        Me.Hide() ' rejtse el magát a ch_form-ja

                        Dim isfail As Integer = 0
                        ' Any answer but Yes sets areaseld to True.
                        If MessageBox.Show("Kívánja megadni a helyiség kontúrját?", "WeltaVex", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                            areaseld = True
                        Else
                            areaseld = False
                        End If
                        If GridView.Rows(e.RowIndex).Cells(0).Value Is Nothing Then
                            GridView.Rows(e.RowIndex).Cells(0).Value = ""
                        End If
                        Dim roomname As String = GridView.Rows(e.RowIndex).Cells(0).Value.ToString


                        ' A leading integer before the first space becomes the room number: "12
                        ' Konyha" gives "12" and "Konyha"; "A1 Konyha" makes CInt throw, so the
                        ' number stays empty and the name unchanged.
                        Dim ii As Integer = roomname.IndexOf(" ")
                        Dim roomnumber As String = ""
                        If ii > 0 Then ' van szóköz
                            Try
                                roomnumber = CInt(roomname.Substring(0, ii))
                                roomname = roomname.Substring(ii + 1)
                            Catch ex As Exception

                            End Try

                        Else ' nincs szó köz
                            ' Without a space (or with one at position 0) a dot splits instead:
                            ' "3.Fürdő" gives "3" and "Fürdő"; with no dot Substring throws and
                            ' nothing changes.
                            ii = roomname.IndexOf(".")
                            Try
                                roomnumber = CInt(roomname.Substring(0, ii))
                                roomname = roomname.Substring(ii + 1)
                            Catch ex As Exception
                            End Try

                        End If
                        Dim rcor As New RoomDataCorrect
                        rcor.RoomDataCorrect_RoomNumber = roomnumber
                        rcor.RoomDataCorrect_RoomName = roomname
                        ' initialize runs after the number and name are set.
                        rcor.initialize()
                        ' esetleges roomtype beállítása
                        Dim rtid As Integer = 0
                        If GridView.Rows(e.RowIndex).Cells(3).Value IsNot Nothing AndAlso Not GridView.Rows(e.RowIndex).Cells(3).Value.ToString = "" Then
                            Dim word As String = GridView.Rows(e.RowIndex).Cells(3).Value.ToString
                            rcor.RoomDataCorrect_WWRoomType = word
                            Try
                                ' A failed lookup leaves rtid at 0, and a negative result is
                                ' mapped to 0 below.
                                rtid = DrawingManager.RoomTypeFromDatabase(word)
                            Catch ex As Exception

                            End Try
                        End If
                        If rtid > -1 Then
                            rcor.RoomDataCorrect_RoomType = rtid
                        Else
                            rcor.RoomDataCorrect_RoomType = 0
                        End If
                        ' Drawing happens only if the correction dialog returns OK, using its
                        ' edited values with the row Tag (room ID) and Label1 text (source file
                        ' path).
                        If VersionShift.ShowModal(rcor, True) = Windows.Forms.DialogResult.OK Then
                            DrawingManager.Instance.DrawRoomWW_NotPoly(GridView.Rows(e.RowIndex).Tag.ToString, Me.Label1.Text, GridView.Rows(e.RowIndex), areaseld, rcor.RoomDataCorrect_RoomNumber, rcor.RoomDataCorrect_RoomName, rcor.RoomDataCorrect_RoomType, rcor.RoomDataCorrect_FloorTemperature, isfail)
                        End If
                        Me.Show() ' mutassa ismét magát a ch_form-ja
                        GridView.ClearSelection()
                        GridView.Rows(e.RowIndex).Selected = True

                        ' isfail of 1 after drawing switches the caption to Frissít, so the next
                        ' click on this row takes the update branch.
                        If isfail = 1 Then
                            GridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "Frissít"
                        End If

                    Else ' ha frissítés...
                        Dim isfail As Integer = 0
                        ' Uses areaseld from the last placement click; in this branch isfail of 1
                        ' is reported as success.
                        DrawingManager.Instance.EditRoomWW(GridView.Rows(e.RowIndex).Tag.ToString, Me.Label1.Text, GridView.Rows(e.RowIndex), areaseld, isfail)
                        If isfail = 1 Then
                            MessageBox.Show("A módosítás megtörtént", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("A módosítás nem sikerült teljesen", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                End If

            End If

        End If
    End Sub

    ' Egy arraylist struktúrában tárolja azokat a sorokat melyekhez már tartozik generált elem, ha megszűnt az annak a módosult forrás edonek megfelelő más sort tartalmazhat a gridview.
    Private Sub GeneratedRoomList()
        ' Both lists are cleared together so their indices stay paired.
        generatedrooms_path.Clear()
        generatedrooms_id.Clear()

        Dim ad = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim entities = AcadHelper.GetEntities(ad, "")
        Dim roomId As ObjectId
        For Each roomId In entities
            ' The wrapper cache is opened and closed around each entity.
            Objects.WrapperCache.Instance.StartCache(ad)
            Dim tmpWrp As Objects.Wrapper
            tmpWrp = Objects.WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, roomId, False)
            ' GetType Is is an exact type test, so subclasses of Room are not collected.
            If Not tmpWrp Is Nothing AndAlso tmpWrp.GetType Is GetType(Objects.Room) Then ' a bázisgyűjtemény tartalmaz már erről az elemről képet
                Dim room As Objects.Room = CType(tmpWrp, Objects.Room)
                Me.generatedrooms_path.Add(room.WWSourceFile)
                Me.generatedrooms_id.Add(room.WWSourceItemID)
            End If
            Objects.WrapperCache.Instance.EndCache(ad)
        Next

    End Sub

    ' this function use for to decide there is a generated room or not from following 
    Private Function roomexists(ByVal path As String, ByVal tag As String) As Boolean
        ' Linear scan over the pairs; pairs with a Nothing path or ID are skipped, and it returns
        ' True on the first pair that matches both.
        For ii As Integer = 0 To Me.generatedrooms_path.Count - 1
            If Not Me.generatedrooms_path.Item(ii) Is Nothing AndAlso Not Me.generatedrooms_id.Item(ii) Is Nothing Then
                If path = Me.generatedrooms_path.Item(ii).ToString Then
                    If tag = Me.generatedrooms_id.Item(ii).ToString Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function


    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
    End Sub

    Private Sub DataGridView1_Click(sender As Object, e As EventArgs) Handles DataGridView1.Click

    End Sub
    ' Tartalmazza, hogy melyik sorhoz milyen azonosító és path tartozik, történt hivatkozás már korábban
    Dim areatypes As List(Of String) ' tartalmazza az összes nem üres areatype-t
    ''' <summary>
    ''' Maps each group name to its rows in file order; filled by AddToDict.
    ''' </summary>
    Dim areatype_id As Dictionary(Of String, List(Of DataGridViewRow))
    ''' <summary>
    ''' Room ID to grid index at parse time; AddToDict uses it to find the row, and its Add rejects
    ''' duplicate IDs. Indices no longer match after DataGridView_Requery reorders the rows.
    ''' </summary>
    Dim id_index As Dictionary(Of String, Integer)
    Private Sub AddToList(ByVal val As String)

        ' List.Contains uses ordinal equality, so paths differing only in case form separate
        ' groups despite Option Compare Text.
        If Not areatypes.Contains(val) Then
            areatypes.Add(val)

        End If
    End Sub

    Private Sub AddToDict(ByVal val As String, ByVal id As String)
        ' paramétereknek feltétel nélkül hozzáadunk
        If val = "" Then
            AddToList(val)
        End If

        If Not areatype_id.ContainsKey(val) Then
            areatype_id.Add(val, New List(Of DataGridViewRow))

        End If
        ' The row is found through id_index, filled just before this call.
        areatype_id(val).Add(Me.DataGridView1.Rows(id_index(id)))
    End Sub

    Private Sub DataGridView_Requery()
        Dim isfail As Integer = 0
        ' j outdatagrid
        Me.DataGridView1.Rows.Clear()
        Dim row As Integer
        Try
            ' One read-only bold header per group in first-seen order, then its rows: rooms with
            ' paths A, "", A give header A, rooms 1 and 3, header "", room 2.
            For ii As Integer = 0 To Me.areatypes.Count - 1
                ' előbb hozzáadok egy sort
                row = Me.DataGridView1.Rows.Add(New Object(0) {Me.areatypes.Item(ii)}) ' hozzáad névadással a főcsoporthoz, ami lehet "" azaz üres string is, ez mindig külön lesz
                Me.DataGridView1.Rows(row).ReadOnly = True
                Me.DataGridView1.Rows(row).DefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)

                ' Left padding is applied to the header's button cell.
                Me.DataGridView1.Rows(row).Cells(Me.rowlength).Style.Padding = New Padding(100, 0, 0, 0)
                For jj As Integer = 0 To areatype_id.Item(Me.areatypes.Item(ii)).Count - 1
                    ' Re-adds the row objects collected during parsing under their group header.
                    row = Me.DataGridView1.Rows.Add(Me.areatype_id.Item(Me.areatypes.Item(ii)).Item(jj))
                Next
            Next
        Catch ex As Exception
            ' Any exception ends the rebuild and leaves the rows added so far.
            isfail = 1
        End Try

    End Sub
End Class
