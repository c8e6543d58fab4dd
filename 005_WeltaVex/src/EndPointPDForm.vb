' Holds an end-point dialog with two equivalence factors, a plain one and a water one, which are
' passed to a wrapper object through a supplied setter method. On load, both boxes are pre-filled
' from one shared saved value. On closing, the entries are validated and the close is cancelled on
' bad input; otherwise the plain value is kept for the next form. The system combo box decides
' which of the two boxes is editable.
Option Compare Text

Public Class EndPointPDForm

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Shared by every instance, so it outlives a single form; it starts at 0 until a close
    ''' succeeds.
    ''' </summary>
    Private Shared m_SaveEquivalence As Double

    Public ReadOnly Property Equivalence As Double
        Get
            ' A blank box counts as 1, so a factor never goes unset.
            If EquivalenceTextBox.Text.Equals("") Then
                Return 1
            Else
                Return FormSupport.ToDouble(EquivalenceTextBox.Text)
            End If
        End Get
    End Property

    Public ReadOnly Property EquivalenceW As Double
        Get
            If EquivalenceWTextbox.Text.Equals("") Then
                Return 1
            Else
                Return FormSupport.ToDouble(EquivalenceWTextbox.Text)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The base values are set first, then each factor is set under its own key.
    ''' </summary>
    Protected Overrides Sub SetValues(ByVal w As WeltaVex.Objects.Wrapper, ByVal miSetValue As System.Reflection.MethodInfo)
        MyBase.SetValues(w, miSetValue)
        miSetValue.Invoke(w, New Object() {"NFactor", Equivalence})
        miSetValue.Invoke(w, New Object() {"NFactorW", EquivalenceW})
    End Sub

    Private Sub EndPointPDForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Name = "Végpont"
        EquivalenceLabel.Text = "Csapoló egyenérték"
        EquivalenceWLabel.Text = "Vizes csapoló egyenérték"
        EquivalenceTextBox.Text = m_SaveEquivalence.ToString
        EquivalenceWTextbox.Text = m_SaveEquivalence.ToString
        Me.Text = "Végpont"
    End Sub

    Private Sub EndPointPDForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The first box is checked on any close, the water box only when DialogResult is OK.
        If Not EquivalenceTextBox.Text.Equals("") AndAlso Not FormSupport.CheckFloat(EquivalenceTextBox.Text, False) Then
            e.Cancel = True
            EquivalenceTextBox.Select()
            ErrorProvider.SetError(EquivalenceTextBox, "Az értéknek pozitív számnak kell lennie")
        ElseIf Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not EquivalenceWTextbox.Text.Equals("") AndAlso Not FormSupport.CheckFloat(EquivalenceWTextbox.Text, False) Then
            e.Cancel = True
            EquivalenceWTextbox.Select()
            ErrorProvider.Clear()
            ErrorProvider.SetError(EquivalenceWTextbox, "Az értéknek pozitív számnak kell lennie")
        Else
            ErrorProvider.Clear()
            ' Only the plain value is saved, and it seeds both boxes on the next load.
            m_SaveEquivalence = Equivalence
        End If
    End Sub

    Private Sub onSystemChange(sender As Object, e As System.EventArgs) Handles SystemComboBox.SelectedIndexChanged
        Dim SystemValue As Integer = FormSupport.GetComboValueInt(SystemComboBox)
        ' System value 0 or 1 enables only the water box; any other value enables only the plain
        ' box.
        Dim EnableWater As Boolean = (SystemValue = 0 OrElse SystemValue = 1)
        EquivalenceWTextbox.Enabled = EnableWater
        EquivalenceTextBox.Enabled = Not EnableWater
    End Sub
End Class
