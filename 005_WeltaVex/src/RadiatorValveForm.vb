' Dialog for choosing a radiator valve through three linked combo boxes: manufacturer, then group,
' then type. Choosing a manufacturer reloads the groups, and choosing a group reloads the types.
' Each change is written to shared arrays indexed by m_Idx, so the next instance with the same
' index reopens on the same choices. Initialize must run before the form is used, because it sets
' that index and starts the chain of loads. The read-only properties expose the final choice, and
' FormClosing checks that all three levels are set before an OK close.
Option Compare Text
Imports WeltaVex.Database

Public Class RadiatorValveForm
	''' <summary>
	''' Slot (0 or 1) into the shared save arrays and suffix of the "use" column used to filter
	''' rows; any other value overflows the two-element arrays.
	''' </summary>
	Private m_Idx As Integer
	''' <summary>
	''' Declared with upper bound 1, so each array has two slots; being Shared, they outlive the
	''' form and are seen by every instance.
	''' </summary>
	Private Shared m_SaveManufacturer(1) As Integer
	Private Shared m_SaveGroup(1) As Integer
	Private Shared m_SaveTypeId(1) As String
  Public ReadOnly Property Manufacturer() As Integer
    Get
      If ManufacturerComboBox.SelectedItem IsNot Nothing AndAlso ManufacturerComboBox.SelectedItem.GetType() Is GetType(ComboItem) Then
        Dim comboItem As ComboItem = CType(ManufacturerComboBox.SelectedItem, ComboItem)
        Return CType(comboItem.Id, Integer)
      End If
      ' -1 means no manufacturer is chosen; callers compare against it rather than against
      ' Nothing.
      Return (-1)
    End Get
  End Property
  Public ReadOnly Property Group() As Integer
    Get
      If GroupComboBox.SelectedItem IsNot Nothing AndAlso GroupComboBox.SelectedItem.GetType() Is GetType(ComboItem) Then
        Dim comboItem As ComboItem = CType(GroupComboBox.SelectedItem, ComboItem)
        Return CType(comboItem.Id, Integer)
      End If
      Return (-1)
    End Get
  End Property
  Public ReadOnly Property ValveName() As String
    Get
      ' Built from the visible texts, so an empty combo leaves only separating spaces, e.g. "A B "
      ' when no type is chosen.
      Return ManufacturerComboBox.Text & " " & GroupComboBox.Text & " " & TypeIdComboBox.Text
    End Get
  End Property
	Public ReadOnly Property TypeId() As String
		Get
			If TypeIdComboBox.SelectedItem IsNot Nothing AndAlso TypeIdComboBox.SelectedItem.GetType() Is GetType(ComboItem) Then
				Dim comboItem As ComboItem = CType(TypeIdComboBox.SelectedItem, ComboItem)
				Return CType(comboItem.Id, String)
			End If
			Return Nothing
		End Get
	End Property
	Public ReadOnly Property Diameter() As String
		Get
			If TypeIdComboBox.SelectedItem IsNot Nothing AndAlso TypeIdComboBox.SelectedItem.GetType() Is GetType(ComboItem) Then
				Dim comboItem As ComboItem = CType(TypeIdComboBox.SelectedItem, ComboItem)
				Return CType(comboItem.Tag, ComboItemTag).Diameter
			End If
			Return Nothing
		End Get
	End Property
	Public ReadOnly Property Connectivity() As Integer
		Get
			If TypeIdComboBox.SelectedItem IsNot Nothing AndAlso TypeIdComboBox.SelectedItem.GetType() Is GetType(ComboItem) Then
				Dim comboItem As ComboItem = CType(TypeIdComboBox.SelectedItem, ComboItem)
				Return CType(comboItem.Tag, ComboItemTag).Connectivity
			End If
			' Nothing in an Integer function yields 0, so "no selection" cannot be told apart from
			' a stored connectivity of 0.
			Return Nothing
		End Get
	End Property
	Public ReadOnly Property Edge() As Boolean
		Get
			If TypeIdComboBox.SelectedItem IsNot Nothing AndAlso TypeIdComboBox.SelectedItem.GetType() Is GetType(ComboItem) Then
				Dim comboItem As ComboItem = CType(TypeIdComboBox.SelectedItem, ComboItem)
				Return CType(comboItem.Tag, ComboItemTag).Edge
			End If
			' Likewise returns False when nothing is selected.
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' Per-valve row data kept on each type item so the Diameter, Connectivity and Edge properties
	''' need no second database lookup.
	''' </summary>
	Private Class ComboItemTag
		Public Diameter As String
		Public Connectivity As Integer
		Public Edge As Boolean
    Public Sub New(ByVal diam As String, ByVal conn As Integer, ByVal e As Boolean)
      Diameter = diam
      Connectivity = conn
      Edge = e
    End Sub
	End Class
  Public Sub Initialize(ByVal idx As Integer)
    m_Idx = idx
    ' Loading manufacturers sets a selection, which raises the change event and so fills groups
    ' and types in turn.
    LoadManufacturers()
  End Sub
  Private Sub RadiatorValveForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Text = "Radiátor szelep"
		ManufacturerLabel.Text = "Gyártó:"
		GroupLabel.Text = "Csoport:"
		NameLabel.Text = "Név:"
	End Sub
  Private Sub LoadManufacturers()
    ManufacturerComboBox.Items.Clear()
    Dim t As Table = DatabaseManager.Instance("radiatormanufacturer")
    If t Is Nothing Then
      Return
    End If
    ' Index over column "use" plus m_Idx (e.g. "use1" for index 1), filtered to True so only
    ' manufacturers enabled for this slot are listed.
    Dim indexVisibleFalse As Table.Index = t.GetIndex("use" & m_Idx.ToString, "use" & m_Idx.ToString)
    indexVisibleFalse.SetFilter(True)
    indexVisibleFalse.FilterDataSet.First()
    Do While Not indexVisibleFalse.FilterDataSet.Eof
      Dim comboToAdd As ComboItem = New ComboItem(indexVisibleFalse.FilterDataSet.Fields.FieldByName("id").Value, indexVisibleFalse.FilterDataSet.Fields.FieldByNameLang("name").Value.ToString())
      ManufacturerComboBox.Items.Add(comboToAdd)
      indexVisibleFalse.FilterDataSet.Next()
    Loop
		' Sorting happens after filling, so positions change; SetManufacturer therefore matches by
		' Id, not by index.
		ManufacturerComboBox.Sorted = True
		' The saved value starts as 0, so on first use the item with Id 0 is chosen if present,
		' otherwise the first item.
		SetManufacturer(m_SaveManufacturer(m_Idx))
  End Sub
  Private Sub SetManufacturer(ByVal value As Integer)
    For i As Integer = 0 To ManufacturerComboBox.Items.Count - 1
      ' Compares the boxed Id with the boxed Integer using Equals, so both must be the same type
      ' to match.
      If Not (ManufacturerComboBox.Items(i) Is Nothing) And CType(ManufacturerComboBox.Items(i), ComboItem).Id.Equals(value) Then
        ManufacturerComboBox.SelectedIndex = i
        Return
      End If
    Next
    ' No saved match falls back to the first item, and an empty list clears the selection to -1.
    If ManufacturerComboBox.Items.Count > 0 Then
      ManufacturerComboBox.SelectedIndex = 0
    Else
      ManufacturerComboBox.SelectedIndex = -1
    End If
  End Sub
  Private Sub LoadGroups()
    GroupComboBox.Items.Clear()
    ' With no manufacturer the group list stays empty; the saved group is kept for later.
    If ManufacturerComboBox.SelectedItem Is Nothing Then Return
    Dim manufacturerId As Integer = CType(CType(ManufacturerComboBox.SelectedItem, ComboItem).Id, Integer)
    Dim t As Table = DatabaseManager.Instance("radiatormanufacturergroup")
    If t Is Nothing Then
      Return
    End If
    Dim i As Table.Index = t.GetIndex("manufacturer", "manufacturer")
    i.SetFilter(manufacturerId)
    i.FilterDataSet.First()
    Do While Not i.FilterDataSet.Eof
      GroupComboBox.Items.Add(New ComboItem(i.FilterDataSet.Fields.FieldByName("id").Value, i.FilterDataSet.Fields.FieldByNameLang("name").Value.ToString()))
      i.FilterDataSet.Next()
    Loop
		GroupComboBox.Sorted = True
		SetGroup(m_SaveGroup(m_Idx))
  End Sub
  Private Sub SetGroup(ByVal value As Integer)
    For i As Integer = 0 To GroupComboBox.Items.Count - 1
      If Not (GroupComboBox.Items(i) Is Nothing) And CType(GroupComboBox.Items(i), ComboItem).Id.Equals(value) Then
        GroupComboBox.SelectedIndex = i
        Return
      End If
    Next
    If GroupComboBox.Items.Count > 0 Then
      GroupComboBox.SelectedIndex = 0
    Else
      GroupComboBox.SelectedIndex = -1
    End If
  End Sub
  Private Sub LoadTypeIds()
    TypeIdComboBox.Items.Clear()
    TypeIdComboBox.Sorted = True
    If ManufacturerComboBox.SelectedItem Is Nothing Then Return
    Dim manufacturerId As Integer = CType(CType(ManufacturerComboBox.SelectedItem, ComboItem).Id, Integer)
    If GroupComboBox.SelectedItem Is Nothing Then Return
    Dim groupId As Integer = CType(CType(GroupComboBox.SelectedItem, ComboItem).Id, Integer)
    Dim t As Table = DatabaseManager.Instance("radiatorvalve")
    If t IsNot Nothing Then
      ' Composite index on manufacturer, group and the slot's "use" column; the three filter
      ' values below must match that column order.
      Dim valveIndex As Table.Index = t.GetIndex("manufacturer_group_use" & m_Idx.ToString, "manufacturer", "group", "use" & m_Idx.ToString)
      valveIndex.SetFilter(manufacturerId, groupId, True)
      valveIndex.FilterDataSet.First()
      Do While Not valveIndex.FilterDataSet.Eof
        Dim valveName As String = ""
        Dim idField As Field = valveIndex.FilterDataSet.Fields.FieldByName("typeid")
        Dim nameField As Field = valveIndex.FilterDataSet.Fields.FieldByNameLang("name")
        If nameField IsNot Nothing AndAlso nameField.Value IsNot Nothing Then
          valveName = nameField.Value.ToString()
        End If
        ' Empty or missing localized name falls back to the type id, so the item text is e.g. "V10
        ' - 15" rather than " - 15".
        If valveName.Equals("") Then
          valveName = idField.Value.ToString()
        End If
        Dim comboToAdd As ComboItem = New ComboItem(idField.Value, valveName & " - " & valveIndex.FilterDataSet.Fields.FieldByName("diameter").Value.ToString())
        comboToAdd.Tag = New ComboItemTag(CType(valveIndex.FilterDataSet.Fields.FieldByName("diameter").Value, String), CType(valveIndex.FilterDataSet.Fields.FieldByName("connectivity").Value, Integer), CType(valveIndex.FilterDataSet.Fields.FieldByName("edge").Value, Boolean))
        TypeIdComboBox.Items.Add(comboToAdd)
        valveIndex.FilterDataSet.Next()
      Loop
    End If
		' Restores the type saved for this slot; its initial value is Nothing, which never
		' matches, so the first item is picked.
		SetTypeId(m_SaveTypeId(m_Idx))
    If TypeIdComboBox.Items.Count > 0 And TypeIdComboBox.SelectedIndex = -1 Then
      TypeIdComboBox.SelectedIndex = 0
    End If
  End Sub
	Private Sub SetTypeId(ByVal aTypeId As String)
    For i As Integer = 0 To TypeIdComboBox.Items.Count - 1
			If Not (TypeIdComboBox.Items(i) Is Nothing) And CType(TypeIdComboBox.Items(i), ComboItem).Id.Equals(aTypeId) Then
				TypeIdComboBox.SelectedIndex = i
				Return
			End If
		Next
		If TypeIdComboBox.Items.Count > 0 Then
			TypeIdComboBox.SelectedIndex = 0
		Else
			TypeIdComboBox.SelectedIndex = -1
		End If
	End Sub
	Private Sub ManufacturerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManufacturerComboBox.SelectedIndexChanged
    If ManufacturerComboBox.SelectedItem IsNot Nothing Then
      ' The guard keeps the saved value when the selection becomes empty, e.g. while the list is
      ' cleared, so it can be restored later.
      m_SaveManufacturer(m_Idx) = CType(CType(ManufacturerComboBox.SelectedItem, ComboItem).Id, Integer)
    End If
    ' Cascades downward: reloading groups selects one, whose handler then reloads types.
    LoadGroups()
	End Sub
	Private Sub GroupComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupComboBox.SelectedIndexChanged
    If GroupComboBox.SelectedItem IsNot Nothing Then
      m_SaveGroup(m_Idx) = CType(CType(GroupComboBox.SelectedItem, ComboItem).Id, Integer)
    End If
    LoadTypeIds()
  End Sub
	Private Sub TypeIdComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeIdComboBox.SelectedIndexChanged
    If TypeIdComboBox.SelectedItem IsNot Nothing Then
      m_SaveTypeId(m_Idx) = CType(CType(TypeIdComboBox.SelectedItem, ComboItem).Id, String)
    End If
  End Sub
	Private Sub RadiatorValveForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Only an OK close is validated; Cancel closes without checks and without saving.
		If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then Return
		ErrorProvider.Clear()
		' Checks in cascade order and stops at the first empty level, keeping the close pending
		' and flagging that combo.
		If ManufacturerComboBox.SelectedIndex = -1 Then
			e.Cancel = True
			ManufacturerComboBox.[Select]()
			ErrorProvider.SetError(ManufacturerComboBox, "Kérem, adja meg a gyártót!")
		ElseIf GroupComboBox.SelectedIndex = -1 Then
			e.Cancel = True
			GroupComboBox.[Select]()
			ErrorProvider.SetError(GroupComboBox, "Kérem, adja meg a csoportot!")
		ElseIf TypeIdComboBox.SelectedIndex = -1 Then
			e.Cancel = True
			TypeIdComboBox.[Select]()
			ErrorProvider.SetError(TypeIdComboBox, "Kérem, adja meg a nevet!")
    Else
      ' Records the accepted choice again so the next dialog for this slot opens on it.
      m_SaveManufacturer(m_Idx) = Manufacturer
      m_SaveGroup(m_Idx) = Group
      m_SaveTypeId(m_Idx) = TypeId
    End If
  End Sub
End Class
