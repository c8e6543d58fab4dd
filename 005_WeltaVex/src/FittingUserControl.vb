Option Compare Text

''' <summary>
''' Fitting control: the family, type and elevation of EQFittingBaseUserControl plus the system the
''' new fitting belongs to.
''' </summary>
Public Class FittingUserControl

    ''' <summary>
    ''' Shared by every instance: the system preselected in the next dialog. It is stored on OK, and
    ''' DrawingManager stores the system of the pipe or connection a fitting was placed on.
    ''' </summary>
    Public Shared SaveSystem As Integer

    Public Overrides ReadOnly Property EQFittingType As EQFittingType
        Get
            Return WeltaVex.EQFittingType.Fitting
        End Get
    End Property

    ''' <summary>
    ''' The systems offered are those the type's row lists in its "&lt;type&gt;.system" table, as in
    ''' StrangValveControl; the saved system is selected when listed, otherwise the first.
    ''' </summary>
    Protected Overrides Sub TypeIdChanged()
        SystemComboBox.Items.Clear()
        If TypeIdComboBox.SelectedItem IsNot Nothing Then
            Dim t As FormSupport.TagStruct = DirectCast(DirectCast(TypeIdComboBox.SelectedItem, ComboItem).Tag, FormSupport.TagStruct)
            Dim tb As Database.Table = Database.DatabaseManager.Instance(t.Type.Name.ToLower & ".system")
            If tb IsNot Nothing Then
                Dim idx As Database.Table.Index = tb.GetIndex("rec_no", "rec_no")
                idx.SetFilter(t.RecID)
                FormSupport.FillComboBox(SystemComboBox, idx.FilterDataSet, "id", "system")
            End If
        End If
        FormSupport.SetComboValue(SystemComboBox, SaveSystem)
        MyBase.TypeIdChanged()
    End Sub

    Public Overrides Sub InitializeControls()
        MyBase.InitializeControls()
        SystemLabel.Text = "Rendszer:"
    End Sub

    Public Overrides Function ValidatingControls() As Boolean
        If Not MyBase.ValidatingControls() Then Return False
        If FormSupport.CheckComboBox(ErrorProvider, SystemComboBox, "Kérem, adja meg a rendszert!") Then Return False
        SaveSystem = FormSupport.GetComboValueInt(SystemComboBox)
        Return True
    End Function

    Protected Overrides Sub InitializeObject(ByVal obj As Objects.NonPipe)
        MyBase.InitializeObject(obj)
        obj.SetValue("System", FormSupport.GetComboValueInt(SystemComboBox))
    End Sub

    ''' <summary>
    ''' The base control already answers a type change (picture, form); subclasses wire their own
    ''' handler and call this one first.
    ''' </summary>
    Public Overridable Sub TypeIdComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
End Class
