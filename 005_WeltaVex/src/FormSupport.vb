' Shared WinForms helpers: number parsing that accepts either decimal separator, ErrorProvider
' checks for text and combo boxes, and routines that fill combo boxes and list views from
' DatabaseManager tables. Fill routines walk a DataSetBase with First, Eof and Next, wrap each
' record in a ComboItem or ListViewItem carrying its id, and report exceptions through
' ErrorHandler. The family combo filled by LoadFamiliesToComboBox drives LoadTypeIdsToComboBox and
' LoadHeightsToComboBox through its selected Id. Option Compare Text makes = and <> on strings
' case-insensitive, while .Equals stays case-sensitive.
Option Compare Text
Imports WeltaVex.Database
Imports WeltaVex.Objects

Public Module FormSupport
	''' <summary>
	''' A lone "-" gives 0, and two or more separators are left to the current culture. A single
	''' separator becomes the decimal point if the culture read it as grouping. Empty or unparsable
	''' text throws after one retry, and Nothing throws at once.
	''' </summary>
	Public Function ToDouble(ByVal s As String) As Double
		Dim Result As Double
		If s.Equals("-") Then
			Return 0
		End If
		s = s.Replace(" ", "")
		' True only for two or more separators, since stripping shortens s by their count:
		' "1.234.567" is 9 long and 7 once stripped.
		If s.Length - 1 > s.Replace(",", "").Replace(".", "").Length Then
			'if using both "." and "," as thousand separators, leave it to the system
			Return Convert.ToDouble(s)
		End If
		'otherwise replace the actually used thousand separator with "", and the other decimal separator to the actual one
		If s.Contains(".") Or s.Contains(",") Then
			Try
				' Equal values mean the culture treated the separator as grouping: where ","
				' groups, "1,5" reads 15, the same as "15", so it becomes "1.5" and yields 1.5.
				' Parse errors here are ignored and left to the retry below.
				If Convert.ToDouble(s) = Convert.ToDouble(s.Replace(",", "").Replace(".", "")) Then
					'check interpretation
					If s.Contains(".") Then
						s = s.Replace(".", ",")
					Else
						s = s.Replace(",", ".")
					End If
				End If
			Catch ex As Exception
			End Try
		End If
		Try
			Result = Convert.ToDouble(s)
		Catch ex As Exception
			' Retries once with the other separator, so "1.5" becomes "1,5"; a second failure
			' propagates to the caller.
			If s.Contains(".") Then
				s = s.Replace(".", ",")
			Else
				s = s.Replace(",", ".")
			End If
			Result = Convert.ToDouble(s)
		End Try
		Return Result
	End Function

	Public Function GetBoolValue(ByVal b As Boolean) As String
		Select Case b
			Case True
				Return "igaz"
			Case False
				Return "hamis"
		End Select
		Return ""
	End Function


	Public Function GetValueOfDomain(ByVal domain As String, ByVal key As Object, Optional ByVal keyField As String = "", Optional ByVal valueField As String = "") As String
		Return GetValueOfDomainObj(domain, key, keyField, valueField).ToString
	End Function

	''' <summary>
	''' Returns the value field (default "name", language-specific) of the first record in table
	''' domain whose key field (default "id") equals key, found through an index on the key field. A
	''' missing key, table, key field, index, value field or value gives an empty string.
	''' </summary>
	Public Function GetValueOfDomainObj(ByVal domain As String, ByVal key As Object, Optional ByVal keyField As String = "", Optional ByVal valueField As String = "") As Object
		If key IsNot Nothing Then
			Dim Table As Database.Table = DatabaseManager.Instance(domain)
			If Table IsNot Nothing Then
				If keyField.Equals("") Then
					keyField = "id"
				End If
				If valueField.Equals("") Then
					valueField = "name"
				End If
				Dim f1 As Field = Table.Fields.FieldByName(keyField)
				If f1 IsNot Nothing Then
					Dim Index As Database.Table.Index = Table.GetIndex(keyField, keyField)
					If Index IsNot Nothing Then
						Index.SetFilter(key)
						Dim f2 As Field = Index.FilterDataSet.Fields.FieldByNameLang(valueField)
						If f2 Is Nothing Then
							Return ""
						End If
						Index.FilterDataSet.First()
						If f2.Value IsNot Nothing Then
							Return f2.Value.ToString
						End If
					End If
				End If
			End If
		End If
		Return ""
	End Function

	''' <summary>
	''' Selects the first item whose Id equals v, else the first item, else -1. Items must be
	''' ComboItems or the cast throws. Id.Equals is the boxed value's Equals, so Integer 5 does not
	''' match Long 5 or "5".
	''' </summary>
	Public Sub SetComboValue(ByVal c As ComboBox, ByVal v As Object)
		For i = 0 To c.Items.Count - 1
			If Not c.Items(i) Is Nothing And CType(c.Items(i), WeltaVex.ComboItem).Id.Equals(v) Then
				c.SelectedIndex = i
				Exit Sub
			End If
		Next

		If c.Items.Count > 0 Then
			c.SelectedIndex = 0
		Else
			c.SelectedIndex = -1
		End If
	End Sub

	''' <summary>
	''' Matches Name with case-sensitive String.Equals. With no match, it adds a ComboItem with Id
	''' -1 and selects it at the index Items.Add reports, which also holds for sorted combos.
	''' </summary>
	Public Sub SetComboValueText(ByVal c As ComboBox, ByVal v As String)
		For i = 0 To c.Items.Count - 1
			If Not c.Items(i) Is Nothing And CType(c.Items(i), WeltaVex.ComboItem).Name.Equals(v) Then
				c.SelectedIndex = i
				Exit Sub
			End If
		Next
		Dim item As New WeltaVex.ComboItem(-1, v)
		c.SelectedIndex = c.Items.Add(item)
	End Sub

	''' <summary>
	''' Only a selection of exactly ComboItem counts; subclasses and other objects give Nothing.
	''' </summary>
	Public Function GetComboValue(ByVal c As ComboBox) As Object
		If Not c.SelectedItem Is Nothing AndAlso c.SelectedItem.GetType Is GetType(WeltaVex.ComboItem) Then
			Dim item As ComboItem = c.SelectedItem
			Return item.Id
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Id is converted late-bound, so a non-numeric Id throws. -1 means no selection and is also
	''' the Id of items added by SetComboValueText.
	''' </summary>
	Public Function GetComboValueInt(ByVal c As ComboBox) As Integer
		If Not c.SelectedItem Is Nothing AndAlso c.SelectedItem.GetType Is GetType(WeltaVex.ComboItem) Then
			Dim item As ComboItem = c.SelectedItem
			Return item.Id
		End If
		Return -1
	End Function

	Public Function GetComboValueStr(ByVal c As ComboBox) As String
		If Not c.SelectedItem Is Nothing AndAlso c.SelectedItem.GetType Is GetType(WeltaVex.ComboItem) Then
			Dim item As ComboItem = c.SelectedItem
			Return item.Id
		End If
		Return ""
	End Function

	Public Function CheckComboBox(ByVal ep As System.Windows.Forms.ErrorProvider, ByVal c As System.Windows.Forms.ComboBox) As Boolean
		Return CheckComboBox(ep, c, "Kérem, adja meg az értéket!")
	End Function


	''' <summary>
	''' Unlike the CheckTextBox functions, returns True when the check fails, after focusing the
	''' combo and showing msg. A passing check does not clear an earlier error.
	''' </summary>
	Public Function CheckComboBox(ByVal ep As System.Windows.Forms.ErrorProvider, ByVal c As System.Windows.Forms.ComboBox, ByVal msg As String) As Boolean
		If c.SelectedIndex = -1 Then
			c.Select()
			ep.SetError(c, msg)
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' True when the text converts to Int32, and is above zero if Positive is set. Empty,
	''' non-numeric or overflowing text shows msg and returns False.
	''' </summary>
	Public Function CheckTextBoxInteger(ByVal ep As System.Windows.Forms.ErrorProvider, ByVal c As System.Windows.Forms.TextBox, ByVal msg As String, Optional ByVal Positive As Boolean = False) As Boolean

		Try
			Dim i As Integer = Convert.ToInt32(c.Text)
			If Positive And i <= 0 Then
				ep.SetError(c, msg)
				Return False
			End If
		Catch ex As Exception
			ep.SetError(c, msg)
			Return False
		End Try

		Return True
	End Function


	Public Function CheckTextBoxDouble(ByVal ep As System.Windows.Forms.ErrorProvider, ByVal c As System.Windows.Forms.TextBox, ByVal msg As String, Optional ByVal Positive As Boolean = False, Optional ByVal minvalue As Double = 0, Optional ByVal minvaluemsg As String = "") As Boolean

		Try
			Dim d As Double = ToDouble(c.Text)
			If Positive And d <= 0 Then
				ep.SetError(c, msg)
				Return False
			End If

			If minvaluemsg <> "" AndAlso d < minvalue Then
				ep.SetError(c, minvaluemsg)
				Return False
			End If
		Catch ex As Exception
			ep.SetError(c, msg)
			Return False
		End Try

		Return True
	End Function

	Public Function CheckInteger(ByVal s As String, Optional ByVal Positive As Boolean = False) As Boolean

		Try
			Dim i As Integer = Convert.ToInt32(s)
			If Positive And i <= 0 Then
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public Function CheckFloat(ByVal s As String, Optional ByVal Positive As Boolean = False) As Boolean

		If s Is Nothing Then
			Return False
		End If

		If s.Equals("") Then
			Return False
		End If

		Try
			Dim d As Double = ToDouble(s)
			If Positive AndAlso d <= 0 Then
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function


	''' <summary>
	''' An unknown table name only empties the combo and applies sorted.
	''' </summary>
	Public Sub FillComboBox(ByVal c As ComboBox, ByVal table As String, ByVal id As String, Optional ByVal domain As String = Nothing, Optional ByVal sorted As Boolean = True)
		If DatabaseManager.Instance.Tables.Contains(table) Then
			Dim ds As DataSetBase = DatabaseManager.Instance(table)
			FillComboBox(c, ds, id, domain, "", sorted)
		Else
			c.Items.Clear()
			c.Sorted = sorted
		End If
	End Sub

	Public Sub FillComboBox(ByVal c As ComboBox, ByVal ds As Database.DataSetBase, ByVal id As String, Optional ByVal domain As String = Nothing, Optional ByVal name As String = "", Optional ByVal sorted As Boolean = True)
		FillComboBox(c, ds, id, domain, name, False, "", "", Nothing, "", sorted)
	End Sub

	''' <summary>
	''' Picks ids and text in one of three ways. With domain, a lookup dataset built from ds through
	''' lufield (default id) into the domain table supplies "id" and the language "name". With name,
	''' ds supplies the id and that language field. Otherwise the id is also the text. Each record
	''' passing the filter becomes one ComboItem, and items added before an exception stay.
	''' </summary>
	Public Sub FillComboBox(ByVal c As ComboBox, ByVal ds As Database.DataSetBase, ByVal id As String, ByVal domain As String, ByVal name As String, ByVal ByNameLang As Boolean, ByVal NameLangType As String, Optional ByVal Filtered As String = "", Optional ByVal FilterValue() As Object = Nothing, Optional ByVal lufield As String = "", Optional ByVal sorted As Boolean = True)
		c.Items.Clear()
		Try
			c.Sorted = sorted
			Dim idField As Database.Field = ds.Fields.FieldByName(id)
			Dim filterField As Database.Field = Nothing
			Dim showField As Database.Field
			Dim lookupDS As DataSetBase
			If (Not domain Is Nothing And domain <> "") Then
				If lufield = "" Then
					lufield = id
				End If
				Dim lookupTable As Table = DatabaseManager.Instance(domain)
				lookupDS = DatabaseSupport.LookupDataSet(ds, lufield, lookupTable)
				idField = lookupDS.Fields.FieldByName("id")
				lookupDS = DatabaseSupport.LookupDataSet(ds, lufield, lookupTable)
				idField = lookupDS.Fields.FieldByName("id")
				showField = lookupDS.Fields.FieldByNameLang("name")
			ElseIf (Not name.Equals("")) Then
				showField = ds.Fields.FieldByNameLang(name)
				lookupDS = ds
			Else
				showField = idField
				lookupDS = ds
			End If
			If Filtered <> "" Then
				filterField = lookupDS.Fields.FieldByName(Filtered)
			End If
			lookupDS.First()
			Do While Not lookupDS.Eof
				If filterField IsNot Nothing Then
					Dim fv As Boolean = False
					' A record is kept when its filter value equals any FilterValue element by
					' boxed Equals, so types must match. A Filtered name with no field disables
					' the filter, and a Nothing FilterValue throws into the Catch.
					For i = 0 To FilterValue.Length - 1
						If filterField.Value IsNot Nothing AndAlso filterField.Value.Equals(FilterValue(i)) Then
							fv = True
							Exit For
						End If
					Next
					If fv = False Then
						lookupDS.Next()
						Continue Do
					End If
				End If

				Dim Id4CB As Object = idField.Value()
				Dim StrShow As String = ""
				' Text comes from the "hun" column of the first namelang record matching
				' NameLangType and the id as a string. With no match the text stays empty rather
				' than using showField.
				If ByNameLang Then
					Dim namelangtable As Database.Table = DatabaseManager.Instance("namelang")
					If namelangtable IsNot Nothing Then
						Dim f As Field = namelangtable.Fields.FieldByName("HUN".ToLower)
						If f IsNot Nothing Then
							Dim namelangindex As Table.Index = namelangtable.GetIndex("type_typeid", "type", "typeid")
							namelangindex.SetFilter(NameLangType, Id4CB.ToString)
							If namelangindex.FilterDataSet.RecordCount > 0 Then
								namelangindex.FilterDataSet.First()
								Dim f_lang As Field = namelangindex.FilterDataSet.Fields.FieldByName("HUN".ToLower)
								If Not f_lang Is Nothing AndAlso Not f_lang.Value Is Nothing Then
									StrShow = f_lang.Value.ToString
								End If
							End If
						End If
					Else
						' Without a namelang table this ByVal flag is switched off, so this record
						' and later ones use showField.
						ByNameLang = False
					End If
				End If

				If Not ByNameLang Then
					Dim val As Object = showField.Value
					If val IsNot Nothing Then
						StrShow = val.ToString
					End If
				End If

				Dim ComboItem As New ComboItem(Id4CB, StrShow)
				c.Items.Add(ComboItem)
				lookupDS.Next()
			Loop
		Catch ex As Exception
			WeltaVex.ErrorHandler.Instance.ErrorMessage(ex)
		End Try
	End Sub

	''' <summary>
	''' Builds one row per record. Each name maps to its language field, else the plain field, and
	''' the id goes into the row's Tag. Only column 0 can take namelang text, which is kept even
	''' when empty. A name matching no field makes reading Value throw into the Catch.
	''' </summary>
	Public Sub FillListView(ByVal l As ListView, ByVal ds As Database.DataSetBase, ByVal id As String, ByVal names() As String, Optional ByVal ByNameLang As Boolean = False, Optional ByVal NameLangType As String = "", Optional ByVal Filtered As String = "", Optional ByVal FilterValue As String = "")
		l.Items.Clear()
		Try
			Dim filterField As Database.Field = Nothing
			If Filtered <> "" Then
				filterField = ds.Fields.FieldByName(Filtered)
			End If

			Dim idField As Database.Field = ds.Fields.FieldByName(id)
			Dim showFields As New List(Of Database.Field)
			For Each s As String In names
				Dim showField As Database.Field = ds.Fields.FieldByNameLang(s)
				If showField Is Nothing Then
					showField = ds.Fields.FieldByName(s)
				End If
				showFields.Add(showField)
			Next
			ds.First()
			Do While Not ds.Eof
				' The CStr comparison is case-insensitive under Option Compare Text. A Filtered
				' name with no field throws here.
				If Filtered <> "" AndAlso CStr(filterField.Value) <> FilterValue Then
					ds.Next()
					Continue Do
				End If

				Dim listitem(showFields.Count - 1) As String
				Dim Id4CB As Object = idField.Value()
				For i = 0 To showFields.Count - 1
					Dim val As Object = showFields(i).Value
					listitem(i) = ""
					If ByNameLang And i = 0 Then
						Dim namelangtable As Database.Table = DatabaseManager.Instance("namelang")
						If namelangtable IsNot Nothing Then
							Dim f As Field = namelangtable.Fields.FieldByName("HUN".ToLower)
							If f IsNot Nothing Then
								Dim namelangindex As Table.Index = namelangtable.GetIndex("type_typeid", "type", "typeid")
								namelangindex.SetFilter(NameLangType, Id4CB.ToString)
								If namelangindex.FilterDataSet.RecordCount > 0 Then
									namelangindex.FilterDataSet.First()
									Dim f_lang As Field = namelangindex.FilterDataSet.Fields.FieldByName("HUN".ToLower)
									If Not f_lang Is Nothing AndAlso Not f_lang.Value Is Nothing Then
										listitem(i) = f_lang.Value.ToString
									End If
								End If
							End If
						Else
							ByNameLang = False
						End If
					End If
					If Not ByNameLang Or i <> 0 Then
						If Not val Is Nothing Then
							listitem(i) = val.ToString
						End If
					End If
				Next
				Dim ListViewItem As New ListViewItem(listitem)
				ListViewItem.Tag = Id4CB
				l.Items.Add(ListViewItem)
				ds.Next()
			Loop
		Catch ex As Exception
			WeltaVex.ErrorHandler.Instance.ErrorMessage(ex)
		End Try
	End Sub

	''' <summary>
	''' Lists, sorted by name, the families with at least one record in the table named by typ's
	''' lowercased name, using the family id as Id. It exits early without a family table or with a
	''' type not derived from Wrapper. typ Nothing or a missing table leaves the combo empty.
	''' </summary>
	Public Sub LoadFamiliesToComboBox(ByVal c As ComboBox, ByVal typ As System.Type)
		c.Items.Clear()

		Dim familyTable As Table = Database.DatabaseManager.Instance("family")
		If familyTable Is Nothing Then Exit Sub
		Dim GroupedType As Table

		If typ Is Nothing Then
			GroupedType = Nothing
		Else
			If Not typ.IsSubclassOf(GetType(WeltaVex.Objects.Wrapper)) Then Exit Sub

			Dim famList As New Dictionary(Of Integer, String)

			Dim tableName As String = typ.Name.ToLower()
			GroupedType = Database.DatabaseManager.Instance(tableName)

			If GroupedType IsNot Nothing Then
				familyTable.First()
				Dim familyIndex As Database.Table.Index
				Do Until familyTable.Eof()
					familyIndex = GroupedType.GetIndex("family", "family")
					familyIndex.SetFilter(familyTable.Fields.FieldByName("id").Value)
					If familyIndex.FilterDataSet.RecordCount > 0 Then
						Dim id As Integer = familyTable.Fields.FieldByName("id").Value
						' Guards against a family id repeated in the family table.
						If Not famList.ContainsKey(id) Then
							famList.Add(id, familyTable.Fields.FieldByNameLang("name").Value.ToString)
						End If
					End If
					familyTable.Next()
				Loop
			End If

			For Each fam As Integer In famList.Keys
				c.Items.Add(New WeltaVex.ComboItem(fam, famList(fam)))
			Next
		End If

		' Set after filling, so the items already added get sorted.
		c.Sorted = True
	End Sub


	''' <summary>
	''' Passed to LoadTypeIdsToComboBox: Filter sees the current record and returns False to skip
	''' it.
	''' </summary>
	Public Interface RecordFilterer
		Function Filter(ByVal ds As Database.DataSetBase) As Boolean
	End Interface

	''' <summary>
	''' Stored in each type-id ComboItem's Tag: the RecordID, the requested type, and defaultheight
	''' or 0 when absent.
	''' </summary>
	Public Structure TagStruct
		Public RecID As Integer
		Public Type As Type
		Public DefaultHeight As Double
	End Structure

	Public Sub LoadTypeIdsToComboBox(ByVal c As ComboBox, ByVal familyC As ComboBox, ByVal typ As System.Type)
		LoadTypeIdsToComboBox(c, familyC, typ, Nothing)
	End Sub

	''' <summary>
	''' Lists the records of typ's table in the family selected in familyC, with typeid as Id. Text
	''' comes from namelang "hun" for the family, type name and typeid, else the record's language
	''' "name", else the typeid. An index not found by name is added with its fields before
	''' filtering. With no family selected or a non-Wrapper type, the combo stays empty.
	''' </summary>
	Public Sub LoadTypeIdsToComboBox(ByVal c As ComboBox, ByVal familyC As ComboBox, ByVal typ As System.Type, ByVal filterer As RecordFilterer)
		c.Items.Clear()
		c.Sorted = True
		If familyC.SelectedItem Is Nothing Then Exit Sub

		Dim f As Integer = CType(familyC.SelectedItem, WeltaVex.ComboItem).Id
		Dim GroupedType As Table

		If typ Is Nothing Then
			GroupedType = Nothing
		Else
			If Not typ.IsSubclassOf(GetType(WeltaVex.Objects.Wrapper)) Then Exit Sub
			Dim tableName As String = typ.Name.ToLower()
			If DatabaseManager.Instance.Tables.Contains(tableName) Then
				GroupedType = Database.DatabaseManager.Instance(tableName)
				Dim nlt As Table = Database.DatabaseManager.Instance("namelang")
				If Not GroupedType Is Nothing Then
					Dim familyIndex As Table.Index = GroupedType("family")
					If familyIndex Is Nothing Then
						familyIndex = GroupedType.AddIndex("family")
						familyIndex.AddField("family")
					End If
					familyIndex.SetFilter(f)
					familyIndex.FilterDataSet.First()
					Do Until familyIndex.FilterDataSet.Eof()
						If filterer IsNot Nothing AndAlso Not filterer.Filter(familyIndex.FilterDataSet) Then
							familyIndex.FilterDataSet.Next()
							Continue Do
						End If
						Dim strShow As String = ""
						Dim val As Object = familyIndex.FilterDataSet.Fields.FieldByName("typeid")
						If nlt IsNot Nothing AndAlso nlt.Fields.FieldByName("HUN".ToLower) IsNot Nothing Then
							Dim lankey As Table.Index = nlt("family_type_typeid")
							If lankey Is Nothing Then
								lankey = nlt.AddIndex("family_type_typeid")
								lankey.AddField("family")
								lankey.AddField("type")
								lankey.AddField("typeid")
							End If
							' The namelang type key is typ.Name in its original case, unlike the
							' lowercased table name.
							lankey.SetFilter(f, typ.Name, val.Value)
							lankey.FilterDataSet.First()
							Dim fl As Field = lankey.FilterDataSet.Fields.FieldByName("HUN".ToLower)
							If fl IsNot Nothing AndAlso fl.Value IsNot Nothing Then
								strShow = fl.Value.ToString()
							End If
						End If
						If strShow.Equals("") Then
							Dim fl As Field = familyIndex.FilterDataSet.Fields.FieldByNameLang("name")
							If fl IsNot Nothing AndAlso fl.Value IsNot Nothing Then
								strShow = fl.Value.ToString()
							End If
						End If
						If strShow.Equals("") Then
							strShow = val.Value.ToString()
						End If
						Dim item As New ComboItem(val.Value, strShow)
						Dim tagStructure As TagStruct
						tagStructure.RecID = familyIndex.FilterDataSet.Fields.RecordID
						tagStructure.Type = typ
						Dim fldef As Field = familyIndex.FilterDataSet.Fields.FieldByName("defaultheight")
						If fldef IsNot Nothing AndAlso fldef.Value IsNot Nothing Then
							tagStructure.DefaultHeight = Convert.ToDouble(fldef.Value)
						Else
							tagStructure.DefaultHeight = 0.0
						End If
						item.Tag = tagStructure
						c.Items.Add(item)
						familyIndex.FilterDataSet.Next()
					Loop
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Fills the two combos with the distinct heights and lengths of the selected family's records,
	''' then puts an item with Id -1 first and selects it. A missing family selection, type or table
	''' leaves both combos empty, without that item.
	''' </summary>
	Public Sub LoadHeightsToComboBox(ByVal heightComboBox As ComboBox, ByVal lengthComboBox As ComboBox, ByVal familyComboBox As ComboBox, ByVal typ As System.Type)
		heightComboBox.Items.Clear()
		heightComboBox.Sorted = False

		lengthComboBox.Items.Clear()
		lengthComboBox.Sorted = False

		If familyComboBox.SelectedItem Is Nothing Then Exit Sub

		Dim f As Integer = CType(familyComboBox.SelectedItem, WeltaVex.ComboItem).Id
		If typ Is Nothing Then
			Exit Sub
		End If

		If Not typ.IsSubclassOf(GetType(WeltaVex.Objects.Wrapper)) Then Exit Sub

		Dim tableName As String = typ.Name.ToLower()
		If Not DatabaseManager.Instance.Tables.Contains(tableName) Then Exit Sub

		Dim GroupedType As Table = Database.DatabaseManager.Instance(tableName)

		If GroupedType Is Nothing Then Exit Sub

		' SortedDictionary orders the values numerically and drops duplicates. The combos stay
		' unsorted because text sorting would put 100 before 20.
		Dim heightTree As New System.Collections.Generic.SortedDictionary(Of Double, ComboItem)
		Dim lengthTree As New System.Collections.Generic.SortedDictionary(Of Double, ComboItem)

		Dim familyIndex As Table.Index = GroupedType.GetIndex("family", "family")
		familyIndex.SetFilter(f)

		familyIndex.FilterDataSet.First()
		Dim val As Double
		Do Until familyIndex.FilterDataSet.Eof()
			' Converted late-bound to Double, so a non-numeric value throws to the caller, since
			' nothing here catches it.
			val = familyIndex.FilterDataSet.Fields.FieldByName("height").Value
			If Not heightTree.ContainsKey(val) Then
				heightTree.Add(val, New WeltaVex.ComboItem(val, val))
			End If

			val = familyIndex.FilterDataSet.Fields.FieldByName("length").Value
			If Not lengthTree.ContainsKey(val) Then
				lengthTree.Add(val, New WeltaVex.ComboItem(val, val))
			End If

			familyIndex.FilterDataSet.Next()
		Loop

		For Each key As Double In heightTree.Keys
			heightComboBox.Items.Add(heightTree(key))
		Next

		For Each key As Double In lengthTree.Keys
			lengthComboBox.Items.Add(lengthTree(key))
		Next

		heightComboBox.Items.Insert(0, New WeltaVex.ComboItem(-1, "<mind>"))
		heightComboBox.SelectedIndex = 0

		lengthComboBox.Items.Insert(0, New WeltaVex.ComboItem(-1, "<mind>"))
		lengthComboBox.SelectedIndex = 0
	End Sub

End Module
