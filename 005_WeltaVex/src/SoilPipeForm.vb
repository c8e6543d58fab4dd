' Collects a gradient and a fixing mode in a dialog, and keeps both in shared fields so later
' openings of the form start from the last accepted values. On load it restores the saved
' gradient, fills the fixing combo from the FixHold table and selects the remembered fixing. When
' PipeSystem is 8, the gradient box is disabled, not checked and read as 0. Only closing with OK
' checks the gradient and copies the values into the shared fields.
Option Compare Text
Imports System.ComponentModel
Imports WeltaVex.Database
Public Class SoilPipeForm

#Region "Variables"
    ''' <summary>
    ''' -1 means no fixing has been chosen yet, so the first load reads it from the project.
    ''' </summary>
    Private Shared LastFixing As Integer = -1
#End Region

#Region "Properties"

    ''' <summary>
    ''' Gives 0 when PipeSystem is 8 or the box is empty, instead of parsing the text.
    ''' </summary>
    Public ReadOnly Property Gradient() As Double
        Get
            If Not PipeSystem = 8 And Not GradientTextBox.Text.Equals("") Then Return ToDouble(GradientTextBox.Text)
            Return 0
        End Get
    End Property

    Public Shared SaveGradient As Double

    Public ReadOnly Property FixHold() As Integer
        Get
            Return ComboBox_FixHold.SelectedIndex
        End Get
    End Property

#End Region

    Private Sub SoilPipeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GradientLabel.Text = "Lejtés:"
        ' A saved gradient of exactly 0 counts as nothing saved, so the box stays blank.
        If SaveGradient <> 0 Then GradientTextBox.Text = SaveGradient.ToString

        Label_FixHold.Text = "Rögzítési mód:"
        Dim dt As Table = DatabaseManager.Instance("FixHold")
        FillComboBox(ComboBox_FixHold, dt, "id", "FixHold", "", False, "", "", Nothing, "", False)

        ' The project is checked only after the combo is filled, but before its properties are
        ' read.
        If ProjectMan.ProjectManager.Instance.Project Is Nothing Then
            MsgBox("Nem tudok projektet megnyitni!")
            Close()
            Exit Sub
        End If

        If LastFixing = -1 Then LastFixing = CInt(ProjectMan.ProjectManager.Instance.Project.GetProperty("VacuumRoofFixMode"))
        SetComboValue(ComboBox_FixHold, LastFixing)

        'kettős folyó rajzolása
        DualDrawingCheckBox.Checked = False
        UpdateDual()

        'kettős folyó koordináták beállítása
        DualXTextBox.Text = ""
        DualYTextBox.Text = ""
        DualZTextBox.Text = ""
        GradientTextBox.Enabled = Not PipeSystem = 8
    End Sub

    Private Sub GradientTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GradientTextBox.Validating
        If Not PipeSystem = 8 AndAlso Not GradientTextBox.Text.Equals("") AndAlso Not CheckFloat(GradientTextBox.Text, False) Then
            e.Cancel = True
            ErrorProvider.SetError(GradientTextBox, "Az értéknek számnak kell lennie")
        Else
            e.Cancel = False
            ErrorProvider.Clear()
        End If
    End Sub

    Private Sub SoilPipeForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any other result closes without checks and keeps the earlier saved values.
        If Not Me.DialogResult = Windows.Forms.DialogResult.OK Then Exit Sub

        'az ellenőrzések csak akkor fussanak le, ha a form eredménye OK
        'különben nem létező objektumokra gyilkolászik
        ErrorProvider.Clear()

        ' Unlike Validating, this check also rejects an empty box, so OK needs a number.
        If Not PipeSystem = 8 AndAlso (GradientTextBox.Text.Equals("") Or Not CheckFloat(GradientTextBox.Text, False)) Then
            e.Cancel = True
            GradientTextBox.Select()
            ErrorProvider.SetError(GradientTextBox, "Az értéknek számnak kell lennie")
        Else
            SaveGradient = Gradient
            LastFixing = FixHold
        End If
    End Sub

    Private Sub SystemComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SystemComboBox.SelectedIndexChanged
        ' The fixing combo and the gradient box are switched opposite ways by the same test.
        ComboBox_FixHold.Enabled = PipeSystem = 8
        GradientTextBox.Enabled = Not PipeSystem = 8
    End Sub
End Class
