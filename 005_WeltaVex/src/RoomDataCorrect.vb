Option Compare Text

Imports WeltaVex.Database

''' <summary>
''' Lets the user correct an imported WinWatt room before it is placed: number, name, room type
''' (preselected from the WinWatt type) and the temperature below the floor, where empty means the
''' floor borders the outside.
''' </summary>
Public Class RoomDataCorrect

    Public RoomDataCorrect_RoomNumber As String
    Public RoomDataCorrect_RoomName As String
    Public RoomDataCorrect_RoomType As Integer
    Public RoomDataCorrect_WWRoomType As String
    Public RoomDataCorrect_FloorTemperature As String = ""

    ''' <summary>
    ''' Fills the controls from the number and name set before; the room type is selected on load.
    ''' </summary>
    Public Sub Initialize()
        FormSupport.FillComboBox(TypeComboBox, DatabaseManager.Instance("roomtype"), "id", Nothing, "name", True)
        NumberTextBox.Text = RoomDataCorrect_RoomNumber
        NameTextBox.Text = RoomDataCorrect_RoomName
        FloorTemperatureTextBox.Text = RoomDataCorrect_FloorTemperature
    End Sub

    Private Sub RoomDataCorrect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Helyiség adatai"
        NumberLabel.Text = "Sorszám:"
        NameLabel.Text = "Név:"
        TypeLabel.Text = "Típus:"
        WWTypeLabel.Text = "WinWatt típus: " & RoomDataCorrect_WWRoomType
        FloorTemperatureLabel.Text = "Hőmérséklet alatta:"
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
        FormSupport.SetComboValue(TypeComboBox, RoomDataCorrect_RoomType)
    End Sub

    Private Sub RoomDataCorrect_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is checked and read back; an empty floor temperature is allowed.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        ErrorProvider.Clear()
        If NameTextBox.Text = "" Then
            ErrorProvider.SetError(NameTextBox, "Kérem, adja meg az értéket!")
            e.Cancel = True
        ElseIf FormSupport.CheckComboBox(ErrorProvider, TypeComboBox) Then
            e.Cancel = True
        ElseIf FloorTemperatureTextBox.Text <> "" AndAlso Not FormSupport.CheckTextBoxInteger(ErrorProvider, FloorTemperatureTextBox, "Az értéknek egész számnak kell lennie", False) Then
            e.Cancel = True
        Else
            RoomDataCorrect_RoomNumber = NumberTextBox.Text
            RoomDataCorrect_RoomName = NameTextBox.Text
            RoomDataCorrect_RoomType = FormSupport.GetComboValueInt(TypeComboBox)
            RoomDataCorrect_FloorTemperature = FloorTemperatureTextBox.Text
        End If
    End Sub
End Class
