' Adds a pressure field for a utility connection to the PCEPPDForm dialog. Pressure is parsed from
' the text box. SetValues passes it through the reflected setter under the name "Pressure", after
' the base values have been set. The last accepted pressure is kept in a shared field and prefills
' the box on load.
Option Compare Text

Public Class PublicConnectionPDForm
  Inherits PCEPPDForm

#Region " PressureLabel"

  Shared m_SavePressure As Double

#End Region

  Public Sub New()

    InitializeComponent()

  End Sub

  Public ReadOnly Property Pressure() As Double
    Get
      Return FormSupport.ToDouble(PressureTextBox.Text)
    End Get
  End Property

  Protected Overrides Sub SetValues(ByVal w As Objects.Wrapper, _
                                    ByVal miSetValue As System.Reflection.MethodInfo)
    MyBase.SetValues(w, miSetValue)

    miSetValue.Invoke(w, New Object() {"Pressure", Pressure})
  End Sub

  Private Sub PublicConnectionPDForm_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load

    Me.Name = "Közműcsatlakozás"
    PressureLabel.Text = "Nyomás [bar]"
    PressureTextBox.Text = m_SavePressure.ToString
    Text = "Közműcsatlakozás"
  End Sub

  Private Sub PublicConnectionPDForm_FormClosing(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.FormClosingEventArgs) _
  Handles MyBase.FormClosing
      If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
      ' An OK close is blocked only while the box is enabled and its text is empty or fails
      ' CheckFloat. For example, "" cancels the close, while a value that passes the check lets it
      ' proceed.
      e.Cancel = PressureTextBox.Enabled And (Not (PressureTextBox.Text <> "" _
                                          AndAlso FormSupport.CheckFloat(PressureTextBox.Text, True)))
      If e.Cancel Then
        PressureTextBox.Select()
        Me.ErrorProvider.SetError(PressureTextBox, "Az értéknek pozitív számnak kell lennie")
      Else
        Me.ErrorProvider.Clear()
        ' Saved only on an accepted OK close, so a cancelled dialog keeps the earlier value.
        m_SavePressure = Pressure
      End If
  End Sub

  Private Sub SystemComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
  Handles SystemComboBox.SelectedIndexChanged
    ' The Heating system disables the box, which also skips the pressure check on close.
    If Sys = Systems.Heating Then
      PressureTextBox.Enabled = False
    Else
      PressureTextBox.Enabled = True
    End If
  End Sub
End Class
