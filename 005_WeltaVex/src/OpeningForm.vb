' Lets the user edit a list of openings (name, width, height, U value and type) held in memory,
' and writes the list back to the user table "openings" when the form closes with OK. On load,
' FillOpeningStrs reads every row into m_OpeningStrsD, keyed by id. FillOpeningListView then shows
' one list row per entry, and each row's Tag carries that id. Selecting a row copies its values
' into the editors, and each editor's change handler updates both the list cell and the dictionary
' entry found through that Tag. Choosing a type shows that type's permitted U, and CompareU turns
' the U box red when the entered value breaks it. Option Compare Text makes the string comparisons
' below ignore case.
Option Compare Text

Imports Microsoft.VisualBasic
Imports System.Resources.ResourceManager
Imports System.Math
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports WeltaVex.Database
Imports WeltaVex.Expressions

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry


Public Class OpeningForm

    ''' <summary>
    ''' Because this is a Structure, a value read from m_OpeningStrsD is a copy. The editing
    ''' handlers change that copy and must store it back under its id, or the edit is lost.
    ''' </summary>
    Private Structure OpeningStr
        Public id As Integer
        Public name As String
        Public OpeningType As Integer
        Public Width As Double
        Public Height As Double
        Public U As Double
    End Structure

    ''' <summary>
    ''' Keyed by opening id, this dictionary, not the list view, is what gets saved. List rows find
    ''' their entry through the id kept in their Tag.
    ''' </summary>
    Dim m_OpeningStrsD As New Dictionary(Of Integer, OpeningStr)
    ''' <summary>
    ''' Holds the highest id seen so far, and new openings get this value plus one. It is never
    ''' lowered on removal: with ids 1 to 5 loaded and 5 removed, the next new opening still gets 6.
    ''' </summary>
    Dim maxopeningid As Integer = 0

    Dim openingcounter As Integer

    Dim m_LoadFailed As Boolean = False

    Private Sub OpeningForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Nyílászárók"


        ColumnHeader1.Text = ""
        ColumnHeader2.Text = "Megnevezés"
        ColumnHeader3.Text = "Szélesség [mm]"
        ColumnHeader4.Text = "Magasság [mm]"
        ColumnHeader6.Text = "Típus"

        AddButton.Text = "Új"
        CancelBtn.Text = "Mégse"
        OpeningRemoveButton.Text = "Töröl"

        AffordableULabel.Text = "Megengedett U:"
        UValueLabel.Text = ""


        FormSupport.FillComboBox(OpeningTypeComboBox, DatabaseManager.Instance("openingtype"), "id", Nothing, "name", True)

        FillOpeningStrs()
        FillOpeningListView()
    End Sub

    Private Sub WidthTextBox_Validating(sender As Object, e As CancelEventArgs) Handles WidthTextBox.Validating
        ErrorProvider1.Clear()
        ' A False result cancels validation, which keeps focus in the box until the value passes
        ' the check. The height and U boxes follow the same rule.
        If FormSupport.CheckTextBoxDouble(ErrorProvider1, WidthTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") = False Then

            e.Cancel = True
        End If

    End Sub

    Private Sub HeightTextBox_Validating(sender As Object, e As CancelEventArgs) Handles HeightTextBox.Validating
        ErrorProvider1.Clear()
        If FormSupport.CheckTextBoxDouble(ErrorProvider1, HeightTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TextBox1_Validating(sender As Object, e As CancelEventArgs) Handles UTextBox.Validating
        ErrorProvider1.Clear()
        If FormSupport.CheckTextBoxDouble(ErrorProvider1, UTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub NameTextBox_Validating(sender As Object, e As CancelEventArgs) Handles NameTextBox.Validating
        ErrorProvider1.Clear()
        If NameTextBox.Text = "" Or NameTextBox.Text = " " Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Any exception ends loading, keeping the rows read so far; it is reported and saving is then
    ''' skipped. A repeated id overwrites
    ''' the earlier entry.
    ''' </summary>
    Private Sub FillOpeningStrs()
        Try
            Dim tabl As WeltaVex.Database.Table = DatabaseManager.Instance.UserTable("openings")
            Dim OpeningStr As OpeningStr

            openingcounter = 0
            tabl.First()
            While tabl.Eof = False

                OpeningStr = New OpeningStr
                OpeningStr.id = tabl.Fields.FieldByName("id").Value
                OpeningStr.Height = tabl.Fields.FieldByName("height").Value
                OpeningStr.Width = tabl.Fields.FieldByName("width").Value
                OpeningStr.name = tabl.Fields.FieldByName("name").Value
                OpeningStr.OpeningType = tabl.Fields.FieldByName("type").Value
                OpeningStr.U = tabl.Fields.FieldByName("u").Value

                m_OpeningStrsD(OpeningStr.id) = OpeningStr

                If OpeningStr.id > maxopeningid Then
                    maxopeningid = OpeningStr.id
                End If
                openingcounter = openingcounter + 1
                tabl.Next()
            End While
        Catch ex As Exception
            m_LoadFailed = True
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FillOpeningListView()
        ' An exception here stops adding rows without any message, leaving the rows already added
        ' in place.
        Try
            For Each o As OpeningStr In m_OpeningStrsD.Values
                ' Cells follow the column order id, name, width, height, U, type name. The
                ' TextChanged handlers write back into cells 1 to 5 by these positions.
                Dim item As ListViewItem = New ListViewItem({CStr(o.id), o.name, CStr(o.Width), CStr(o.Height), CStr(o.U), GetOpeningType(o.OpeningType)})
                item.Tag = o.id

                OpeningListView.Items.Add(item)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the name of the first openingtype row with the given id, read through
    ''' FieldByNameLang. It returns an empty string when the table is missing or has no such row.
    ''' The While runs at most once, because its body returns.
    ''' </summary>
    Private Function GetOpeningType(ByVal id As Integer) As String
        Dim tabl As WeltaVex.Database.Table = DatabaseManager.Instance("openingtype")
        If tabl Is Nothing = False Then
            Dim ind As WeltaVex.Database.Table.Index = tabl.GetIndex("id", "id")
            ind.SetFilter(id)
            If ind.FilterDataSet.RecordCount > 0 Then
                ind.FilterDataSet.First()
                While ind.FilterDataSet.Eof = False
                    Return ind.FilterDataSet.Fields.FieldByNameLang("name").Value
                End While
            End If
        Else
            Return ""
        End If
        Return ""
    End Function

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Dim o As OpeningStr

        o = New OpeningStr
        o.id = maxopeningid + 1
        o.Height = 0
        o.U = 0
        o.Width = 0
        o.name = ""
        o.OpeningType = -1

        EnableAll()

        AddOpening(o)

        ' Selecting the new row raises SelectedIndexChanged, which loads its blank cells into the
        ' editors. Focusing the list then makes the selection visible.
        For Each item As ListViewItem In OpeningListView.Items
            If CInt(item.Tag) = o.id Then item.Selected = True
        Next
        OpeningListView.Select()
    End Sub

    ''' <summary>
    ''' Stores o.id as maxopeningid unconditionally, so callers must pass the highest id, as
    ''' AddButton_Click does. The list row starts with blank cells, so the editors show empty text
    ''' rather than the zeros held in the dictionary.
    ''' </summary>
    Private Sub AddOpening(ByVal o As OpeningStr)
        m_OpeningStrsD(o.id) = o

        ' Note the last opening id
        maxopeningid = o.id
        openingcounter = openingcounter + 1

        Dim item As ListViewItem = New ListViewItem({CStr(o.id), "", "", "", "", ""})
        item.Tag = o.id
        OpeningListView.Items.Add(item)
    End Sub

    ''' <summary>
    ''' Only an OK close after a complete load saves. Every stored opening is deleted, then the whole dictionary is
    ''' inserted again, blank new rows included.
    ''' </summary>
    Private Sub OpeningForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Each guard returns before anything in the table is touched.
        If DialogResult <> Windows.Forms.DialogResult.OK Then Return
        If e.Cancel Then Return
        If m_LoadFailed Then Return
        Dim nr As Integer
        Dim tabl As WeltaVex.Database.Table
        Dim ind As WeltaVex.Database.Table.Index
        Dim Strs As List(Of Integer) = New List(Of Integer)
        Dim insp As OpeningStr


        tabl = DatabaseManager.Instance.UserTable("openings")

        ' Ids are gathered in one full pass over the table; rows are deleted afterwards, in a
        ' separate pass through the id index.
        tabl.First()
        While tabl.Eof = False
            Strs.Add(tabl.Fields.FieldByName("id").Value)
            tabl.Next()
        End While

        ind = tabl.GetIndex("id", "id")

        ' Each filter pass deletes one matching row. An id stored twice appears twice in Strs, so
        ' both of its rows are removed.
        For Each nr In Strs
            ind.SetFilter(nr)
            If ind.FilterDataSet.RecordCount > 0 Then
                ind.FilterDataSet.First()
                If ind.FilterDataSet.RecordCount > 0 Then
                    ' Delete Strs
                    ind.FilterDataSet.Delete()
                End If
            End If
        Next

        ' Rows are written in the dictionary's enumeration order. A failed row does not stop the
        ' loop, so the remaining rows are still written.
        For Each insp In m_OpeningStrsD.Values
            tabl.Insert()
            ' If a field assignment or Post throws, that row is cancelled and not written. Its old
            ' row is already deleted, so the error is shown and the form stays open.
            Try
                tabl.Fields.FieldByName("id").Value = insp.id
                tabl.Fields.FieldByName("name").Value = insp.name
                tabl.Fields.FieldByName("width").Value = insp.Width
                tabl.Fields.FieldByName("height").Value = insp.Height
                tabl.Fields.FieldByName("u").Value = insp.U
                tabl.Fields.FieldByName("type").Value = insp.OpeningType
                tabl.Post()
            Catch ex As Exception
                tabl.Cancel()
                MsgBox(ex.Message)
                e.Cancel = True
            End Try

        Next
    End Sub

    Private Sub NameTextBox_TextChanged(sender As Object, e As EventArgs) Handles NameTextBox.TextChanged
        ' Text set by SelectOpening or ClearAll also arrives here, writing the shown value back to
        ' the selected entry.
        If OpeningListView.SelectedIndices.Count > 0 Then ' Change Name
            Dim i As Integer = OpeningListView.SelectedIndices(0)
            ' Get the strid
            Dim s As OpeningStr = m_OpeningStrsD(OpeningListView.Items(OpeningListView.SelectedIndices(0)).Tag)
            Try
                s.name = NameTextBox.Text
            Catch ex As Exception
            End Try

            ' The cell is updated even if the assignment failed, and the copy is then stored back
            ' under its id.
            OpeningListView.Items(i).SubItems(1).Text = NameTextBox.Text
            m_OpeningStrsD(s.id) = s
        End If
    End Sub

    Private Sub WidthTextBox_TextChanged(sender As Object, e As EventArgs) Handles WidthTextBox.TextChanged
        If OpeningListView.SelectedIndices.Count > 0 Then
            Dim i As Integer = OpeningListView.SelectedIndices(0)
            ' Get the strid
            Dim s As OpeningStr = m_OpeningStrsD(OpeningListView.Items(OpeningListView.SelectedIndices(0)).Tag)
            Try
                s.Width = FormSupport.ToDouble(WidthTextBox.Text)
            Catch ex As Exception
            End Try

            OpeningListView.Items(i).SubItems(2).Text = WidthTextBox.Text
            m_OpeningStrsD(s.id) = s
        End If
    End Sub

    Private Sub HeightTextBox_TextChanged(sender As Object, e As EventArgs) Handles HeightTextBox.TextChanged
        If OpeningListView.SelectedIndices.Count > 0 Then
            Dim i As Integer = OpeningListView.SelectedIndices(0)
            ' Get the strid
            Dim s As OpeningStr = m_OpeningStrsD(OpeningListView.Items(OpeningListView.SelectedIndices(0)).Tag)
            Try
                ' Same rule as width: an unparsable text leaves Height at its last parsed value.
                s.Height = FormSupport.ToDouble(HeightTextBox.Text)
            Catch ex As Exception
            End Try

            OpeningListView.Items(i).SubItems(3).Text = HeightTextBox.Text
            m_OpeningStrsD(s.id) = s
        End If
    End Sub

    Private Sub UTextBox_TextChanged(sender As Object, e As EventArgs) Handles UTextBox.TextChanged
        If OpeningListView.SelectedIndices.Count > 0 Then
            Dim i As Integer = OpeningListView.SelectedIndices(0)
            ' Get the strid
            Dim s As OpeningStr = m_OpeningStrsD(OpeningListView.Items(OpeningListView.SelectedIndices(0)).Tag)
            Try
                s.U = FormSupport.ToDouble(UTextBox.Text)
            Catch ex As Exception
            End Try

            OpeningListView.Items(i).SubItems(4).Text = UTextBox.Text
            m_OpeningStrsD(s.id) = s
        End If

        ' Rechecks the U box colour after every change, against the permitted U shown for the
        ' current type.
        CompareU()
    End Sub

    Private Sub OpeningTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OpeningTypeComboBox.SelectedIndexChanged
        If OpeningListView.SelectedIndices.Count > 0 Then
            Dim i As Integer = OpeningListView.SelectedIndices(0)
            ' Get the strid
            Dim s As OpeningStr = m_OpeningStrsD(OpeningListView.Items(OpeningListView.SelectedIndices(0)).Tag)
            Try
                ' If reading the combo value throws, the previous type stays in the dictionary,
                ' though the cell shows the combo text.
                s.OpeningType = FormSupport.GetComboValueInt(OpeningTypeComboBox)
            Catch ex As Exception
            End Try

            OpeningListView.Items(i).SubItems(5).Text = OpeningTypeComboBox.Text
            m_OpeningStrsD(s.id) = s
        End If

        ' Runs even with no row selected, so the permitted-U label follows the combo on its own.
        ' If several rows match, the label ends with the last one's value; any exception clears
        ' the label.
        Try
            Dim tabl As WeltaVex.Database.Table
            Dim ind As WeltaVex.Database.Table.Index
            tabl = DatabaseManager.Instance("openingtype")
            ind = tabl.GetIndex("id", "id")
            ind.SetFilter(FormSupport.GetComboValueInt(OpeningTypeComboBox))

            If ind.FilterDataSet.RecordCount > 0 Then
                ind.FilterDataSet.First()
                While ind.FilterDataSet.Eof = False
                    UValueLabel.Text = CStr(CDbl(ind.FilterDataSet.Fields.FieldByName("affordableu").Value))
                    ind.FilterDataSet.Next()
                End While
            End If
        Catch ex As Exception
            UValueLabel.Text = ""
        End Try

        CompareU()

    End Sub

    ''' <summary>
    ''' With nothing selected, SelectOpening(-1) empties and disables the editors.
    ''' </summary>
    Private Sub OpeningListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OpeningListView.SelectedIndexChanged
        If OpeningListView.SelectedIndices.Count > 0 Then
            Dim SelectedIndex As Integer = OpeningListView.SelectedIndices(0)

            OpeningRemoveButton.Enabled = True
            Try
                SelectOpening(SelectedIndex)
            Finally
            End Try
        Else
            OpeningRemoveButton.Enabled = False
            SelectOpening(-1)
        End If

    End Sub

    ''' <summary>
    ''' Values come from the row's cells, not the dictionary, except the type, which the list holds
    ''' only as a name. Setting each box raises its TextChanged handler, which writes the same value
    ''' back.
    ''' </summary>
    Private Sub SelectOpening(ByVal idx As Integer)
        If idx = -1 Then
            ClearAll()
        Else
            EnableAll()

            NameTextBox.Text = OpeningListView.Items(idx).SubItems(1).Text
            WidthTextBox.Text = OpeningListView.Items(idx).SubItems(2).Text
            HeightTextBox.Text = OpeningListView.Items(idx).SubItems(3).Text
            UTextBox.Text = OpeningListView.Items(idx).SubItems(4).Text
            FormSupport.SetComboValue(OpeningTypeComboBox, m_OpeningStrsD(OpeningListView.Items(idx).Tag).OpeningType)


        End If
    End Sub

    ''' <summary>
    ''' Clearing the texts raises the TextChanged handlers, which act on the selected row if one is
    ''' still selected.
    ''' </summary>
    Private Sub ClearAll()
        NameTextBox.Text = ""
        WidthTextBox.Text = ""
        HeightTextBox.Text = ""
        UTextBox.Text = ""

        NameTextBox.Enabled = False
        WidthTextBox.Enabled = False
        HeightTextBox.Enabled = False
        UTextBox.Enabled = False
        OpeningTypeComboBox.Enabled = False
    End Sub

    Private Sub EnableAll()
        NameTextBox.Enabled = True
        WidthTextBox.Enabled = True
        HeightTextBox.Enabled = True
        UTextBox.Enabled = True
        OpeningTypeComboBox.Enabled = True
    End Sub

    Private Sub OpeningRemoveButton_Click(sender As Object, e As EventArgs) Handles OpeningRemoveButton.Click

        ' ClearAll runs while the row is still selected, so its name and cells are blanked through
        ' the TextChanged handlers before the row is removed.
        ClearAll()
        ErrorProvider1.Clear()
        If OpeningListView.SelectedIndices.Count > 0 Then
            ' Get the index of the selected row
            Dim SelectedRowIndex As Integer = OpeningListView.SelectedIndices(0)
            ' Remove from the datastructure
            m_OpeningStrsD.Remove(OpeningListView.Items(SelectedRowIndex).Tag)
            openingcounter = openingcounter - 1
            ' Remove from the view
            OpeningListView.Items.RemoveAt(SelectedRowIndex)

            ' With three rows and index 2 removed, two rows remain, so index 1, the new last row,
            ' is selected. Removing index 0 instead selects the row that moved up into index 0.
            If OpeningListView.Items.Count > SelectedRowIndex Then
                ' Try to select the same place row
                OpeningListView.Items(SelectedRowIndex).Selected = True
            ElseIf OpeningListView.Items.Count > 0 Then
                ' Try to select the last one
                OpeningListView.Items(SelectedRowIndex - 1).Selected = True
            End If
            OpeningListView.Select()
        End If
    End Sub

    Private Sub CompareU()

        Try
            If UValueLabel.Text <> "" Then
                Dim t As Double = FormSupport.ToDouble(UValueLabel.Text)
                If UTextBox.Text <> "" Then
                    Dim f As Double = FormSupport.ToDouble(UTextBox.Text)
                    If f > t Then
                        UTextBox.ForeColor = Color.Red
                        Return
                    End If
                Else
                    UTextBox.ForeColor = Color.Red
                    Return
                End If
            End If
        Catch ex As Exception
        End Try
        UTextBox.ForeColor = Color.Black
    End Sub
End Class
