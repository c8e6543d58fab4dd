' The wall-editing part of the room form keeps each wall as a WallStruct in m_Walls, keyed by the
' integer stored in its WallListView item's Tag, and each wall holds its openings keyed the same
' way by OpeningListView Tags. A piece-count edit goes from the text box into the selected
' opening, then the wall's opening-area column is recomputed through OpeningAreaCalc. Changing the
' filtration mode swaps units and visible fields, and mode 0 reloads temperature and filtration
' defaults from the roomtype table. The validating handlers keep focus in a field until it passes
' CheckTextBoxInteger.
Imports WeltaVex.Database

Partial Public Class RoomForm
    Inherits System.Windows.Forms.Form

#Region "Falak szerkesztése"
    'Ez a két érték szárul hogy szerkesztés vagy számolás megy-e éppen

    Private Class WallStruct
        ''' <summary>
        ''' WallStruct is a class, so an instance taken from m_Walls is a reference to the stored
        ''' object, not a copy.
        ''' </summary>
        Public Laminated As Integer 'Szerkezet
        Public LaminatedName As String
        Public U As Double 'Hőátbocsátási tényező
        Public Siting As Integer 'É,Ék,K
        Public Inner As Boolean
        Public Heated As Boolean
        Public BesideTemperature As String 'Szomszédos helység hőmérséklete
        Public FloorLevel As Double
        ''' <summary>
        ''' Padllóba süllyesztett
        ''' </summary>
        Public FloorLevel_ As Boolean 'padlószint alatti
        Public Inclination As Integer
        ''' <summary>
        ''' Keys are the Tag values of the OpeningListView items, not their row positions.
        ''' </summary>
        Friend m_Openings As New Dictionary(Of Integer, OpeningStruct)
    End Class

    Private Class OpeningStruct
        Public OpeningType As String 'nyílászáró típusa
        Public Width As Double 'szélesség
        Public Height As Double 'magasság
        Public U As Double 'Hőátbocsátási tényező
        Public Piece As Integer
    End Class

    ''' <summary>
    ''' Unlike WallStruct, this is a value type copied on assignment, and it carries a summed
    ''' opening area and an index instead of an opening dictionary.
    ''' </summary>
    Structure WallStr
        Public Laminated As Integer 'Szerkezet
        Public LaminatedName As String
        Public U As Double
        Public Siting As Integer 'Oldalast
        Public Inner As Boolean
        Public BesideTemperature As String 'Szomszédos helység hőmérséklete
        Public Opening As Double 'nyílászáró felülete
        Public Index As Integer 'falaihoz
        Public FloorLevel As Double
        ''' <summary>
        ''' Padllóba süllyesztett
        ''' </summary>
        Public FloorLevel_ As Boolean 'padlószint alatti
        Public Inclination As Integer
    End Structure

    Structure OpeningStr
        Public OpeningType As String 'nyílászáró típusa
        Public Width As Double 'szélesség
        Public Height As Double 'magasság
        Public U As Double
        Public Piece As Integer
    End Structure

    Private Sub PieceTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PieceTextBox.TextChanged
        ' Nothing is done while m_Updating is set or unless both a wall and an opening are
        ' selected.
        If m_Updating OrElse WallListView.SelectedIndices.Count = 0 OrElse OpeningListView.SelectedIndices.Count = 0 Then Exit Sub
        Dim index As Integer = WallListView.SelectedIndices.Item(0)
        Dim key As Integer
        ' The Tag, not the row index, is the key into m_Walls.
        key = WallListView.Items(index).Tag()
        Dim wallItem As WallStruct
        wallItem = m_Walls(key)
        Dim OpeningIndex As Integer = OpeningListView.SelectedIndices.Item(0)
        Dim OpeningKey As Integer
        OpeningKey = OpeningListView.Items(OpeningIndex).Tag()
        Dim openingItem As OpeningStruct
        openingItem = wallItem.m_Openings(OpeningKey)
        ' Text that Convert.ToInt32 rejects (empty, non-numeric, beyond Int32) throws and is
        ' swallowed, so Piece keeps its old value and column 5 is rewritten with it; typing "3a"
        ' after "3" still shows 3.
        Try
            openingItem.Piece = Convert.ToInt32(PieceTextBox.Text)
        Catch
        End Try
        OpeningListView.Items(OpeningIndex).SubItems(5).Text = openingItem.Piece.ToString
        ' Remove then Add under the same key replaces the entry, since Add alone throws on an
        ' existing key.
        wallItem.m_Openings.Remove(OpeningKey)
        wallItem.m_Openings.Add(OpeningKey, openingItem)
        ' Column 6 gets the wall's opening area recomputed from the updated piece count.
        WallListView.Items(index).SubItems(6).Text = OpeningAreaCalc(wallItem).ToString
        m_Walls.Remove(key)
        m_Walls.Add(key, wallItem)
    End Sub

    Private Sub MainTabPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainTabPage.Click

    End Sub

    Private Sub WallsTabPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WallsTabPage.Click

    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Setting DialogResult on a modal form closes it and returns OK to the ShowDialog caller.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub FiltrationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FiltrationComboBox.SelectedIndexChanged
        ' Mode 0 is a per-hour rate defaulted from the room type, mode 1 shows the person field
        ' with a default of 30 m³, mode 2 is a flow in m³/óra; any other value leaves the controls
        ' untouched.
        Select Case GetComboValueInt(FiltrationComboBox)
            Case 0
                FiltrationUnit2Label.Visible = False
                FiltrationPersonTextBox.Visible = False
                FiltrationUnit1Label.Text = "/óra"
                FiltrationValueAdd()
            Case 1
                FiltrationUnit2Label.Visible = True
                FiltrationPersonTextBox.Visible = True
                FiltrationUnit1Label.Text = "m³"
                FiltrationValue = 30
            Case 2
                FiltrationUnit2Label.Visible = False
                FiltrationPersonTextBox.Visible = False
                FiltrationUnit1Label.Text = "m³/óra"
        End Select
    End Sub

    Private Sub FiltrationValueAdd()
        Try
            Dim num As Integer
            num = GetComboValueInt(TypeComboBox)
            ' Filters the roomtype table's "id" index by the selected room type and uses the first
            ' matching record only if its localized name is not Nothing.
            With DatabaseManager.Instance("roomtype")
                Dim index As Table.Index
                index = .GetIndex("id", "id")
                index.SetFilter(num)
                If index.FilterDataSet.RecordCount > 0 Then
                    If index.FilterDataSet.Fields.FieldByNameLang("name").Value IsNot Nothing Then
                        TemperatureTextBox.Text = index.FilterDataSet.Fields.FieldByName("temperature").Value
                        If GetComboValueInt(FiltrationComboBox) = 0 Then
                            ' The filtration default is copied only in mode 0, while the
                            ' temperature is always refreshed.
                            FiltrationValueTextBox.Text = index.FilterDataSet.Fields.FieldByName("filtration").Value
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FiltrationPersonTextBox_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FiltrationPersonTextBox.Validating
        ' Clearing first drops errors left by other fields; setting e.Cancel keeps focus here
        ' until the value passes.
        ErrorProvider.Clear()
        If CheckTextBoxInteger(ErrorProvider, FiltrationPersonTextBox, "Az értéknek pozitív egész számnak kell lennie", True) = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub NumberTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumberTextBox.TextChanged

    End Sub

    Private Sub HeatLoadValidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtHeatLoad.Validating

        ErrorProvider.Clear()
        ' Same positive-integer check as the person count, applied to the heat load.
        If CheckTextBoxInteger(ErrorProvider, txtHeatLoad, "Az értéknek pozitív egész számnak kell lennie", True) = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TextBox_CoolingTemp_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_CoolingTemp.Validating

        ErrorProvider.Clear()
        ' Same check for the cooling temperature.
        If CheckTextBoxInteger(ErrorProvider, TextBox_CoolingTemp, "Az értéknek pozitív egész számnak kell lennie", True) = False Then
            e.Cancel = True
        End If
    End Sub

#End Region

End Class
