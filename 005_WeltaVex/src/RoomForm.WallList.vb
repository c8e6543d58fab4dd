' Provides the walls and openings tab of the room dialog. Initialize fills the lookup combo boxes
' and restores the room values, taken from the project or from saved settings. The handlers then
' keep the m_Walls dictionary, each wall's m_Openings dictionary and the two list views in step.
' Each row stores its dictionary key in Tag and shows a consecutive number in column 0, so the
' handlers look records up by Tag rather than by row position. Selecting a row loads that record
' into the editor controls while m_Updating is raised; the combo and text handlers run only when
' it is lowered, writing edits back into the selected record and refreshing its row. Adding a
' record is refused until the currently selected one passes CheckWall or CheckOpening.
Option Compare Text
Imports System.Collections.Generic
Imports WeltaVex.FormSupport
Imports WeltaVex.Database
Imports WeltaVex.ProjectMan
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Microsoft.VisualBasic

Partial Public Class RoomForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The combos are filled before any saved value is restored. SelectWall(-1) then starts the
    ''' dialog with no wall loaded and the wall and opening editors disabled.
    ''' </summary>
    Public Sub Initialize()
        ' Joins the user's laminated structures to their type rows (type to id) so that each row
        ' also carries walltype. The single table t feeds three combos, each filtered by walltype.
        Dim t As Database.DataSet = DatabaseSupport.Join(DatabaseManager.Instance.UserTable("laminatedstructures"), "type", {"*"}, DatabaseManager.Instance("laminatedstructuretype"), "id", New String() {"walltype"}, Nothing, Nothing)
        ' Floor and roof combos list only structures whose walltype is 0.
        FormSupport.FillComboBox(FloorComboBox, t, "id", "", "name", False, "", "walltype", {0}, "", True)
        FormSupport.FillComboBox(RoofComboBox, t, "id", "", "name", False, "", "walltype", {0}, "", True)
        FormSupport.FillComboBox(FiltrationComboBox, DatabaseManager.Instance("roomfiltration"), "id", Nothing, "name", True)
        ' Only rows with walltype 1 or 2 are offered as wall structures.
        FormSupport.FillComboBox(LaminatedComboBox, t, "id", "", "name", False, "", "walltype", {1, 2}, "", True)
        FormSupport.FillComboBox(SitingComboBox, DatabaseManager.Instance("siting"), "id", Nothing, "name", True)
        FormSupport.FillComboBox(TypeComboBox, DatabaseManager.Instance("roomtype"), "id", Nothing, "name", True)

        WallRemoveButton.Enabled = False
        OpeningRemoveButton.Enabled = False
        Me.SelectWall(-1)


        ' With a project open, outer temperature and room height come from the project and fall
        ' back to the saved values. Without a project, a saved value is applied only when it is
        ' positive; otherwise the control keeps its current value.
        If ProjectManager.Instance.Project IsNot Nothing Then
            Dim prop As Object = ProjectManager.Instance.Project.GetProperty("WinterTemperature")
            If prop IsNot Nothing Then
                OuterTemperature = CDbl(prop)
            Else
                OuterTemperature = m_SaveOuterTemperature
            End If

            Dim hatchHandle As String = ""
            Dim boundaryHandle As String = ""
            ' Fills hatchHandle and boundaryHandle for the active drawing. An empty hatch handle
            ' leads to the saved height instead of a floor lookup.
            ProjectManager.Instance.Project.GetHandlesOfDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, hatchHandle, boundaryHandle)
            If Not hatchHandle = "" Then
                Dim floor As Project.Floor = ProjectManager.Instance.Project(hatchHandle)
                ' Room height is the floor height minus the slab thickness. For example, a floor
                ' of 3000 with Slab_thickness 300 gives RoomHeight 2700.
                RoomHeight = floor.Height - CInt(ProjectManager.Instance.Project.GetProperty("Slab_thickness"))
            Else
                RoomHeight = m_SaveHeight
            End If
        Else
            If m_SaveOuterTemperature > 0 Then OuterTemperature = m_SaveOuterTemperature
            If m_SaveHeight > 0 Then RoomHeight = m_SaveHeight
        End If
        ' The remaining settings come from the m_Save* fields. Those guarded by > 0 or <> 0 keep
        ' the control's current value when the saved value is zero.
        RoofTemperatureCheckBox.Checked = m_SaveRoofHeating
        FloorTemperatureCheckBox.Checked = m_SaveFloorHeating
        RoofTemperature = m_SaveRoofTemp
        FloorTemperature = m_SaveRoomTemp
        CheckBox_Beside.Checked = m_SaveBesideCheck
        TextBox_Beside.Text = m_SaveBeside
        If m_SaveTemperature > 0 Then Temperature = m_SaveTemperature
        If m_SaveCoolingTemperature > 0 Then CoolingTemp = m_SaveCoolingTemperature
        If m_SaveTimeFactor <> 0 Then TimeFactor = m_SaveTimeFactor
        If m_SaveOtherPower <> 0 Then OtherPower = m_SaveOtherPower
        SunHeatingPower = m_SaveSunHeatinPower
        Floor = m_SaveFloor
        Roof = m_SaveRoof
        Filtration = m_SaveFiltration
        If m_SaveFiltrationValue <> 0 Then FiltrationValue = m_SaveFiltrationValue
        FiltrationPerson = m_SaveFiltrationPerson
        RoomType = m_SaveRoomType
        FontSize = m_SaveFontSize
    End Sub

    ''' <summary>
    ''' Stores the wall under the next m_WallCounter key and appends its row, with the key in Tag.
    ''' Column 0 shows Count - 1, which equals the row index as long as m_Walls and the list view
    ''' hold the same walls. The index is returned so the caller can select the new row.
    ''' </summary>
    Private Function AddWall(w As WallStruct) As Integer
        m_Walls.Add(m_WallCounter, w)
        Dim area As Double = 0
        For Each o As OpeningStruct In w.m_Openings.Values
            ' Opening area in m² from sizes in mm times pieces: 2 pieces of 1000 × 1500 give 2 ×
            ' 1000 × 1500 / 1000000 = 3.0.
            area += o.Piece * o.Width * o.Height / 1000000
        Next
        Dim i As Integer = m_Walls.Count - 1
        ' Column layout relied on by the handlers below: 0 number, 1 structure name, 2 U, 3 siting
        ' text, 4 inner, 5 beside temperature, 6 opening area, 7 floor level, 8 inclination.
        Dim li As New ListViewItem({CStr(i), w.LaminatedName, w.U.ToString, FormSupport.GetValueOfDomain("siting", w.Siting, "", ""), FormSupport.GetBoolValue(w.Inner), w.BesideTemperature, area.ToString, w.FloorLevel.ToString, w.Inclination.ToString})
        li.Tag = m_WallCounter
        ' In this code the counter is only incremented, so a key freed by removal is not handed
        ' out again and Tags stay distinct.
        m_WallCounter += 1
        Me.WallListView.Items.Add(li)
        Return i
    End Function

    ''' <summary>
    ''' Uses the same key-and-number scheme as AddWall. m_OpeningCounter is one form-level counter,
    ''' so opening keys are distinct across all walls, not just within one. The row is appended to
    ''' OpeningListView, so w should be the wall currently shown there.
    ''' </summary>
    Private Function AddOpening(ByRef w As WallStruct, o As OpeningStruct) As Integer
        w.m_Openings.Add(m_OpeningCounter, o)
        Dim i As Integer = w.m_Openings.Count - 1
        ' Opening columns: 0 number, 1 type, 2 width, 3 height, 4 U, 5 pieces.
        Dim li As New ListViewItem({CStr(i), o.OpeningType, o.Width.ToString, o.Height.ToString, o.U.ToString, o.Piece.ToString})
        li.Tag = m_OpeningCounter
        m_OpeningCounter += 1
        Me.OpeningListView.Items.Add(li)
        Return i
    End Function

    ''' <summary>
    ''' Loads the wall whose m_Walls key is idx into the editor; a negative idx disables and clears
    ''' it instead. Callers pass the row Tag, not the row position.
    ''' </summary>
    Private Sub SelectWall(idx As Integer)
        If idx < 0 Then
            LaminatedComboBox.Enabled = False
            LaminatedComboBox.Text = ""
            SitingComboBox.Enabled = False
            SitingComboBox.Text = ""
            CheckBox_Beside.Enabled = False
            CheckBox_Beside.Checked = False
            TextBox_Beside.Text = ""
            TextBox_Beside.Enabled = False
            FloorHeightTextBox.Enabled = False
            ' Floor level 0 and inclination 90 are the same defaults that the add and
            ' structure-change handlers assign.
            FloorHeightTextBox.Text = "0"
            InclinationTextBox.Enabled = False
            InclinationTextBox.Text = "90"
            OpeningAddButton.Enabled = False
            OpeningListView.Items.Clear()
            SelectOpening(Nothing, -1)
        Else
            Dim w As WallStruct = m_Walls(idx)
            LaminatedComboBox.Enabled = True
            ' Laminated -1 marks a wall with no chosen structure. Its stored name is then shown as
            ' plain text in the combo.
            If w.Laminated = -1 Then
                LaminatedComboBox.SelectedIndex = -1
                LaminatedComboBox.Text = w.LaminatedName
            Else
                FormSupport.SetComboValue(LaminatedComboBox, w.Laminated)
            End If
            ' Inner walls take no siting, so the siting combo is locked for them.
            SitingComboBox.Enabled = Not w.Inner
            If w.Siting = -1 Then
                SitingComboBox.SelectedIndex = -1
                SitingComboBox.Text = ""
            Else
                FormSupport.SetComboValue(SitingComboBox, w.Siting)
            End If
            ' Only inner walls use the neighbour fields. A heated neighbour needs no temperature;
            ' otherwise the stored beside temperature is shown, with "-" displayed as empty.
            If w.Inner Then
                CheckBox_Beside.Enabled = True
                CheckBox_Beside.Checked = w.Heated
                If CheckBox_Beside.Checked Then
                    TextBox_Beside.Text = ""
                    TextBox_Beside.Enabled = False
                Else
                    TextBox_Beside.Enabled = True
                    If w.BesideTemperature = "-" Then
                        TextBox_Beside.Text = ""
                    Else
                        TextBox_Beside.Text = w.BesideTemperature
                    End If
                End If
            Else
                CheckBox_Beside.Enabled = False
                CheckBox_Beside.Checked = False
                TextBox_Beside.Text = ""
                TextBox_Beside.Enabled = False
            End If
            ' FloorLevel_ says whether this wall's structure takes a floor level. When it is
            ' False, the box is locked at 0.
            If w.FloorLevel_ Then
                FloorHeightTextBox.Enabled = True
                FloorHeightTextBox.Text = CStr(w.FloorLevel)
            Else
                FloorHeightTextBox.Enabled = False
                FloorHeightTextBox.Text = "0"
            End If
            InclinationTextBox.Enabled = True
            InclinationTextBox.Text = CStr(w.Inclination)
            OpeningAddButton.Enabled = True
            ' The opening list is rebuilt for this wall in dictionary key order, renumbering
            ' column 0 from 0. No opening is selected afterwards.
            OpeningListView.Items.Clear()
            Dim i As Integer = 0
            For Each k As Integer In w.m_Openings.Keys
                Dim o As OpeningStruct = w.m_Openings(k)
                Dim li As New ListViewItem({CStr(i), o.OpeningType, o.Width.ToString, o.Height.ToString, o.U.ToString, o.Piece.ToString})
                li.Tag = k
                OpeningListView.Items.Add(li)
                i += 1
            Next
            SelectOpening(w, -1)
        End If
    End Sub

    ''' <summary>
    ''' Loads the opening whose key is idx (the row Tag) from wall w into the opening editor. With
    ''' no wall or a negative idx, it disables the editor and resets pieces to 1.
    ''' </summary>
    Private Sub SelectOpening(w As WallStruct, idx As Integer)
        If idx < 0 OrElse w Is Nothing Then
            OpeningComboBox.Enabled = False
            OpeningWidthTextBox.Enabled = False
            OpeningWidthTextBox.Text = ""
            OpeningHeightTextBox.Enabled = False
            OpeningHeightTextBox.Text = ""
            OpeningUTextBox.Enabled = False
            OpeningUTextBox.Text = ""
            PieceTextBox.Enabled = False
            PieceTextBox.Text = "1"
        Else
            Dim o As OpeningStruct = w.m_Openings(idx)
            OpeningComboBox.Enabled = True
            ' The type list is refilled from the user's openings table on every selection. The
            ' stored type is then set as text, so it still shows even if it is not in the list.
            FormSupport.FillComboBox(OpeningComboBox, DatabaseManager.Instance.UserTable("openings"), "id", "", "name", False, "", "", Nothing, "", True)
            OpeningComboBox.Text = o.OpeningType
            OpeningWidthTextBox.Enabled = True
            ' NaN marks a value not yet entered (see OpeningAddButton_Click) and is shown as an
            ' empty box.
            If Double.IsNaN(o.Width) Then
                OpeningWidthTextBox.Text = ""
            Else
                OpeningWidthTextBox.Text = o.Width.ToString
            End If
            OpeningHeightTextBox.Enabled = True
            If Double.IsNaN(o.Height) Then
                OpeningHeightTextBox.Text = ""
            Else
                OpeningHeightTextBox.Text = o.Height.ToString
            End If
            OpeningUTextBox.Enabled = True
            If Double.IsNaN(o.U) Then
                OpeningUTextBox.Text = ""
            Else
                OpeningUTextBox.Text = o.U.ToString
            End If
            PieceTextBox.Enabled = True
            PieceTextBox.Text = o.Piece.ToString
        End If
    End Sub

    ''' <summary>
    ''' Checks w, or the selected wall when w is Nothing; with no wall at all it passes. Outside
    ''' m_Edit mode a structure is required, and an outer wall also needs a siting. Only the first
    ''' failure is reported, and seterr False checks without marking any control.
    ''' </summary>
    Private Function CheckWall(Optional w As WallStruct = Nothing, Optional seterr As Boolean = True) As Boolean
        ErrorProvider.Clear()
        If w Is Nothing AndAlso WallListView.SelectedIndices.Count > 0 Then w = m_Walls(CInt(WallListView.Items(WallListView.SelectedIndices(0)).Tag))
        If w Is Nothing Then Return True
        If (Not m_Edit) And w.Laminated = -1 Then
            If seterr Then ErrorProvider.SetError(LaminatedComboBox, "Kérem, adja meg az értéket!")
            ' Focus moves to the structure combo so a value can be picked at once. The siting
            ' failure below does not move focus.
            LaminatedComboBox.Select()
            Return False
        End If
        If (Not w.Inner) And w.Siting = -1 Then
            If seterr Then ErrorProvider.SetError(SitingComboBox, "Kérem, adja meg az értéket!")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks the given or selected opening of the given or selected wall, and passes when either
    ''' is missing. Width, height and U are tested in that order and the first NaN fails. For
    ''' example, a fresh opening with all three NaN flags only the width box.
    ''' </summary>
    Private Function CheckOpening(Optional w As WallStruct = Nothing, Optional o As OpeningStruct = Nothing, Optional seterr As Boolean = True) As Boolean
        ErrorProvider.Clear()
        If w Is Nothing AndAlso WallListView.SelectedIndices.Count > 0 Then w = m_Walls(CInt(WallListView.Items(WallListView.SelectedIndices(0)).Tag))
        If Not w Is Nothing Then
            If o Is Nothing AndAlso OpeningListView.SelectedIndices.Count > 0 Then o = w.m_Openings(CInt(OpeningListView.Items(OpeningListView.SelectedIndices(0)).Tag))
            If Not o Is Nothing Then
                If Double.IsNaN(o.Width) Then
                    If seterr Then ErrorProvider.SetError(OpeningWidthTextBox, "Kérem, adja meg az értéket!")
                    Return False
                End If
                If Double.IsNaN(o.Height) Then
                    If seterr Then ErrorProvider.SetError(OpeningHeightTextBox, "Kérem, adja meg az értéket!")
                    Return False
                End If
                If Double.IsNaN(o.U) Then
                    If seterr Then ErrorProvider.SetError(OpeningUTextBox, "Kérem, adja meg az értéket!")
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets the Hungarian captions of the form, labels, buttons, tabs and list columns when the
    ''' form loads.
    ''' </summary>
    Private Sub Room_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Helyiség"
        Me.Label_Ground.Text = "Hőmérséklet alatta:"
        Me.FloorTemperatureCheckBox.Text = "Fűtetlen"
        Me.Label_Roof.Text = "Hőmérséklet felette:"
        Me.RoofTemperatureCheckBox.Text = "Fűtetlen"
        Me.Label_Beside.Text = "Hőmérséklet mellette:"
        Me.CheckBox_Beside.Text = "Fűtött mellette"
        Me.NameLabel.Text = "Név:"
        Me.NumberLabel.Text = "Sorszám:"
        Me.TypeLabel.Text = "Típus:"
        Me.TemperatureLabel.Text = "Hőmérséklet:"
        Me.OuterTemperatureLabel.Text = "Külső hőmérséklet:"
        Me.HeightLabel.Text = "Magasság:"
        Me.TimeFactorLabel.Text = "Idő tényező:"
        Me.OtherPowerLabel.Text = "Egyéb teljesítmény:"
        Me.SunHeatingPowerCheckBox.Text = "Benapozás"
        Me.FloorLabel.Text = "Padló:"
        Me.RoofLabel.Text = "Tető:"
        Me.FiltrationLabel.Text = "Légcsere:"
        Me.AreaLabel.Text = "Terület:"
        Me.HeatingPowerLabel.Text = "Hőszükséglet:"
        Me.MainTabPage.Text = "Helyiség"
        Me.WallsTabPage.Text = "Falak"
        Me.lblHeatLoad.Text = "Hőterhelés:"
        Me.Label_CoolingTemp.Text = "Hűtési hőmérséklet:"
        Me.LaminatedColumnHeader.Text = "Réteges szerkezet"
        Me.LaminatedStructureButton.Text = "Réteges szerkezet"
        Me.SitingColumnHeader.Text = "Tájolás"
        Me.SitingLabel.Text = "Tájolás:"
        Me.WallAddButton.Text = "Hozzáadás"
        Me.WallRemoveButton.Text = "Eltávolítás"
        Me.InnerColumnHeader.Text = "Belső"
        Me.BesideColumnHeader.Text = "Mellette [°C]"
        Me.OpeningsColumnHeader.Text = "Nyílászáró [m²]"
        Me.FloorHeightHeader.Text = "Padlómagasság [mm]"
        Me.FloorHeightLabel.Text = "Padlómagasság :"
        Me.InclinationColumnHeader.Text = "Dőlésszög [°]"
        Me.InclinationLabel.Text = "Dőlésszög :"
        Me.PieceColumnHeader.Text = "Darab"
        Me.PieceLabel.Text = "Darab:"
        Me.FiltrationUnit2Label.Text = "fő"
        Me.OpeningsGroupBox.Text = "Nyílászárók"
        Me.OpeningButton.Text = "Nyílászárók"
        Me.TypeColumnHeader.Text = "Típus"
        Me.WidthColumnHeader.Text = "Szélesség [mm]"
        Me.OpeningWidthLabel.Text = "Szélesség:"
        Me.HeightColumnHeader.Text = "Magasság [mm]"
        Me.OpeningHeightLabel.Text = "Magasság:"
        Me.OpeningULabel.Text = "U:"
        Me.FontSizeLabel.Text = "Betű mérete:"
        Me.OpeningAddButton.Text = "Hozzáadás"
        Me.OpeningRemoveButton.Text = "Eltávolítás"
        Me.OkButton.Text = "OK"
        Me.CancelBtn.Text = "Mégsem"
    End Sub

    ''' <summary>
    ''' Only the first selected row is used. m_Updating is raised while SelectWall fills the
    ''' controls, so the structure and siting handlers return early instead of writing back; the
    ''' structure handler would otherwise reset the wall's floor level and inclination. Finally
    ''' lowers the flag even if loading throws.
    ''' </summary>
    Private Sub WallListView_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles WallListView.SelectedIndexChanged
        If WallListView.SelectedIndices.Count > 0 Then
            Dim idx As Integer = WallListView.SelectedIndices(0)
            WallRemoveButton.Enabled = True
            m_Updating = True
            Try
                Me.SelectWall(CInt(WallListView.Items(idx).Tag))
            Finally
                m_Updating = False
            End Try
        Else
            ' With no wall selected, neither a wall nor an opening can be removed.
            WallRemoveButton.Enabled = False
            OpeningRemoveButton.Enabled = False
            Me.SelectWall(-1)
        End If
    End Sub

    Private Sub WallAddButton_Click(sender As System.Object, e As System.EventArgs) Handles WallAddButton.Click
        ' The current opening and wall must pass their checks before another wall is added, so an
        ' incomplete record cannot be left behind.
        If Not Me.CheckOpening() Then Return
        If Not Me.CheckWall() Then Return
        Dim w As WallStruct = Nothing
        ' The new wall copies structure, siting, U, heating, beside temperature and the
        ' floor-level flag from the selected wall, if there is one. It starts with floor level 0
        ' and inclination 90 in either case.
        If WallListView.SelectedIndices.Count > 0 Then w = m_Walls(CInt(WallListView.Items(WallListView.SelectedIndices(0)).Tag))
        Dim wo As New WallStruct
        wo.FloorLevel = 0
        wo.Inclination = 90
        If Not w Is Nothing Then
            wo.Siting = w.Siting
            wo.Laminated = w.Laminated
            wo.LaminatedName = w.LaminatedName
            wo.U = w.U
            wo.Heated = w.Heated
            wo.BesideTemperature = w.BesideTemperature
            wo.FloorLevel_ = w.FloorLevel_
        Else
            wo.Siting = 0
            ' Without a template the wall has no structure (-1). Outside m_Edit mode, CheckWall
            ' then rejects it before another wall can be added.
            wo.Laminated = -1
            wo.U = 0
            wo.BesideTemperature = ""
            wo.FloorLevel_ = False
        End If
        Dim idx As Integer = AddWall(wo)
        ' Selecting the row fires WallListView_SelectedIndexChanged, which loads the new wall into
        ' the editor under m_Updating.
        WallListView.Items(idx).Selected = True
        WallListView.Select()
        ' Called directly once loading is done, with m_Updating lowered, so the structure shown in
        ' the combo is applied to the new wall. This recomputes name, U, Inner (which is not
        ' copied above), siting state, neighbour fields and the floor-level flag.
        Me.LaminatedComboBox_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Removes the selected wall from m_Walls by its Tag key and then removes its row.
    ''' </summary>
    Private Sub WallRemoveButton_Click(sender As System.Object, e As System.EventArgs) Handles WallRemoveButton.Click
        ErrorProvider.Clear()
        If WallListView.SelectedIndices.Count > 0 Then
            Dim idx As Integer = WallListView.SelectedIndices(0)
            m_Walls.Remove(CInt(WallListView.Items(idx).Tag))
            WallListView.Items.RemoveAt(idx)
            ' Renumbers the rows after the gap and keeps the selection at the same position, or
            ' moves it to the new last row when the last row was removed. For example, removing
            ' row 1 of rows 0–3 renumbers old rows 2 and 3 to 1 and 2, and selects row 1. An
            ' emptied list ends with nothing selected, and the selection handler clears the
            ' editor.
            If WallListView.Items.Count > idx Then
                For i As Integer = idx To WallListView.Items.Count - 1
                    WallListView.Items(i).SubItems(0).Text = i.ToString
                Next
                WallListView.Items(idx).Selected = True
            ElseIf WallListView.Items.Count > 0 Then
                WallListView.Items(idx - 1).Selected = True
            End If
            WallListView.Select()
        End If
    End Sub

    ''' <summary>
    ''' Applies the chosen structure to the selected wall. It is skipped while a wall is being
    ''' loaded (m_Updating) or when no wall is selected.
    ''' </summary>
    Private Sub LaminatedComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LaminatedComboBox.SelectedIndexChanged
        If m_Updating Then Return
        If WallListView.SelectedIndices.Count = 0 Then Return
        Dim idx As Integer = WallListView.SelectedIndices(0)
        Dim k As Integer = CInt(WallListView.Items(idx).Tag)
        Dim w As WallStruct = m_Walls(k)
        w.Laminated = FormSupport.GetComboValueInt(LaminatedComboBox)
        w.LaminatedName = LaminatedComboBox.Text
        WallListView.Items(idx).SubItems(1).Text = w.LaminatedName
        ' U follows the structure through GetU and is shown in column 2.
        w.U = GetU(w.Laminated)
        WallListView.Items(idx).SubItems(2).Text = w.U.ToString
        ' A wall counts as inner when WallType(LamiType(id)) of the chosen item is 2. With no
        ' selected item, it stays outer.
        w.Inner = False : If LaminatedComboBox.SelectedItem IsNot Nothing Then w.Inner = WallType(LamiType(CInt(CType(LaminatedComboBox.SelectedItem, ComboItem).Id))) = 2
        WallListView.Items(idx).SubItems(4).Text = FormSupport.GetBoolValue(w.Inner)
        SitingComboBox.Enabled = Not w.Inner
        ' Making a wall inner clears its siting to -1, so CheckWall stops requiring one. An outer
        ' wall has its stored siting shown again.
        If Not SitingComboBox.Enabled Then
            w.Siting = -1
            SitingComboBox.SelectedIndex = -1
            SitingComboBox.Text = ""
        Else
            FormSupport.SetComboValue(SitingComboBox, w.Siting)
        End If
        If w.Inner Then
            CheckBox_Beside.Checked = w.Heated
            CheckBox_Beside.Enabled = True
            If w.Heated Then
                TextBox_Beside.Text = ""
                TextBox_Beside.Enabled = False
            Else
                TextBox_Beside.Text = w.BesideTemperature
                ' For an unheated neighbour with no temperature or "-", the box starts at 16. This
                ' sets only the box text, not w.BesideTemperature.
                If TextBox_Beside.Text = "" Or TextBox_Beside.Text = "-" Then TextBox_Beside.Text = "16"
                TextBox_Beside.Enabled = True
            End If
        Else
            CheckBox_Beside.Checked = False
            CheckBox_Beside.Enabled = False
            TextBox_Beside.Text = ""
            TextBox_Beside.Enabled = False
        End If
        ' Every structure change resets the floor level to 0. The floor level is editable only
        ' when LamiType is 12 or 13.
        FloorHeightTextBox.Text = "0"
        w.FloorLevel = 0
        If LamiType(w.Laminated) = 12 _
            Or LamiType(w.Laminated) = 13 Then
            w.FloorLevel_ = True
            FloorHeightTextBox.Enabled = True
        Else
            w.FloorLevel_ = False
            FloorHeightTextBox.Enabled = False
        End If
        ' Inclination also returns to 90 on every structure change.
        w.Inclination = 90
        ' The updated wall is stored back under its unchanged key k, so its row Tag stays valid.
        m_Walls.Remove(k)
        m_Walls.Add(k, w)
    End Sub

    ''' <summary>
    ''' Writes the chosen siting into the selected wall and refreshes column 3 with its text from
    ''' the siting domain. It is skipped while loading or when no wall is selected.
    ''' </summary>
    Private Sub SitingComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SitingComboBox.SelectedIndexChanged
        If m_Updating Then Return
        If WallListView.SelectedIndices.Count = 0 Then Return
        Dim idx As Integer = WallListView.SelectedIndices(0)
        Dim k As Integer = CInt(WallListView.Items(idx).Tag)
        Dim w As WallStruct = m_Walls(k)
        w.Siting = FormSupport.GetComboValueInt(SitingComboBox)
        WallListView.Items(idx).SubItems(3).Text = FormSupport.GetValueOfDomain("siting", w.Siting, "", "")
        m_Walls.Remove(k)
        m_Walls.Add(k, w)
    End Sub

    ''' <summary>
    ''' Loads the selected opening of the selected wall. m_Updating is raised during loading so the
    ''' width and height TextChanged handlers ignore the text set here.
    ''' </summary>
    Private Sub OpeningsListView_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles OpeningListView.SelectedIndexChanged
        If WallListView.SelectedIndices.Count > 0 AndAlso OpeningListView.SelectedIndices.Count > 0 Then
            Dim idx As Integer = WallListView.SelectedIndices(0)
            Dim k As Integer = CInt(WallListView.Items(idx).Tag)
            Dim w As WallStruct = m_Walls(k)
            Dim idx2 As Integer = OpeningListView.SelectedIndices(0)
            OpeningRemoveButton.Enabled = w.m_Openings.Count > 0
            m_Updating = True
            Try
                Me.SelectOpening(w, CInt(OpeningListView.Items(idx2).Tag))
            Finally
                m_Updating = False
            End Try
        Else
            OpeningRemoveButton.Enabled = False
            Me.SelectOpening(Nothing, -1)
        End If
    End Sub

    Private Sub OpeningAddButton_Click(sender As System.Object, e As System.EventArgs) Handles OpeningAddButton.Click
        ' The selected opening must be complete before another is added. The new one copies type,
        ' width, height and U from it; with none selected, those start as NaN, which CheckOpening
        ' rejects until they are entered. Pieces start at 1.
        If Not Me.CheckOpening() Then Return
        If WallListView.SelectedIndices.Count > 0 Then
            Dim idx1 As Integer = WallListView.SelectedIndices(0)
            Dim k1 As Integer = CInt(WallListView.Items(idx1).Tag)
            Dim w As WallStruct = m_Walls(k1)
            Dim o As OpeningStruct = Nothing
            If WallListView.SelectedIndices.Count > 0 AndAlso OpeningListView.SelectedIndices.Count > 0 Then
                Dim idx2 As Integer = OpeningListView.SelectedIndices(0)
                Dim k2 As Integer = CInt(OpeningListView.Items(idx2).Tag)
                o = w.m_Openings(k2)
            End If
            Dim oo As New OpeningStruct
            oo.Piece = 1
            If Not o Is Nothing Then
                oo.OpeningType = o.OpeningType
                oo.Width = o.Width
                oo.Height = o.Height
                oo.U = o.U
            Else
                oo.Width = Double.NaN
                oo.Height = Double.NaN
                oo.U = Double.NaN
            End If
            ' AddOpening appends to the wall's dictionary and to the visible list. Selecting the
            ' new row then loads it into the editor.
            Dim idx As Integer = AddOpening(w, oo)
            OpeningListView.Items(idx).Selected = True
            OpeningListView.Select()
            ' Column 6 of the wall row is recomputed by OpeningAreaCalc from the wall's openings,
            ' and the wall is stored back under k1.
            WallListView.Items(idx1).SubItems(6).Text = Me.OpeningAreaCalc(w).ToString
            m_Walls.Remove(k1)
            m_Walls.Add(k1, w)
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected opening by its Tag key from the wall's dictionary and then removes its
    ''' row.
    ''' </summary>
    Private Sub OpeningRemoveButton_Click(sender As System.Object, e As System.EventArgs) Handles OpeningRemoveButton.Click
        ErrorProvider.Clear()
        If WallListView.SelectedIndices.Count > 0 AndAlso OpeningListView.SelectedIndices.Count > 0 Then
            Dim idx1 As Integer = WallListView.SelectedIndices(0)
            Dim k1 As Integer = CInt(WallListView.Items(idx1).Tag)
            Dim w As WallStruct = m_Walls(k1)
            Dim idx2 As Integer = OpeningListView.SelectedIndices(0)
            w.m_Openings.Remove(CInt(OpeningListView.Items(idx2).Tag))
            OpeningListView.Items.RemoveAt(idx2)
            ' Uses the same renumber-and-reselect rule as wall removal. Afterwards the wall's
            ' opening area column is recomputed.
            If OpeningListView.Items.Count > idx2 Then
                For i As Integer = idx2 To OpeningListView.Items.Count - 1
                    OpeningListView.Items(i).SubItems(0).Text = i.ToString
                Next
                OpeningListView.Items(idx2).Selected = True
            ElseIf OpeningListView.Items.Count > 0 Then
                OpeningListView.Items(idx2 - 1).Selected = True
            End If
            OpeningListView.Select()
            WallListView.Items(idx1).SubItems(6).Text = Me.OpeningAreaCalc(w).ToString
            m_Walls.Remove(k1)
            m_Walls.Add(k1, w)
        End If
    End Sub

    ''' <summary>
    ''' Writes the typed width into the selected opening as it is typed. It is skipped while an
    ''' opening is being loaded.
    ''' </summary>
    Private Sub OpeningWidthTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles OpeningWidthTextBox.TextChanged
        If m_Updating Then Return
        If WallListView.SelectedIndices.Count > 0 AndAlso OpeningListView.SelectedIndices.Count > 0 Then
            Dim idx1 As Integer = WallListView.SelectedIndices(0)
            Dim k1 As Integer = CInt(WallListView.Items(idx1).Tag)
            Dim w As WallStruct = m_Walls(k1)
            Dim idx2 As Integer = OpeningListView.SelectedIndices(0)
            Dim k2 As Integer = CInt(OpeningListView.Items(idx2).Tag)
            Dim o As OpeningStruct = w.m_Openings(k2)
            Try
                o.Width = FormSupport.ToDouble(OpeningWidthTextBox.Text)
            Catch
            End Try
            OpeningListView.Items(idx2).SubItems(2).Text = o.Width.ToString
            ' The opening and the wall are stored back under their keys, and the wall's area
            ' column is recomputed, so it follows each keystroke.
            w.m_Openings.Remove(k2)
            w.m_Openings.Add(k2, o)
            WallListView.Items(idx1).SubItems(6).Text = Me.OpeningAreaCalc(w).ToString
            m_Walls.Remove(k1)
            m_Walls.Add(k1, w)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as the width handler but for height, updating column 3 of the opening row.
    ''' </summary>
    Private Sub OpeningHeightTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles OpeningHeightTextBox.TextChanged
        If m_Updating Then Return
        If WallListView.SelectedIndices.Count > 0 AndAlso OpeningListView.SelectedIndices.Count > 0 Then
            Dim idx1 As Integer = WallListView.SelectedIndices(0)
            Dim k1 As Integer = CInt(WallListView.Items(idx1).Tag)
            Dim w As WallStruct = m_Walls(k1)
            Dim idx2 As Integer = OpeningListView.SelectedIndices(0)
            Dim k2 As Integer = CInt(OpeningListView.Items(idx2).Tag)
            Dim o As OpeningStruct = w.m_Openings(k2)
            Try
                o.Height = FormSupport.ToDouble(OpeningHeightTextBox.Text)
            Catch
            End Try
            OpeningListView.Items(idx2).SubItems(3).Text = o.Height.ToString
            w.m_Openings.Remove(k2)
            w.m_Openings.Add(k2, o)
            WallListView.Items(idx1).SubItems(6).Text = Me.OpeningAreaCalc(w).ToString
            m_Walls.Remove(k1)
            m_Walls.Add(k1, w)
        End If
    End Sub
End Class
