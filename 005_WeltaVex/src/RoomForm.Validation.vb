' Validates the room dialog's inputs and keeps its in-memory wall and opening data in step with
' the edit controls. Per-control Validating handlers check format with CheckTextBoxInteger or
' CheckTextBoxDouble and cancel the focus change on bad input, mostly leaving empty fields for the
' closing check. TextChanged and SelectedIndexChanged handlers copy edits into the selected wall
' in m_Walls, or the selected opening in that wall's m_Openings, keyed by the ListViewItem Tag,
' and do nothing while m_Updating is set. On an OK close, FormClosing runs the main-tab checks,
' then the wall checks, then the wall-count rule, and only if none cancels does it copy every
' value into the m_Save fields and the m_WallStrs and m_OpeningStrs lists.
Option Compare Text

Imports System.ComponentModel
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports WeltaVex.Database
Imports WeltaVex.Log
Imports WeltaVex.SysSet

Partial Public Class RoomForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the typed U value into the opening selected in OpeningListView, which belongs to the
    ''' wall selected in WallListView. Both lists must have a selection. The m_Updating guard keeps
    ''' programmatic text loads from writing back into the data.
    ''' </summary>
    Private Sub OpeningUTextBox_TextChanged(sender As Object, e As EventArgs) Handles OpeningUTextBox.TextChanged
        If Not m_Updating Then
            If WallListView.SelectedIndices.Count > 0 Then
                If OpeningListView.SelectedIndices.Count > 0 Then
                    Dim widx As Integer = WallListView.SelectedIndices(0)
                    ' Tag holds the dictionary key, not the list position, so items can be
                    ' reordered or removed without breaking the lookup.
                    Dim wtag As Integer = WallListView.Items(widx).Tag
                    Dim w As WallStruct = m_Walls.Item(wtag)
                    Dim oidx As Integer = OpeningListView.SelectedIndices(0)
                    Dim otag As Integer = OpeningListView.Items(oidx).Tag
                    Dim o As OpeningStruct = w.m_Openings.Item(otag)
                    ' If the text does not parse, the exception is swallowed and the opening keeps
                    ' its previous U. The list column below then shows that old value, not the
                    ' invalid text.
                    Try
                        o.U = ToDouble(Me.OpeningUTextBox.Text)
                    Catch
                    End Try
                    OpeningListView.Items(oidx).SubItems(4).Text = o.U.ToString()

                    ' Remove then Add stores the modified opening, and then the modified wall,
                    ' back under their original keys, so the dictionaries hold the updated values.
                    w.m_Openings.Remove(otag)
                    w.m_Openings.Add(otag, o)
                    m_Walls.Remove(wtag)
                    m_Walls.Add(wtag, w)
                End If
            End If
        End If
    End Sub
    Private Sub OpeningWidthTextBox_Validating(sender As Object, e As CancelEventArgs) Handles OpeningWidthTextBox.Validating
        ' Clear removes every error icon on the shared ErrorProvider, not only this control's
        ' icon, so at most one field shows an error at a time.
        ErrorProvider.Clear()
        ' Empty text passes here. Whether the field is required is decided elsewhere.
        If OpeningWidthTextBox.Text <> "" Then
            If Not CheckTextBoxInteger(ErrorProvider, OpeningWidthTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub OpeningHeightTextBox_Validating(sender As Object, e As CancelEventArgs) Handles OpeningHeightTextBox.Validating
        ErrorProvider.Clear()
        If OpeningHeightTextBox.Text <> "" Then
            If Not CheckTextBoxInteger(ErrorProvider, OpeningHeightTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub OpeningUTextBox_Validating(sender As Object, e As CancelEventArgs) Handles OpeningUTextBox.Validating
        ErrorProvider.Clear()
        If OpeningUTextBox.Text <> "" Then
            If Not CheckTextBoxDouble(ErrorProvider, OpeningUTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks the walls in list order and stops at the first incomplete one. All of a wall's
    ''' openings are checked before the wall itself. On failure, the offending row is selected, an
    ''' alert is shown and the close is cancelled. Only the wall failure also switches to
    ''' WallsTabPage.
    ''' </summary>
    Private Sub WallsTabPage_Validating(e As CancelEventArgs)
        For Each lvi As ListViewItem In WallListView.Items
            Dim idx As Integer = CInt(lvi.Tag)
            Dim w As WallStruct = m_Walls.Item(idx)
            For Each o As OpeningStruct In w.m_Openings.Values
                If Not CheckOpening(w, o, False) Then
                    lvi.Selected = True
                    Application.ShowAlertDialog("A nyílás definíció nincs kész!")
                    e.Cancel = True
                    Exit Sub
                End If
            Next
            If Not CheckWall(w, False) Then
                lvi.Selected = True
                Application.ShowAlertDialog("Fal definíció nincs kész!")
                TabControl.SelectedTab = WallsTabPage
                e.Cancel = True
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shared failure path for MainTabPage_Validating: shows the main tab, puts the error icon on
    ''' errc when it is given and otherwise on c, and cancels. e is ByRef, but setting Cancel on the
    ''' object would reach the caller either way.
    ''' </summary>
    Private Sub MainTabError(c As Control, ByRef e As CancelEventArgs, Optional errc As Control = Nothing)
        TabControl.SelectedTab = MainTabPage
        If errc IsNot Nothing Then
            ErrorProvider.SetError(errc, "Kérem, adja meg az értéket!")
        Else
            ErrorProvider.SetError(c, "Kérem, adja meg az értéket!")
        End If
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Required-field check for the main tab, run only from FormClosing. The checks go in a fixed
    ''' order and stop at the first empty field or unselected combo (SelectedIndex -1), so the user
    ''' fixes one field per attempt.
    ''' </summary>
    Private Sub MainTabPage_Validating(e As CancelEventArgs)
        ErrorProvider.Clear()
        If NameTextBox.Text = "" Then
            MainTabError(NameTextBox, e)
            Exit Sub
        End If
        If NumberTextBox.Text = "" Then
            MainTabError(NumberTextBox, e)
            Exit Sub
        End If
        If TemperatureTextBox.Text = "" Then
            MainTabError(TemperatureTextBox, e)
            Exit Sub
        End If
        If OuterTemperatureTextBox.Text = "" Then
            MainTabError(OuterTemperatureTextBox, e)
            Exit Sub
        End If
        If HeightTextBox.Text = "" Then
            MainTabError(HeightTextBox, e)
            Exit Sub
        End If
        If FloorComboBox.SelectedIndex = -1 Then
            MainTabError(FloorComboBox, e)
            Exit Sub
        End If
        If RoofComboBox.SelectedIndex = -1 Then
            MainTabError(RoofComboBox, e)
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Only an OK result is validated. Cancel, the close box or any other result closes without
    ''' checks and without updating the saved values. FormClosingEventArgs derives from
    ''' CancelEventArgs, so it can be passed straight to the tab validators.
    ''' </summary>
    Private Sub RoomForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        MainTabPage_Validating(e)
        If e.Cancel Then Exit Sub
        WallsTabPage_Validating(e)
        If e.Cancel Then Exit Sub

        ' A room needs at least one wall unless m_FromWW is set. Unlike the checks above, this
        ' does not exit, so the snapshot block below is gated on e.Cancel.
        If m_Walls.Count = 0 AndAlso Not m_FromWW Then
            Application.ShowAlertDialog("Legalább egy falat meg kell adnia!")
            TabControl.SelectedTab = WallsTabPage
            e.Cancel = True
        End If
        ' Snapshot of every dialog value into m_Save fields. Callers can read these after the form
        ' has closed.
        If e.Cancel = False Then
            m_SaveTemperature = Temperature
            m_SaveCoolingTemperature = CoolingTemp
            m_SaveOuterTemperature = OuterTemperature
            m_SaveHeight = RoomHeight
            m_SaveTimeFactor = TimeFactor
            m_SaveOtherPower = OtherPower
            m_SaveSunHeatinPower = SunHeatingPower
            m_SaveFloor = Floor
            m_SaveFloorU = FloorU
            m_SaveRoof = Roof
            m_SaveRoofU = RoofU
            m_SaveFiltration = Filtration
            m_SaveFiltrationValue = FiltrationValue
            m_SaveFiltrationPerson = FiltrationPerson
            m_SaveRoomType = RoomType
            m_SaveFontSize = FontSize
            m_SaveFloorHeating = FloorTemperatureCheckBox.Checked
            m_SaveRoofHeating = RoofTemperatureCheckBox.Checked
            m_SaveRoofTemp = RoofTemperature
            m_SaveRoomTemp = FloorTemperature
            m_SaveBeside = Me.TextBox_Beside.Text
            m_SaveBesideCheck = Me.CheckBox_Beside.Checked
            ' Both lists are rebuilt from scratch in WallListView order. Entry i of m_OpeningStrs
            ' is the opening list for entry i of m_WallStrs, so the two must stay parallel.
            m_WallStrs.Clear()
            m_OpeningStrs.Clear()
            For Each lvi As ListViewItem In WallListView.Items
                Dim idx As Integer = CInt(lvi.Tag)
                Dim w As WallStruct = m_Walls.Item(idx)
                Dim wstr As New WallStr
                wstr.Laminated = w.Laminated
                wstr.LaminatedName = w.LaminatedName
                wstr.U = w.U
                wstr.Siting = w.Siting
                wstr.Inner = w.Inner
                wstr.BesideTemperature = w.BesideTemperature
                wstr.FloorLevel_ = w.FloorLevel_
                wstr.FloorLevel = w.FloorLevel
                wstr.Inclination = w.Inclination
                ' Opening stores the wall's total opening area from OpeningAreaCalc, not the
                ' openings themselves. Those go into m_OpeningStrs.
                wstr.Opening = OpeningAreaCalc(w)
                ' Index is the row's position in the list view, which can differ from the
                ' dictionary key held in Tag.
                wstr.Index = lvi.Index
                m_WallStrs.Add(wstr)

                Dim osl As New List(Of OpeningStr)
                For Each o As OpeningStruct In w.m_Openings.Values
                    Dim ostr As New OpeningStr
                    ostr.OpeningType = o.OpeningType
                    ostr.Width = o.Width
                    ostr.Height = o.Height
                    ostr.U = o.U
                    ostr.Piece = o.Piece
                    osl.Add(ostr)
                Next
                m_OpeningStrs.Add(osl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' After the format check passes, or when the box is empty, the inner temperature is compared
    ''' with the outer one. For example, inner 20 and outer 20 gives an error because 20 &gt;= 20.
    ''' If either text is empty or not an integer, CInt throws and the catch skips the comparison.
    ''' </summary>
    Private Sub TemperatureTextBox_Validating(sender As Object, e As CancelEventArgs) Handles TemperatureTextBox.Validating
        ErrorProvider.Clear()
        If TemperatureTextBox.Text <> "" AndAlso Not CheckTextBoxDouble(ErrorProvider, TemperatureTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
            e.Cancel = True
        Else
            Dim ot As Integer = 0
            Try
                ot = CInt(OuterTemperatureTextBox.Text)
                If ot >= CInt(TemperatureTextBox.Text) Then
                    ErrorProvider.SetError(TemperatureTextBox, "A belső hőmérséklet nagyobb kell legyen, mint a külső!")
                    e.Cancel = True
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Negative values are allowed here (the positive flag is False). The cross-check mirrors
    ''' TemperatureTextBox_Validating but skips an inner value of 0. For example, outer -15 and
    ''' inner 20 passes, because 20 &lt;= -15 is false.
    ''' </summary>
    Private Sub OuterTemperatureTextBox_Validating(sender As Object, e As CancelEventArgs) Handles OuterTemperatureTextBox.Validating
        ErrorProvider.Clear()
        If OuterTemperatureTextBox.Text <> "" AndAlso Not CheckTextBoxDouble(ErrorProvider, OuterTemperatureTextBox, "Az értéknek számnak kell lennie", False, 0, "") Then
            e.Cancel = True
        Else
            Dim it As Integer = 0
            Try
                it = CInt(TemperatureTextBox.Text)
                If it <> 0 AndAlso it <= CInt(OuterTemperatureTextBox.Text) Then
                    ErrorProvider.SetError(OuterTemperatureTextBox, "A belső hőmérséklet nagyobb kell legyen, mint a külső!")
                    e.Cancel = True
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub HeightTextBox_Validating(sender As Object, e As CancelEventArgs) Handles HeightTextBox.Validating
        ErrorProvider.Clear()
        If HeightTextBox.Text <> "" Then
            If Not CheckTextBoxDouble(ErrorProvider, HeightTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TimeFactorTextBox_Validating(sender As Object, e As CancelEventArgs) Handles TimeFactorTextBox.Validating
        ErrorProvider.Clear()
        ' There is no empty-text guard here, so empty text goes to CheckTextBoxDouble as well.
        If Not CheckTextBoxDouble(ErrorProvider, TimeFactorTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
            e.Cancel = True
        End If
    End Sub

    Private Sub OtherPowerTextBox_Validating(sender As Object, e As CancelEventArgs) Handles OtherPowerTextBox.Validating
        ErrorProvider.Clear()
        If OtherPowerTextBox.Text <> "" Then
            If Not CheckTextBoxDouble(ErrorProvider, OtherPowerTextBox, "Az értéknek számnak kell lennie", False, 0, "") Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FiltrationTextBox_Validating(sender As Object, e As CancelEventArgs) Handles FiltrationValueTextBox.Validating
        ErrorProvider.Clear()
        If FiltrationValueTextBox.Text <> "" Then
            If Not CheckTextBoxDouble(ErrorProvider, FiltrationValueTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FontSizeTextBox_Validating(sender As Object, e As CancelEventArgs) Handles FontSizeTextBox.Validating
        ErrorProvider.Clear()
        If FontSizeTextBox.Text <> "" Then
            If Not CheckTextBoxInteger(ErrorProvider, FontSizeTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking the box clears and disables TextBox_Ground, and its Validating handler then skips
    ''' the check. Unticking restores the default 16 and enables it again.
    ''' </summary>
    Private Sub CheckBox_Ground_CheckedChanged(sender As Object, e As EventArgs) Handles FloorTemperatureCheckBox.CheckedChanged
        If FloorTemperatureCheckBox.Checked Then
            TextBox_Ground.Text = ""
            TextBox_Ground.Enabled = False
        Else
            TextBox_Ground.Text = "16"
            TextBox_Ground.Enabled = True
        End If
    End Sub
    Private Sub RoofTemperatureCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles RoofTemperatureCheckBox.CheckedChanged
        If RoofTemperatureCheckBox.Checked Then
            TextBox_Roof.Text = ""
            TextBox_Roof.Enabled = False
        Else
            TextBox_Roof.Text = "16"
            TextBox_Roof.Enabled = True
        End If
    End Sub

    Private Sub TextBox_Ground_Validating(sender As Object, e As CancelEventArgs) Handles TextBox_Ground.Validating
        ErrorProvider.Clear()
        If TextBox_Ground.Enabled Then
            If Not CheckTextBoxInteger(ErrorProvider, TextBox_Ground, "Az értéknek egész számnak kell lennie", False) Then
                e.Cancel = True
            End If
        End If
    End Sub
    Private Sub TextBox_Roof_Validating(sender As Object, e As CancelEventArgs) Handles TextBox_Roof.Validating
        ErrorProvider.Clear()
        If TextBox_Roof.Enabled Then
            If Not CheckTextBoxInteger(ErrorProvider, TextBox_Roof, "Az értéknek egész számnak kell lennie", False) Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the tick state as the selected wall's Heated flag under the m_Updating guard. The
    ''' enable/disable part below runs even while updating.
    ''' </summary>
    Private Sub CheckBox_Beside_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Beside.CheckedChanged
        If Not m_Updating Then
            If WallListView.SelectedIndices.Count > 0 Then
                Dim widx As Integer = WallListView.SelectedIndices(0)
                Dim wtag As Integer = WallListView.Items(widx).Tag
                Dim w As WallStruct = m_Walls.Item(wtag)
                w.Heated = Me.CheckBox_Beside.Checked
                m_Walls.Remove(wtag)
                m_Walls.Add(wtag, w)
            End If
        End If

        ' Changing TextBox_Beside.Text here raises TextBox_Beside_TextChanged. Outside updates,
        ' that handler stores "-" (ticked) or "16" (unticked) as the wall's BesideTemperature.
        If CheckBox_Beside.Checked Then
            TextBox_Beside.Text = ""
            TextBox_Beside.Enabled = False
        Else
            TextBox_Beside.Text = "16"
            TextBox_Beside.Enabled = True
        End If
    End Sub
    Private Sub TextBox_Beside_Validating(sender As Object, e As CancelEventArgs) Handles TextBox_Beside.Validating
        ErrorProvider.Clear()
        If TextBox_Beside.Enabled Then
            If Not CheckTextBoxInteger(ErrorProvider, TextBox_Beside, "Az értéknek egész számnak kell lennie", False) Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the record with the given id in the table named laminatedstructuretype, obtained
    ''' from DatabaseManager.Instance, and returns its walltype as an integer. The loop returns on
    ''' its first pass, so the first matching record wins. It returns -1 when nothing matches and
    ''' throws when the table is missing.
    ''' </summary>
    Private Function WallType(index As Integer) As Integer
        Dim table As Database.Table = DatabaseManager.Instance("laminatedstructuretype")
        If table IsNot Nothing Then
            Dim idx As Database.Table.Index = table.GetIndex("id", New String() {"id"})
            idx.SetFilter(New Object() {index})
            If idx.FilterDataSet.RecordCount > 0 Then
                idx.FilterDataSet.First()
                While Not idx.FilterDataSet.Eof()
                    Dim lt As Integer = CInt(idx.FilterDataSet.Fields.FieldByName("walltype").Value)
                    Return lt
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Same lookup pattern as WallType, but against the user table laminatedstructures, returning
    ''' the type field. It returns -1 when nothing matches and throws when the table is missing.
    ''' </summary>
    Private Function LamiType(index As Integer) As Integer
        Dim table As Database.Table = DatabaseManager.Instance.UserTable("laminatedstructures")
        If table IsNot Nothing Then
            Dim idx As Database.Table.Index = table.GetIndex("id", New String() {"id"})
            idx.SetFilter(New Object() {index})
            If idx.FilterDataSet.RecordCount > 0 Then
                idx.FilterDataSet.First()
                While Not idx.FilterDataSet.Eof()
                    Dim lt As Integer = CInt(idx.FilterDataSet.Fields.FieldByName("type").Value)
                    Return lt
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
        Return -1
    End Function

    Private Sub TextBox_Beside_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Beside.TextChanged
        If Not m_Updating Then
            If WallListView.SelectedIndices.Count > 0 Then
                Dim widx As Integer = WallListView.SelectedIndices(0)
                Dim wtag As Integer = WallListView.Items(widx).Tag
                Dim w As WallStruct = m_Walls.Item(wtag)
                ' An empty box is stored and displayed as "-" in list column 5, not as an empty
                ' string.
                If TextBox_Beside.Text = "" Then
                    w.BesideTemperature = "-"
                Else
                    w.BesideTemperature = TextBox_Beside.Text
                End If
                WallListView.Items(widx).SubItems(5).Text = w.BesideTemperature
                m_Walls.Remove(wtag)
                m_Walls.Add(wtag, w)
            End If
        End If
    End Sub

    Private Sub TypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeComboBox.SelectedIndexChanged
        FiltrationValueAdd()
    End Sub

    ''' <summary>
    ''' Sums Piece × Width × Height over the wall's openings, divides by 1,000,000 and rounds to two
    ''' decimals. Openings with a NaN width or height are left out. Example: 2 pieces of 1200 × 1500
    ''' gives 2 × 1200 × 1500 / 1,000,000 = 3.6.
    ''' </summary>
    Private Function OpeningAreaCalc(w As WallStruct) As Double
        Dim open As Double = 0.0
        For Each o As OpeningStruct In w.m_Openings.Values
            If Not Double.IsNaN(o.Width) AndAlso Not Double.IsNaN(o.Height) Then
                open += o.Piece * o.Width * o.Height / 1000000.0
            End If
        Next
        Return Math.Round(open, 2)
    End Function
    ''' <summary>
    ''' After the modal structure editor closes, the combo is refilled from a join of the user
    ''' laminatedstructures table with laminatedstructuretype (type matched to id, adding walltype),
    ''' so structures added in the dialog become selectable.
    ''' </summary>
    Private Sub LaminatedStructureButton_Click(sender As Object, e As EventArgs) Handles LaminatedStructureButton.Click
        Dim form As New LaminatedForm
        Base.ShowModal(form, True)
        Dim ds As Database.DataSet = DatabaseSupport.Join(DatabaseManager.Instance.UserTable("laminatedstructures"), "type", New String() {"*"},
                                   DatabaseManager.Instance("laminatedstructuretype"), "id", New String() {"walltype"}, Nothing, Nothing)
        FillComboBox(Me.LaminatedComboBox, ds, "id", "", "name", False, "", "walltype", New Object() {1, 2}, "", True)
    End Sub

    ''' <summary>
    ''' The opening catalogue combo is refilled after the editor closes, but only while a wall is
    ''' selected.
    ''' </summary>
    Private Sub OpeningButton_Click(sender As Object, e As EventArgs) Handles OpeningButton.Click
        Dim form As New OpeningForm
        Base.ShowModal(form, True)
        If WallListView.SelectedIndices.Count > 0 Then
            Dim widx As Integer = WallListView.SelectedIndices(0)
            Dim wtag As Integer = WallListView.Items(widx).Tag
            Dim w As WallStruct = m_Walls.Item(wtag)
            FillComboBox(Me.OpeningComboBox, DatabaseManager.Instance.UserTable("openings"), "id", "", "name", False, "", "", Nothing, "", True)
        End If
    End Sub

    ''' <summary>
    ''' Sets the selected opening's type to the combo text and stores it back first. It then loads
    ''' the catalogue record's height, width and U into the edit boxes. Setting OpeningUTextBox.Text
    ''' raises OpeningUTextBox_TextChanged, which stores that U in the opening.
    ''' </summary>
    Private Sub OpeningComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OpeningComboBox.SelectedIndexChanged
        If Not m_Updating Then
            If WallListView.SelectedIndices.Count > 0 Then
                If OpeningListView.SelectedIndices.Count > 0 Then
                    Dim widx As Integer = WallListView.SelectedIndices(0)
                    Dim wtag As Integer = WallListView.Items(widx).Tag
                    Dim w As WallStruct = m_Walls.Item(wtag)
                    Dim oidx As Integer = OpeningListView.SelectedIndices(0)
                    Dim otag As Integer = OpeningListView.Items(oidx).Tag
                    Dim o As OpeningStruct = w.m_Openings.Item(otag)
                    o.OpeningType = OpeningComboBox.Text
                    OpeningListView.Items(oidx).SubItems(1).Text = o.OpeningType
                    w.m_Openings.Remove(otag)
                    w.m_Openings.Add(otag, o)
                    Try
                        Dim table As Database.Table = DatabaseManager.Instance.UserTable("openings")
                        Dim idx As Database.Table.Index = table.GetIndex("id", New String() {"id"})
                        idx.SetFilter(New Object() {GetComboValueInt(OpeningComboBox)})
                        If idx.FilterDataSet.RecordCount > 0 Then
                            idx.FilterDataSet.First()
                            ' The loop walks every matching record, so if several share the id,
                            ' the last one's values remain in the boxes.
                            While Not idx.FilterDataSet.Eof()
                                OpeningHeightTextBox.Text = CDbl(idx.FilterDataSet.Fields.FieldByName("height").Value)
                                OpeningWidthTextBox.Text = CDbl(idx.FilterDataSet.Fields.FieldByName("width").Value)
                                OpeningUTextBox.Text = CDbl(idx.FilterDataSet.Fields.FieldByName("u").Value)
                                idx.FilterDataSet.Next()
                            End While
                        End If
                    Catch ex As Exception
                        OpeningUTextBox.Text = ""
                        OpeningHeightTextBox.Text = ""
                        OpeningWidthTextBox.Text = ""
                    End Try
                    ' The wall's opening-area column is recomputed only after the boxes are
                    ' filled.
                    WallListView.Items(widx).SubItems(6).Text = OpeningAreaCalc(w).ToString()
                    m_Walls.Remove(wtag)
                    m_Walls.Add(wtag, w)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the U value of a user laminated structure by id. It returns 0 both when no record
    ''' matches and on any failure, including a missing table, so callers cannot tell these cases
    ''' from a real 0.
    ''' </summary>
    Private Function GetU(id As Integer) As Double
        Try
            Dim table As Database.Table = DatabaseManager.Instance.UserTable("laminatedstructures")
            Dim idx As Database.Table.Index = table.GetIndex("id", "id")
            idx.SetFilter(id)
            If idx.FilterDataSet.RecordCount > 0 Then
                Return CDbl(idx.FilterDataSet.Fields.FieldByName("u").Value)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the roomtype record's name read through FieldByNameLang, or an empty string when the
    ''' id is not found or the lookup fails.
    ''' </summary>
    Public Function RoomTypeByID(id As Integer) As String
        Try
            Dim table As Database.Table = DatabaseManager.Instance("roomtype")
            Dim idx As Database.Table.Index = table.GetIndex("id", "id")
            idx.SetFilter(id)
            If idx.FilterDataSet.RecordCount > 0 Then
                Return CType(idx.FilterDataSet.Fields.FieldByNameLang("name").Value, String)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Sub FloorHeightTextBox_Validating(sender As Object, e As CancelEventArgs) Handles FloorHeightTextBox.Validating
        ErrorProvider.Clear()
        If Not CheckTextBoxDouble(ErrorProvider, FloorHeightTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the parsed floor level on the selected wall. If parsing fails, the previous level is
    ''' kept and shown in list column 7.
    ''' </summary>
    Private Sub FloorHeightTextBox_TextChanged(sender As Object, e As EventArgs) Handles FloorHeightTextBox.TextChanged
        If Not Me.m_Updating Then
            If WallListView.SelectedIndices.Count > 0 Then
                Dim idx As Integer = WallListView.SelectedIndices(0)
                Dim tag As Integer = WallListView.Items(idx).Tag
                Dim w As WallStruct = m_Walls.Item(tag)
                Try
                    w.FloorLevel = CDbl(FloorHeightTextBox.Text)
                Catch
                End Try
                WallListView.Items(idx).SubItems(7).Text = w.FloorLevel
                m_Walls.Remove(tag)
                m_Walls.Add(tag, w)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting a floor or roof structure immediately replaces FloorU or RoofU with that
    ''' structure's U from GetU.
    ''' </summary>
    Private Sub FloorComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FloorComboBox.SelectedIndexChanged
        FloorU = GetU(GetComboValueInt(FloorComboBox))
    End Sub

    Private Sub RoofComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RoofComboBox.SelectedIndexChanged
        RoofU = GetU(GetComboValueInt(RoofComboBox))
    End Sub

    Private Sub InclinationTextBox_Validating(sender As Object, e As CancelEventArgs) Handles InclinationTextBox.Validating
        ErrorProvider.Clear()
        ' The upper bound is checked only after the integer check has passed, so Convert.ToInt32
        ' sees valid text. Anything above 179 is rejected, so 180 itself fails.
        If Not CheckTextBoxInteger(ErrorProvider, InclinationTextBox, "Az értéknek pozitív egész számnak kell lennie (0-180)", True) Then
            e.Cancel = True
        Else
            If Convert.ToInt32(InclinationTextBox.Text) > 179 Then
                ErrorProvider.SetError(InclinationTextBox, "Az értéknek pozitív egész számnak kell lennie (0-180)")
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the inclination on the selected wall and shows it in list column 8. If CInt throws on
    ''' invalid text, the previous value stays.
    ''' </summary>
    Private Sub InclinationTextBox_TextChanged(sender As Object, e As EventArgs) Handles InclinationTextBox.TextChanged
        If Not m_Updating Then
            If WallListView.SelectedIndices.Count > 0 Then
                Dim idx As Integer = WallListView.SelectedIndices(0)
                Dim tag As Integer = WallListView.Items(idx).Tag
                Dim w As WallStruct = m_Walls.Item(tag)
                Try
                    w.Inclination = CInt(InclinationTextBox.Text)
                Catch
                End Try
                WallListView.Items(idx).SubItems(8).Text = w.Inclination
                m_Walls.Remove(tag)
                m_Walls.Add(tag, w)
            End If
        End If
    End Sub
    Private Sub PieceTextBox_Validating(sender As Object, e As CancelEventArgs) Handles PieceTextBox.Validating
        ErrorProvider.Clear()
        ' Like TimeFactorTextBox, the piece count has no empty-text guard, so the integer check
        ' runs on empty text too.
        If Not CheckTextBoxInteger(ErrorProvider, PieceTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then
            e.Cancel = True
        End If
    End Sub
End Class
