''' <summary>
''' A dialog for picking a pipe family, diameter and system, where the diameter and system lists are
''' refilled from the pipefamily_diameter and pipefamily_system tables whenever the family changes,
''' filtered to that family. The shared Save fields hold the last choices across all instances of
''' the form and are used to preselect entries. Each selection handler updates them, and a validated
''' OK close writes them again. Load compares m_InitFamily with -1 to decide whether to lock the
''' family combo. Closing with OK is cancelled until all three combos pass validation.
''' </summary>
Public Class PlanPipeForm
    Public Shared SaveFamily As Integer
    Public Shared SaveSystem As Integer
    Public Shared SaveDiameter As String

#Region "Properties"
    ''' <summary>
    ''' Family id that Load locks the combo to unless it is -1; it holds its default unless
    ''' InitFamily is called before the form loads.
    ''' </summary>
    Private m_InitFamily As Integer

    Public ReadOnly Property Family As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.FamilyComboBox)
        End Get
    End Property

    Public ReadOnly Property PipeSystem As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.SystemComboBox)
        End Get
    End Property

    Public ReadOnly Property Diameter As String
        Get
            Return FormSupport.GetComboValueStr(Me.DiameterComboBox)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Only Load reads this value, so it must be called before the form is shown.
    ''' </summary>
    Public Sub InitFamily(ByVal f As Integer)
        m_InitFamily = f
    End Sub

    ''' <summary>
    ''' Writes only the shared fields, so it changes preselection for every instance of the form,
    ''' not just this one.
    ''' </summary>
    Public Sub Init(ByVal Family As Integer, ByVal Diameter As String, ByVal Sys As Integer)
        SaveFamily = Family
        SaveDiameter = Diameter
        SaveSystem = Sys
    End Sub

    Private Sub PlanPipeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.FamilyLabel.Text = "Család:"
        Me.DiameterLabel.Text = "Átmérő:"
        Me.SystemLabel.Text = "Rendszer:"
        Me.Text = "Cső"

        FormSupport.FillComboBox(Me.FamilyComboBox, "pipefamily", "familyid", "family", True)
        ' When this changes the selection, FamilyComboBox_SelectedIndexChanged fires, refilling
        ' the diameter and system lists and reselecting the saved values.
        If m_InitFamily <> -1 Then
            Me.FamilyComboBox.Enabled = False
            FormSupport.SetComboValue(Me.FamilyComboBox, m_InitFamily)
        Else
            Me.FamilyComboBox.Enabled = True
            FormSupport.SetComboValue(Me.FamilyComboBox, SaveFamily)
        End If
        Me.OKBtn.Text = "OK"
        Me.CancelBtn.Text = "Mégsem"
    End Sub

    Private Sub PlanPipeForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel and any other result close without validation and leave the saved values as the
        ' handlers last set them.
        If Me.DialogResult <> DialogResult.OK Then
            Exit Sub
        End If
        Me.ErrorProvider.Clear()
        ' Ha jól van kitöltve akkor save-ljük, illetve visszaadjuk az értéket.      
        If Not FormSupport.CheckComboBox(Me.ErrorProvider, Me.FamilyComboBox, "Kérem, adja meg a családot!") Then
            ' The nesting stops at the first combo CheckComboBox flags, so only one error shows at
            ' a time; any flag falls through to e.Cancel.
            If Not FormSupport.CheckComboBox(Me.ErrorProvider, Me.DiameterComboBox, "Kérem, adja meg az átmérőt!") Then
                If Not FormSupport.CheckComboBox(Me.ErrorProvider, Me.SystemComboBox, "Kérem, adja meg a rendszert!") Then
                    ' if all ok...
                    SaveFamily = Me.Family
                    SaveSystem = Me.PipeSystem
                    SaveDiameter = Me.Diameter
                    Exit Sub
                End If
            End If
        End If
        ' Keeps the dialog open so the user can fill in the flagged combo.
        e.Cancel = True
    End Sub

    Private Sub FamilyComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FamilyComboBox.SelectedIndexChanged
        If Me.FamilyComboBox.SelectedItem IsNot Nothing Then
            ' Stored at once, so a later instance preselects this family even if this dialog is
            ' cancelled.
            SaveFamily = CInt(CType(Me.FamilyComboBox.SelectedItem, ComboItem).Id)
        End If
        ' Cleared before the check, so a family selection of -1 leaves the dependent list empty.
        Me.DiameterComboBox.Items.Clear()
        If Me.FamilyComboBox.SelectedIndex <> -1 Then
            Dim i As Database.Table.Index
            i = Database.DatabaseManager.Instance("pipefamily_diameter").GetIndex("familyid", "familyid")
            i.SetFilter(FormSupport.GetComboValue(Me.FamilyComboBox))                ' Csak az adott family-hez tartozó diameterek érdekelnek
            FormSupport.FillComboBox(Me.DiameterComboBox, i.FilterDataSet, "diameter", Nothing, "", True)
            ' Tries to reselect the shared diameter within the newly filtered list.
            FormSupport.SetComboValue(Me.DiameterComboBox, SaveDiameter)
        End If

        Me.SystemComboBox.Items.Clear()
        If Me.FamilyComboBox.SelectedIndex <> -1 Then
            Dim i As Database.Table.Index
            i = Database.DatabaseManager.Instance("pipefamily_system").GetIndex("familyid", "familyid")
            i.SetFilter(FormSupport.GetComboValue(Me.FamilyComboBox))                 ' Csak az adott family-hez tartozó systemak érdekelnek
            ' Uses systemid as the value and system as the display text, whereas the diameter list
            ' uses the diameter for both.
            FormSupport.FillComboBox(Me.SystemComboBox, i.FilterDataSet, "systemid", "system", "", True)
            FormSupport.SetComboValue(Me.SystemComboBox, SaveSystem)

        End If
    End Sub

    Private Sub DiameterComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiameterComboBox.SelectedIndexChanged
        ' Ezt azért van benne, mert a family-filter itt csak egyetlen système-re korlátozta, és azt kell alul kiválasztani
        If Me.DiameterComboBox.SelectedItem IsNot Nothing Then
            ' Diameter ids are kept as strings, unlike the integer family and system ids.
            SaveDiameter = CStr(CType(Me.DiameterComboBox.SelectedItem, ComboItem).Id)
            Dim i As Database.Table.Index
            i = Database.DatabaseManager.Instance("pipefamily_diameter").GetIndex("familyid_diameter", "familyid", "diameter")
            ' Filters on both family and diameter, then moves the filtered set to its first row
            ' only when at least one row matches, since an empty set has no row to move to.
            i.SetFilter(FormSupport.GetComboValue(Me.FamilyComboBox), FormSupport.GetComboValue(Me.DiameterComboBox))
            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
            End If
        End If

    End Sub

    Private Sub SystemComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemComboBox.SelectedIndexChanged
        If Me.SystemComboBox.SelectedItem IsNot Nothing Then
            ' Keeps the shared system in step with the user's pick before OK is pressed.
            SaveSystem = CInt(CType(Me.SystemComboBox.SelectedItem, ComboItem).Id)
        End If
    End Sub

End Class
