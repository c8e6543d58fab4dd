<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents MainTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TimeFactorLabel As System.Windows.Forms.Label
    Friend WithEvents OuterTemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents HeightLabel As System.Windows.Forms.Label
    Friend WithEvents AreaLabel As System.Windows.Forms.Label
    Friend WithEvents TemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents WallsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents OuterTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OtherPowerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeFactorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AreaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OtherPowerLabel As System.Windows.Forms.Label
    Friend WithEvents SunHeatingPowerCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WallRemoveButton As System.Windows.Forms.Button
    Friend WithEvents WallAddButton As System.Windows.Forms.Button
    Friend WithEvents RoofComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FloorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RoofLabel As System.Windows.Forms.Label
    Friend WithEvents FloorLabel As System.Windows.Forms.Label
    Friend WithEvents OpeningsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LaminatedComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OpeningUTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpeningHeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpeningWidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpeningULabel As System.Windows.Forms.Label
    Friend WithEvents OpeningHeightLabel As System.Windows.Forms.Label
    Friend WithEvents OpeningWidthLabel As System.Windows.Forms.Label
    Friend WithEvents OpeningRemoveButton As System.Windows.Forms.Button
    Friend WithEvents OpeningAddButton As System.Windows.Forms.Button
    Friend WithEvents HeatingPowerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HeatingPowerLabel As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents FiltrationValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FiltrationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FiltrationLabel As System.Windows.Forms.Label
    Friend WithEvents SitingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SitingLabel As System.Windows.Forms.Label
    Friend WithEvents WallListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LaminatedColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SitingColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpeningListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TypeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents WidthColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents HeightColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents UColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FontSizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FontSizeLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Ground As System.Windows.Forms.TextBox
    Friend WithEvents FloorTemperatureCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label_Ground As System.Windows.Forms.Label
    Friend WithEvents RoofTemperatureCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label_Roof As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Roof As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Beside As System.Windows.Forms.CheckBox
    Friend WithEvents Label_Beside As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Beside As System.Windows.Forms.TextBox
    Friend WithEvents InnerColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BesideColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpeningsColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents LaminatedStructureButton As System.Windows.Forms.Button
    Friend WithEvents OpeningButton As System.Windows.Forms.Button
    Friend WithEvents OpeningComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents UValueColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents FloorHeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FloorHeightLabel As System.Windows.Forms.Label
    Friend WithEvents FloorHeightHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents InclinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InclinationLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents InclinationColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PieceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PieceLabel As System.Windows.Forms.Label
    Friend WithEvents PieceColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents FiltrationUnit2Label As System.Windows.Forms.Label
    Friend WithEvents FiltrationPersonTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FiltrationUnit1Label As System.Windows.Forms.Label
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents txtHeatLoad As Windows.Forms.TextBox
    Friend WithEvents lblHeatLoad As Windows.Forms.Label
    Friend WithEvents Label_CoolingTemp As Windows.Forms.Label
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents TextBox_CoolingTemp As Windows.Forms.TextBox
End Class
