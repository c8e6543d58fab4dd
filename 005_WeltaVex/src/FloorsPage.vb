' Edits a project's list of floors in a grid, one row per floor with a name and a height column.
' Read loads each floor through AddFloor, which keeps the floor's handle in the row's Tag. The
' Floors property rebuilds floor objects from the rows, with that Tag as the handle.
' CellValidating checks heights while editing, and OnPageNext blocks leaving the page while any
' cell is empty.
Option Compare Text

Public Class FloorsPage

    Public ReadOnly Property Floors() As List(Of ProjectMan.Project.Floor)
        Get
            Dim floorList As New List(Of ProjectMan.Project.Floor)
            Dim row As DataGridViewRow
            Dim floor As ProjectMan.Project.Floor

            For Each row In tblFloors.Rows
                floor = New ProjectMan.Project.Floor
                floor.Name = row.Cells("colName").Value.ToString
                floor.Height = CInt(row.Cells("colHeight").Value)
                ' Rows added with the new-floor button have no Tag, so their floors get an empty
                ' handle.
                If row.Tag Is Nothing Then
                    floor.Handle = ""
                Else
                    floor.Handle = CStr(row.Tag)
                End If
                floorList.Add(floor)
            Next

            Return floorList
        End Get
    End Property

    Public Sub AddFloor(ByVal name As String, ByVal height As Integer, ByVal handle As String)
        Dim i As Integer
        ' Both this method and the Load handler call AddColumns, so the columns exist whichever
        ' runs first.
        AddColumns()
        i = tblFloors.Rows.Add
        With tblFloors.Rows(i)
            .Tag = handle
            .Cells("colName").Value = name
            .Cells("colHeight").Value = height
        End With
    End Sub

    Private Sub AddColumns()
        ' The column count check stops a second call from adding duplicate columns.
        If tblFloors.ColumnCount = 0 Then
            tblFloors.Columns.Add("colName", "Név")
            tblFloors.Columns.Add("colHeight", "Magasság (mm)")
        End If
    End Sub

    Friend Overrides Function OnPageNext() As Boolean
        Dim row As DataGridViewRow
        Dim field As String

        ErrorProvider.Clear()
        ' The loop stops at the first empty cell it finds. For example, a row named "A" with a
        ' blank height gets its height cell selected, an error shown on the grid, and False
        ' returned, so the page is not left.
        For Each row In tblFloors.Rows
            For Each field In {"colName", "colHeight"}
                If row.Cells(field).Value Is Nothing OrElse row.Cells(field).Value.ToString.Equals("") Then
                    row.Cells(field).Selected = True
                    ErrorProvider.SetError(tblFloors, "Minden mezőt ki kell tölteni!")
                    Return False
                End If
            Next
        Next

        Return MyBase.OnPageNext()
    End Function

    Friend Overrides Sub Read(ByVal proj As ProjectMan.Project)
        Dim floorList As List(Of ProjectMan.Project.Floor)
        Dim floor As ProjectMan.Project.Floor

        floorList = proj.Floors
        For Each floor In floorList
            AddFloor(floor.Name, floor.Height, floor.Handle)
        Next
    End Sub


    Friend Overrides Sub Write(ByVal proj As ProjectMan.Project)

    End Sub

    Private Sub FloorsPage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Caption = "Emeletek adatai"
        Me.btnNewFloor.Text = "Új szint"
        Me.btnDelFloor.Text = "Szint törlés"
        AddColumns()
    End Sub

    Private Sub btnNewFloor_Click(sender As System.Object, e As System.EventArgs) Handles btnNewFloor.Click
        tblFloors.Rows.Add()
    End Sub

    Private Sub btnDelFloor_Click(sender As System.Object, e As System.EventArgs) Handles btnDelFloor.Click

        If tblFloors.SelectedRows.Count > 0 Then
            ' A whole selected row is removed first; then, if any cells are still selected, the
            ' row of the first selected cell is removed too.
            tblFloors.Rows.Remove(tblFloors.SelectedRows(0))
        End If
        If tblFloors.SelectedCells.Count > 0 Then
            tblFloors.Rows.RemoveAt(tblFloors.SelectedCells(0).RowIndex)
        End If
    End Sub

    Private Sub tblFloors_CellValidating(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) _
       Handles tblFloors.CellValidating

        Dim newCell As DataGridViewTextBoxCell
        Dim txt As String
        Dim row As DataGridViewRow

        ErrorProvider.Clear()
        row = tblFloors.Rows(e.RowIndex)

        ' Column 1 is the height column, because AddColumns adds the name column first.
        If e.ColumnIndex = 1 Then
            newCell = TryCast(row.Cells(e.ColumnIndex), DataGridViewTextBoxCell)
            If newCell IsNot Nothing Then
                txt = CStr(newCell.EditedFormattedValue)
                ' Empty text passes this check and is caught later by OnPageNext; other text must
                ' be accepted by FormSupport.CheckInteger.
                If Not (txt.Equals("") OrElse FormSupport.CheckInteger(txt, True)) Then
                    newCell.Selected = True
                    ErrorProvider.SetError(tblFloors, _
                        "Az értéknek pozitív egész számnak kell lennie")
                    ' Cancelling keeps the cell in edit mode until a valid value is entered.
                    e.Cancel = True
                End If
            End If
        End If

    End Sub
End Class
