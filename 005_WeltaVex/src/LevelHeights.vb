' Dialog where the user picks a pipe family, diameter and system, and enters a start and end
' connection height for one drawing sheet per project floor. Load lists each floor as a grey
' read-only row followed by editable rows for that floor's sheets. Choosing a family refills the
' diameter and system lists. When the form closes with OK, FormClosing checks the grid and builds
' the list returned by Levels, and it keeps the form open if any check fails. After a successful
' close the combo choices go into shared fields, so the next instance starts with them.
Option Compare Text

Imports System.Collections.Generic
Imports WeltaVex.ProjectMan
Imports WeltaVex.ProjectMan.Project

Public Class LevelHeights
    ''' <summary>
    ''' Tag that marks floor rows, so they can be told apart from sheet rows, whose Tag holds the
    ''' sheet handle; under Option Compare Text the comparisons with this tag ignore case.
    ''' </summary>
    Const DEFAULT_TAG As String = "DEFAULT_TAG"
    ''' <summary>
    ''' Result list exposed by Levels; FormClosing clears it on every OK attempt and refills it, so
    ''' after a failed attempt it may hold a partial list.
    ''' </summary>
    Dim retval As New List(Of LevelHeightValue)
    ''' <summary>
    ''' Shared across all instances of the form; SaveDiameter stays Nothing until a first successful
    ''' OK, and Load uses that to decide whether to restore the three selections.
    ''' </summary>
    Public Shared SaveFamily As Integer = Nothing
    Public Shared SaveDiameter As String = Nothing
    Public Shared SaveSystem As Integer = Nothing
    ''' <summary>
    ''' A család lekérdezése
    ''' </summary>
    Public ReadOnly Property Family() As Integer
        Get
            Return FormSupport.GetComboValueInt(FamilyComboBox)
        End Get
    End Property
    ''' <summary>
    ''' A rendszer lekérdezése
    ''' </summary>
    Public ReadOnly Property PipeSystem() As Integer
        Get
            Return FormSupport.GetComboValueInt(SystemComboBox)
        End Get
    End Property
    ''' <summary>
    ''' Az átmérő lekérdezése
    ''' </summary>
    Public ReadOnly Property Diameter() As String
        Get
            Return FormSupport.GetComboValueStr(DiameterComboBox)
        End Get
    End Property
    ''' <summary>
    ''' A bekötési magasságók lekérdezése
    ''' </summary>
    Public ReadOnly Property Levels() As List(Of LevelHeightValue)
        Get
            Return retval
        End Get
    End Property
    Private Sub LevelHeights_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OKBtn.Text = "OK"
        CancelBtn.Text = "Mégsem"
        Me.Text = "Szintenkénti csatlakozási magasságok"
        DataGridView1.Columns(0).HeaderText = "Szint"

        DataGridView1.Columns(1).HeaderText = "Kezdés"
        DataGridView1.Columns(2).HeaderText = "Vég"
        DataGridView1.Columns(3).HeaderText = "Magasság"

        CancelBtn.Text = "Mégsem"

        FamilyLabel.Text = "Család:"
        DiameterLabel.Text = "Átmérő:"
        SystemLabel.Text = "Rendszer:"

        ' Families are loaded before the project check, and the SelectedIndexChanged handler fills
        ' the diameter and system lists; that is why the family must be restored before the other
        ' two values below.
        FormSupport.FillComboBox(FamilyComboBox, "pipefamily", "familyid", "family", True)

        'A beállítási adatok átvele
        If ProjectManager.Instance.Project Is Nothing Then
            MsgBox("Kérem, hozzon létre vagy töltsön be egy projektet!")
            Me.Close()
            Exit Sub
        End If

        If SaveDiameter IsNot Nothing Then
            FormSupport.SetComboValue(FamilyComboBox, SaveFamily)
            FormSupport.SetComboValue(DiameterComboBox, SaveDiameter)
            FormSupport.SetComboValue(SystemComboBox, SaveSystem)
        End If

        ' Rows are added floor first, then that floor's sheets, and FormClosing relies on this
        ' order: a floor row always comes before the sheet rows that belong to it.
        For Each fl As Floor In ProjectManager.Instance.Project.Floors
            Dim row As Integer = DataGridView1.Rows.Add()
            DataGridView1.Rows(row).ReadOnly = True
            DataGridView1.Rows(row).Cells("LevelColumn").Value = fl.Name
            ' Column 3 holds the floor height; FormClosing and CellEndEdit read it as the
            ' reference height.
            DataGridView1.Rows(row).Cells(3).Value = fl.Height
            DataGridView1.Rows(row).Tag = DEFAULT_TAG
            DataGridView1.Rows(row).DefaultCellStyle.BackColor = Color.LightGray
            For Each sh As Sheet In ProjectManager.Instance.Project.Sheets(fl.Handle)
                row = DataGridView1.Rows.Add()
                DataGridView1.Rows(row).Cells("LevelColumn").Value = "      " & sh.Name
                DataGridView1.Rows(row).Tag = sh.Handle
            Next
        Next
    End Sub
    Private Sub LevelHeights_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only for an OK close; Cancel or the window close button close the form
        ' without building the list.
        If DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        ErrorProvider.Clear()

        If FormSupport.CheckComboBox(ErrorProvider, FamilyComboBox, "Kérem, adja meg a családot!") _
            OrElse FormSupport.CheckComboBox(ErrorProvider, DiameterComboBox, "Kérem, adja meg az átmérőt!") _
            OrElse FormSupport.CheckComboBox(ErrorProvider, SystemComboBox, "Kérem, adja meg a rendszert!") Then
            e.Cancel = True
        End If
        If e.Cancel Then Exit Sub
        ' The close stays cancelled from here on, and every failing check below simply exits. Only
        ' the last line, reached when every check passes, lets the form close.
        e.Cancel = True
        retval.Clear()

        'Megvizsgáljuk, hogy minden érték ki legyen e töltve
        Dim MissingValue As Integer = 1
        Dim elsostart As Integer = 0
        Dim oldlast2 As Integer = 0
        For Each rw As DataGridViewRow In DataGridView1.Rows
            rw.Selected = False
            ' First pass: it marks every sheet or floor row where exactly one of the start and end
            ' heights is filled. Rows with both cells empty are allowed and mean that no
            ' connection is on that sheet.
            If IsEmptyCell(rw.Cells(1).Value) And Not IsEmptyCell(rw.Cells(2).Value) Then
                rw.Cells(1).Selected = True
                MissingValue = 0
            End If
            If IsEmptyCell(rw.Cells(2).Value) And Not IsEmptyCell(rw.Cells(1).Value) Then
                rw.Cells(2).Selected = True
                MissingValue = 0
            End If
        Next
        If MissingValue = 0 Then
            MsgBox("Kérem, mindkét magasságot adja meg!")
            Exit Sub
        End If

        ' ElData holds the grid index of the sheet already given heights on the current floor,
        ' with 0 meaning none (row 0 is always a floor row). sav is the index of the current floor
        ' in FloorsInderData. oldlast, floorlast and oldlast2 hold the previous entry's end
        ' height, its floor's height and its row.
        Dim ElData As Integer = 0
        Dim sav As Integer = -1
        Dim FloorsInderData As New ArrayList 'minden eleme egy szintnek felel meg. 1 ha bekötési adat tartozik a szinthez
        'van. 0 ha nincs
        Dim floormagas As Double = 0
        Dim oldlast, floorlast As Double
        Dim loop3 As Integer = 0

        Dim lhv As LevelHeightValue

        For Each rw As DataGridViewRow In DataGridView1.Rows
            If CStr(rw.Tag) <> DEFAULT_TAG Then   'rendes értéksor
                Dim str As String = Convert.ToString(rw.Cells(1).Value)   'az első érték
                If str = "" Then
                    Continue For
                Else

                    ' A second sheet with data under the same floor is rejected, and both rows are
                    ' highlighted.
                    If ElData <> 0 Then     'egy szinten csak egy elem lehet
                        MsgBox("Egy szinten csak egy rajzhoz tartozhat bekötés!")
                        DataGridView1.Rows(ElData).Selected = True
                        rw.Selected = True
                        Exit Sub
                    End If
                    ElData = rw.Index
                    If Not FormSupport.CheckFloat(str, False) Then
                        MsgBox("Kérem, adjon meg egy számot!")
                        rw.Cells(1).Selected = True
                        Exit Sub
                    End If
                    If Not FormSupport.CheckFloat(rw.Cells(2).Value, False) Then
                        MsgBox("Kérem, adjon meg egy számot!")
                        rw.Cells(2).Selected = True
                        Exit Sub
                    End If
                    If FormSupport.ToDouble(str) >= Convert.ToDouble(rw.Cells(2).Value) Then
                        rw.Cells(1).Selected = True
                        rw.Cells(2).Selected = True
                        MsgBox("A kezdőmagasság nem lehet nagyobb, mint a végmagasság!")
                        Exit Sub
                    End If
                    ' From the second entry on, the previous end minus this start must equal the
                    ' previous floor's height. Example: previous floor height 3, previous end 3.5,
                    ' so this start must be 0.5.
                    If loop3 > 0 Then
                        Dim diff As Double = Convert.ToDouble(rw.Cells(2).Value) - FormSupport.ToDouble(str)
                        ' This records only the first later entry whose span (end minus start)
                        ' differs from its own floor's height. The check after the loop allows
                        ' such an entry only if it is the last one.
                        If (diff > floormagas Or diff < floormagas) AndAlso elsostart = 0 Then   'csak egyszer állítódjon be
                            elsostart = rw.Index
                        End If
                        If floorlast < oldlast - FormSupport.ToDouble(str) _
                            Or floorlast > oldlast - FormSupport.ToDouble(str) Then
                            rw.Cells(1).Selected = True
                            DataGridView1.Rows(oldlast2).Cells(2).Selected = True

                            MsgBox("A bekötés magassága és az előző szintbeli csatlakozás magassága a szint magasságával meg kell egyezzen!")
                            Exit Sub
                        End If
                    End If

                    lhv = New LevelHeightValue
                    lhv.dwghandle = CStr(rw.Tag)
                    lhv.StartH = FormSupport.ToDouble(str)
                    lhv.EndH = FormSupport.ToDouble(rw.Cells(2).Value)
                    oldlast = FormSupport.ToDouble(rw.Cells(2).Value)
                    floorlast = floormagas
                    retval.Add(lhv)
                    ' This marks the current floor as having an entry, for FloorFillCheck. sav is
                    ' never -1 here, because a floor row always comes first.
                    FloorsInderData(sav) = 1
                    loop3 += 1
                    oldlast2 = rw.Index

                End If
            Else    'szintsor
                ' A floor row starts a new floor: it resets the one-sheet check, adds a 0 slot for
                ' the floor, and takes its height from column 3.
                ElData = 0
                sav += 1
                FloorsInderData.Add(0)
                floormagas = Convert.ToDouble(rw.Cells(3).Value)
            End If
        Next

        If retval.Count < 2 Then
            MsgBox("Legalább két szinthez meg kell adni a csatlakozási magasságokat!")
            Exit Sub
        End If

        'Megvizsgáljuk, hogy a két szélső elem között minden szint ki legyen e töltve
        If Not FloorFillCheck(FloorsInderData) Then
            MsgBox("A két szélső szint között az összes szintet ki kell tölteni!")
            Exit Sub
        End If

        ' Example: if entries 2 and 3 of four have spans that differ from their floor heights,
        ' elsostart points at entry 2, not at the last row, so the form is rejected.
        If elsostart > 0 AndAlso elsostart <> oldlast2 Then
            DataGridView1.Rows(elsostart).Cells(1).Selected = True
            DataGridView1.Rows(elsostart).Cells(2).Selected = True
            MsgBox("A két érték különbsége meg kell egyezzen a szint magasságával!")
            Exit Sub
        End If

        ' These values are saved only after every check passes, so a rejected OK does not change
        ' what the next instance restores.
        SaveDiameter = Diameter
        SaveFamily = Family
        SaveSystem = PipeSystem
        e.Cancel = False

    End Sub

    Private Sub FamilyComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FamilyComboBox.SelectedIndexChanged
        'Töltjük az átmérőt
        DiameterComboBox.Items.Clear()
        If FamilyComboBox.SelectedIndex <> -1 Then
            Dim tIndex As Database.Table.Index
            With Database.DatabaseManager.Instance
                Dim t1 As Database.Table = .Item("pipefamily_diameter")
                tIndex = t1.GetIndex("familyid", "familyid")
            End With
            ' Diameter and system are both filtered by the selected family id, through that
            ' table's familyid index; with no family selected both lists stay empty.
            tIndex.SetFilter(FormSupport.GetComboValue(FamilyComboBox))
            FormSupport.FillComboBox(DiameterComboBox, tIndex.FilterDataSet, "diameter", Nothing)
        End If

        'Töltjük a rendszert
        SystemComboBox.Items.Clear()
        If FamilyComboBox.SelectedIndex <> -1 Then
            Dim tIndex1 As Database.Table.Index
            With Database.DatabaseManager.Instance
                Dim t1 As Database.Table = .Item("pipefamily_system")
                tIndex1 = t1.GetIndex("familyid", "familyid")
            End With
            tIndex1.SetFilter(FormSupport.GetComboValue(FamilyComboBox))
            FormSupport.FillComboBox(SystemComboBox, tIndex1.FilterDataSet, "systemid", "system")
        End If
    End Sub
    Private Sub DataGridView1_CellValidating( _
   ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        e.Cancel = False
        ErrorProvider.Clear()
        Dim rw As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        ' Only the start and end cells of sheet rows are checked, and an empty value is accepted;
        ' Cancel keeps the user in the cell until the value parses as a number.
        If Not rw.Tag.ToString.Equals(DEFAULT_TAG) AndAlso (e.ColumnIndex = 1 Or e.ColumnIndex = 2) Then
            Dim tb As DataGridViewTextBoxCell = TryCast(rw.Cells(e.ColumnIndex), DataGridViewTextBoxCell)
            If Not tb Is Nothing Then
                Dim strValue As String = tb.EditedFormattedValue
                If Not strValue.Equals("") AndAlso Not FormSupport.CheckFloat(strValue, False) Then
                    tb.Selected = True
                    ErrorProvider.SetError(DataGridView1, _
                        "Kérem, adjon meg egy számot!")
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This returns False when a 1 appears after a 0 that itself followed a 1. loop32 records that
    ''' a filled floor was seen and loop33 records a gap after it. Example: [0,1,1,0] gives True,
    ''' but [1,0,1] gives False.
    ''' </summary>
    Private Function FloorFillCheck(ByVal x As ArrayList) As Boolean
        'Van közte üres szint ?
        Dim loop32, loop33, i As Integer
        loop32 = 0
        loop33 = 0
        For i = 0 To x.Count - 1
            If CInt(x.Item(i)) = 1 Then
                If loop33 = 1 Then 'ha volt üres előtte és egy jelöltet találtunk
                    Return False
                Else
                    loop32 = 1
                End If
            Else
                If loop32 = 1 Then 'ha volt kitöltött
                    loop33 = 1
                End If
            End If
        Next
        Return True
    End Function

    Private Shared Function IsEmptyCell(ByVal v As Object) As Boolean
        ' A cell counts as empty only when it is Nothing or DBNull. An empty string is therefore
        ' not empty here, although the main loop in FormClosing skips it.
        Return v Is Nothing OrElse IsDBNull(v)
    End Function

    Private Sub DataGridView1_CellMouseClick( _
    ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
    End Sub

    Private Sub DataGridView1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit
        If DataGridView1.SelectedCells.Count = 1 Then
            Dim tr As Boolean = DataGridView1.CurrentCell.ColumnIndex = 1 Or DataGridView1.CurrentCell.ColumnIndex = 2
        End If
    End Sub
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        ' After a valid end height, this writes end minus the height in column 3 of the row above
        ' into the start cell two rows down. When each floor has one sheet, that is the floor row
        ' above and the next floor's sheet. Example: end 4.5, floor height 3, so the next start is
        ' 1.5.
        If e.ColumnIndex = 2 Then   'A végmagasság vált
            ' Any exception, such as a row index outside the grid at the first or last rows, is
            ' caught, and no value is written.
            Try
                Dim tb As DataGridViewTextBoxCell = TryCast(row.Cells(e.ColumnIndex), DataGridViewTextBoxCell)
                If Not tb Is Nothing Then
                    Dim strValue As String = tb.EditedFormattedValue
                    If Not strValue.Equals("") AndAlso FormSupport.CheckFloat(strValue, False) Then
                        Dim tb1 As DataGridViewTextBoxCell
                        Dim rw1 As DataGridViewRow = DataGridView1.Rows(e.RowIndex - 1) 'sor előtti sor, ahol a startot kivonjuk
                        tb1 = TryCast(rw1.Cells(e.ColumnIndex + 1), DataGridViewTextBoxCell)
                        Dim eh As String = tb1.EditedFormattedValue
                        If Not eh.Equals("") AndAlso FormSupport.CheckFloat(eh, False) Then
                            DataGridView1.Rows(e.RowIndex + 2).Cells(1).Value = CStr(CDbl(strValue) - CDbl(eh))
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
