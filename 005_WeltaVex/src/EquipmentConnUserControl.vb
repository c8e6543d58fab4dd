' Lets the user describe one numbered connection of a piece of equipment: whether it is connected
' and, if so, which fitting kind, family, type id and direction it uses. UpdateDatabase scans each
' fitting type's table once per connection key, keeps the records that Filter accepts by diameter
' and connectivity, and caches the resulting kinds, families and type ids in shared tables keyed
' by CacheName and the index. The combos cascade from there: picking a kind reloads the families
' for that kind, and picking a family reloads the type ids for that kind and family. Initialize
' must run before the other methods, because CacheName and Filter read the fields it sets, and
' DataLoad and DataSave keep the choices in UserSettings. Text comparison here affects only the =
' and <> operators, such as the empty check in DataLoad; Equals and String.Compare calls keep
' their own rules.
Option Compare Text

Imports WeltaVex.Database

Public Class EquipmentConnUserControl
    Implements FormSupport.RecordFilterer

    ''' <summary>
    ''' The values 0 to 3 serve as combo values and are stored as Integer by DataSave, and
    ''' LoadDirections indexes its names array by them, so the declared order must match that array.
    ''' </summary>
    Public Enum FittingDirection
        Up
        Left
        Down
        Right
    End Enum

    ''' <summary>
    ''' Orders Type values by the NameOfType of a new Fitting instance of each, so every comparison
    ''' creates two instances and needs a parameterless constructor. When either value is not a Type
    ''' or does not create a Fitting, it returns 0 and the two compare equal. It is passed as the
    ''' comparer for the type column of the indexes in LoadFamilies and LoadTypeIds.
    ''' </summary>
    Private Class TypeComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim t1 As Type = TryCast(x, Type)
            Dim t2 As Type = TryCast(y, Type)
            If Not t1 Is Nothing AndAlso Not t2 Is Nothing Then
                Dim f1 As Objects.Fitting = TryCast(Activator.CreateInstance(t1, New Object() {}), Objects.Fitting)
                Dim f2 As Objects.Fitting = TryCast(Activator.CreateInstance(t2, New Object() {}), Objects.Fitting)
                If Not f1 Is Nothing AndAlso Not f2 Is Nothing Then
                    Return String.Compare(f1.NameOfType, f2.NameOfType)
                End If
            End If
            Return 0
        End Function
    End Class

    Private Structure DirPair
        Public dir As FittingDirection
        Public name As String
    End Structure

    ''' <summary>
    ''' Passed as the section of every UserSettings call, so all instances share one section and are
    ''' told apart by m_Name and by the index suffix in each key.
    ''' </summary>
    Private Const Table As String = "EquipmentConnUserControl"
    Private m_Type As Type
    Private m_Name As String
    ''' <summary>
    ''' Zero-based connection number; it is shown to the user as Index + 1 and appended to settings
    ''' keys, so index 0 stores under "Connection0", "Kind0" and so on.
    ''' </summary>
    Private m_Index As Integer
    Private m_Diameter As String
    Private m_Connectivity As Integer

    Public ReadOnly Property Connected() As Boolean
        Get
            Return ConnectedCheckBox.Checked
        End Get
    End Property

    Public ReadOnly Property Kind() As Type
        Get
            Return CType(FormSupport.GetComboValue(KindComboBox), Type)
        End Get
    End Property

    ''' <summary>
    ''' DataSave stores this FullName and DataLoad turns it back with Type.GetType. An empty string
    ''' means no kind, and DataLoad then restores nothing.
    ''' </summary>
    Public ReadOnly Property KindName() As String
        Get
            Dim k As Type = Kind
            If k Is Nothing Then
                Return ""
            End If
            Return k.FullName
        End Get
    End Property

    Public ReadOnly Property Family() As Integer
        Get
            Return FormSupport.GetComboValueInt(FamilyComboBox)
        End Get
    End Property

    Public ReadOnly Property TypeId() As String
        Get
            Return FormSupport.GetComboValueStr(TypeIdComboBox)
        End Get
    End Property

    Public ReadOnly Property Direction() As FittingDirection
        Get
            Return CType(FormSupport.GetComboValueInt(DirectionComboBox), FittingDirection)
        End Get
    End Property

    ''' <summary>
    ''' NUL separators keep the parts apart, so name "A1" with diameter "0" and name "A" with
    ''' diameter "10" give different keys. Connectivity 3 adds "3" at the end. A Nothing name or
    ''' diameter joins as an empty part.
    ''' </summary>
    Private Function CacheName() As String
        Return m_Name & ControlChars.NullChar & m_Diameter & ControlChars.NullChar & m_Connectivity.ToString()
    End Function

    ''' <summary>
    ''' Builds, once per name, index, diameter and connectivity, the kinds, families and type ids whose records pass Filter;
    ''' the Load methods then only read these tables.
    ''' </summary>
    Private Sub UpdateDatabase()
        ' The four cache tables are created on first use and then found by name through
        ' DatabaseManager.Instance, so every instance of this control shares them. conn_processed
        ' holds only the marker rows that record which keys have been scanned.
        Try
            Dim fam_table As Table = DatabaseManager.Instance("conn_processed")
            If fam_table Is Nothing Then
                fam_table = DatabaseManager.Instance.AddTable("conn_processed")
                With fam_table
                    .Fields.Add("name", GetType(String))
                    .Fields.Add("idx", GetType(Integer))
                    .Open()
                End With
            End If

            Dim kind_table As Table = DatabaseManager.Instance("conn_kind")
            If kind_table Is Nothing Then
                kind_table = DatabaseManager.Instance.AddTable("conn_kind")
                With kind_table
                    .Fields.Add("name", GetType(String))
                    .Fields.Add("idx", GetType(Integer))
                    .Fields.Add("type", GetType(Type))
                    .Fields.Add("typename", GetType(String))
                    .Open()
                End With
            End If

            Dim fam_conn_table As Table = DatabaseManager.Instance("conn_family")
            If fam_conn_table Is Nothing Then
                fam_conn_table = DatabaseManager.Instance.AddTable("conn_family")
                With fam_conn_table
                    .Fields.Add("name", GetType(String))
                    .Fields.Add("idx", GetType(Integer))
                    .Fields.Add("type", GetType(Type))
                    .Fields.Add("family", GetType(Integer))
                    .Fields.Add("familyname", GetType(String))
                    .Open()
                End With
            End If

            Dim tid_table As Table = DatabaseManager.Instance("conn_typeid")
            If tid_table Is Nothing Then
                tid_table = DatabaseManager.Instance.AddTable("conn_typeid")
                With tid_table
                    .Fields.Add("name", GetType(String))
                    .Fields.Add("idx", GetType(Integer))
                    .Fields.Add("type", GetType(Type))
                    .Fields.Add("family", GetType(Integer))
                    .Fields.Add("typeid", GetType(String))
                    .Fields.Add("typeidname", GetType(String))
                    .Open()
                End With
            End If

            ' The tables are created before this check, so the Load methods always find them; for
            ' an unnamed connection they simply match no rows.
            If m_Name Is Nothing OrElse m_Name.Equals("") Then
                Exit Sub
            End If

            ' we check if we processed this connection before
            Dim processed_index As Table.Index = fam_table.GetIndex("name_idx", "name", "idx")
            ' The processed marker and the stored rows are keyed on name, diameter and connectivity
            ' together with the index, so each connection is filtered on its own.
            processed_index.SetFilter(CacheName(), m_Index)
            ' The scan runs only while no marker row exists for this key. The marker is written
            ' after the loop, so an exception part way through leaves no marker and a later call
            ' scans again.
            If processed_index.FilterDataSet.RecordCount = 0 Then
                For Each t As Type In Objects.Fitting.FittingTypes
                    Dim type_table_name As String = t.Name.ToLower()
                    ' Each fitting type is looked up by its lowercased class name; types without
                    ' such a table add nothing.
                    If DatabaseManager.Instance.Tables.Contains(type_table_name) Then
                        Dim current As Table = DatabaseManager.Instance(type_table_name)
                        Dim var_table As Table = DatabaseManager.Instance("namelang")

                        If Not current Is Nothing Then
                            ' collect families
                            Dim families As New List(Of Integer)
                            current.First()
                            While Not current.Eof()
                                If Not Filter(current) Then
                                    current.Next()
                                    Continue While
                                End If

                                ' A missing or null family field gives family -1, and such records
                                ' still add a type id row under family -1.
                                Dim family_id As Integer = -1
                                Dim f_field As Field = current.Fields.FieldByName("family")
                                If Not f_field Is Nothing AndAlso Not f_field.Value Is Nothing Then
                                    family_id = CInt(f_field.Value)
                                End If

                                Dim id_field As Field = current.Fields.FieldByName("typeid")
                                ' Only records with a non-empty typeid add anything, whether type
                                ' id, family or kind rows.
                                If Not id_field Is Nothing AndAlso Not id_field.Value Is Nothing AndAlso Not id_field.Value.ToString().Equals("") Then
                                    Dim type_id_name As String = ""
                                    Dim type_id As Field = current.Fields.FieldByName("typeid")
                                    ' Display names are tried in this order: the "hun" column of
                                    ' the namelang row that matches family, type name and typeid,
                                    ' then the record's language-specific name field, and finally
                                    ' the raw typeid text.
                                    If Not var_table Is Nothing AndAlso Not var_table.Fields.FieldByName("HUN".ToLower()) Is Nothing Then
                                        Dim tv_index As Table.Index = var_table("family_type_typeid")
                                        If tv_index Is Nothing Then
                                            ' The index is created on the first need and stays on
                                            ' var_table, so later records reuse it.
                                            tv_index = var_table.AddIndex("family_type_typeid")
                                            tv_index.AddField("family")
                                            tv_index.AddField("type")
                                            tv_index.AddField("typeid")
                                        End If
                                        tv_index.SetFilter(family_id, t.Name, type_id.Value)
                                        tv_index.FilterDataSet.First()
                                        Dim cln As Field = tv_index.FilterDataSet.Fields.FieldByName("HUN".ToLower())
                                        If Not cln Is Nothing AndAlso Not cln.Value Is Nothing Then
                                            type_id_name = cln.Value.ToString()
                                        End If
                                    End If
                                    If type_id_name.Equals("") Then
                                        Dim name_field As Field = current.Fields.FieldByNameLang("name")
                                        If Not name_field Is Nothing AndAlso Not name_field.Value Is Nothing Then
                                            type_id_name = name_field.Value.ToString()
                                        End If
                                    End If
                                    If type_id_name.Equals("") Then
                                        type_id_name = type_id.Value.ToString()
                                    End If

                                    ' If any assignment or Post fails, Cancel drops the pending
                                    ' row before the exception is rethrown, so no half-filled row
                                    ' stays in the cache.
                                    tid_table.Insert()
                                    Try
                                        tid_table.Fields.FieldByName("name").Value = CacheName()
                                        tid_table.Fields.FieldByName("idx").Value = m_Index
                                        tid_table.Fields.FieldByName("type").Value = t
                                        tid_table.Fields.FieldByName("family").Value = family_id
                                        tid_table.Fields.FieldByName("typeid").Value = id_field.Value
                                        tid_table.Fields.FieldByName("typeidname").Value = type_id_name
                                        tid_table.Post()
                                    Catch
                                        tid_table.Cancel()
                                        Throw
                                    End Try

                                    ' Families are collected once per fitting type, so each family
                                    ' gets only one conn_family row for that type however many
                                    ' records share it.
                                    If Not families.Contains(family_id) Then
                                        families.Add(family_id)
                                    End If
                                End If

                                current.Next()
                            End While

                            ' A kind is listed only when at least one matching record with a type
                            ' id was found for it, even if none of its families is in the family
                            ' table.
                            If families.Count <> 0 Then
                                For Each ff As Integer In families
                                    Dim family_table As Table = DatabaseManager.Instance("family")
                                    If Not family_table Is Nothing Then
                                        Dim idx As Table.Index = family_table.GetIndex("id", "id")
                                        If Not idx Is Nothing Then
                                            idx.SetFilter(ff)
                                            ' Families with no row in the family table get no
                                            ' conn_family row, but their type id rows stay.
                                            If idx.FilterDataSet.RecordCount <> 0 Then
                                                fam_conn_table.Insert()
                                                Try
                                                    fam_conn_table.Fields.FieldByName("name").Value = CacheName()
                                                    fam_conn_table.Fields.FieldByName("idx").Value = m_Index
                                                    fam_conn_table.Fields.FieldByName("type").Value = t
                                                    fam_conn_table.Fields.FieldByName("family").Value = ff
                                                    fam_conn_table.Fields.FieldByName("familyname").Value = idx.FilterDataSet.Fields.FieldByNameLang("name").Value
                                                    fam_conn_table.Post()
                                                Catch
                                                    fam_conn_table.Cancel()
                                                    Throw
                                                End Try
                                            End If
                                        End If
                                    End If
                                Next

                                ' The instance exists only to read NameOfType as the display text
                                ' of the kind.
                                Dim fit As Objects.Fitting = TryCast(Activator.CreateInstance(t, New Object() {}), Objects.Fitting)
                                If Not fit Is Nothing Then
                                    kind_table.Insert()
                                    Try
                                        kind_table.Fields.FieldByName("name").Value = CacheName()
                                        kind_table.Fields.FieldByName("idx").Value = m_Index
                                        kind_table.Fields.FieldByName("type").Value = t
                                        kind_table.Fields.FieldByName("typename").Value = fit.NameOfType
                                        kind_table.Post()
                                    Catch
                                        kind_table.Cancel()
                                        Throw
                                    End Try
                                End If
                            End If
                        End If
                    End If
                Next

                ' store the fact that we processed this exact connection
                processed_index.FilterDataSet.Insert()
                ' The marker is inserted through the same filtered view that was checked above,
                ' with the same name and idx, so the next call finds it and skips the scan.
                Try
                    processed_index.FilterDataSet.Fields.FieldByName("name").Value = CacheName()
                    processed_index.FilterDataSet.Fields.FieldByName("idx").Value = m_Index
                    processed_index.FilterDataSet.Post()
                Catch
                    processed_index.FilterDataSet.Cancel()
                    Throw
                End Try
            End If
        Catch ex As Exception
            Dim em As String = ex.Message
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' UpdateDatabase runs first so the cache holds rows for the current key. Setting SelectedIndex
    ''' to 0 on the cleared list raises SelectedIndexChanged, which loads families and, through
    ''' them, type ids.
    ''' </summary>
    Private Sub LoadKinds()
        UpdateDatabase()
        KindComboBox.Items.Clear()
        Dim name_table As Table = DatabaseManager.Instance("conn_kind")
        If Not name_table Is Nothing Then
            Dim name_index As Table.Index = name_table.GetIndex("name_idx", "name", "idx")
            name_index.SetFilter(CacheName(), m_Index)
            name_index.FilterDataSet.First()
            While Not name_index.FilterDataSet.Eof()
                Dim item As New ComboItem(name_index.FilterDataSet.Fields.FieldByName("type").Value, name_index.FilterDataSet.Fields.FieldByName("typename").Value.ToString())
                KindComboBox.Items.Add(item)
                name_index.FilterDataSet.Next()
            End While
        End If
        If KindComboBox.Items.Count > 0 Then
            KindComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Lists the conn_family rows whose name, idx and type match the current key and selected Kind.
    ''' The type column is matched with TypeComparer.
    ''' </summary>
    Private Sub LoadFamilies()
        UpdateDatabase()
        FamilyComboBox.Items.Clear()
        Dim name_table As Table = DatabaseManager.Instance("conn_family")
        If Not name_table Is Nothing Then
            ' Comparers are given per field name; name and idx keep the index's default
            ' comparison.
            Dim sclist As New Dictionary(Of String, IComparer)
            sclist.Add("type", New TypeComparer())
            Dim name_index As Table.Index = name_table.GetIndex("name_idx_type", New String() {"name", "idx", "type"}, sclist)
            name_index.SetFilter(CacheName(), m_Index, Kind)
            name_index.FilterDataSet.First()
            While Not name_index.FilterDataSet.Eof()
                Dim item As New ComboItem(name_index.FilterDataSet.Fields.FieldByName("family").Value, name_index.FilterDataSet.Fields.FieldByName("familyname").Value.ToString())
                FamilyComboBox.Items.Add(item)
                name_index.FilterDataSet.Next()
            End While
        End If
        If FamilyComboBox.Items.Count > 0 Then
            FamilyComboBox.SelectedIndex = 0
        End If
        ' Sorted is set after filling, so the list shows in display-text order.
        FamilyComboBox.Sorted = True
    End Sub

    Private Sub LoadTypeIds()
        UpdateDatabase()
        TypeIdComboBox.Items.Clear()
        Dim tid_table As Table = DatabaseManager.Instance("conn_typeid")
        If Not tid_table Is Nothing Then
            Dim sclist As New Dictionary(Of String, IComparer)
            sclist.Add("type", New TypeComparer())
            Dim tid_index As Table.Index = tid_table.GetIndex("name_idx_type_family", New String() {"name", "idx", "type", "family"}, sclist)
            ' The filter adds the selected Family to the key, so type ids narrow with both earlier
            ' combos.
            tid_index.SetFilter(CacheName(), m_Index, Kind, Family)
            tid_index.FilterDataSet.First()
            While Not tid_index.FilterDataSet.Eof()
                Dim item As New ComboItem(tid_index.FilterDataSet.Fields.FieldByName("typeid").Value, tid_index.FilterDataSet.Fields.FieldByName("typeidname").Value.ToString())
                TypeIdComboBox.Items.Add(item)
                tid_index.FilterDataSet.Next()
            End While
        End If
        If TypeIdComboBox.Items.Count > 0 Then
            TypeIdComboBox.SelectedIndex = 0
        End If
        ' As with families, the list is sorted by display text once it is filled.
        TypeIdComboBox.Sorted = True
    End Sub

    ''' <summary>
    ''' names(dir) converts each enum value to its integer, so the names must stay in enum order. No
    ''' item is selected here; DataLoad or the check box handler selects one.
    ''' </summary>
    Private Sub LoadDirections()
        DirectionComboBox.Items.Clear()
        Dim names() As String = New String() {"Felfele", "Balra", "Lefele", "Jobbra"}
        Dim dirs() As FittingDirection = New FittingDirection() {FittingDirection.Up, FittingDirection.Left, FittingDirection.Down, FittingDirection.Right}
        For Each dir As FittingDirection In dirs
            Dim item As New ComboItem(dir, names(dir))
            DirectionComboBox.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' The label first shows the one-based number, then the system's language-specific name when
    ''' System matches an id in the system table. The fields are set before LoadKinds because
    ''' CacheName and Filter read them, and DataLoad runs last so saved values apply to filled
    ''' lists.
    ''' </summary>
    Public Sub Initialize(ByVal type As Type, ByVal Name As String, ByVal Index As Integer, ByVal Diameter As String, ByVal Connectivity As Integer, ByVal System As Integer)
        ConnectedCheckBox.Text = (Index + 1).ToString() & ". kapcsolat"
        Dim systable As Table = DatabaseManager.Instance("system")
        If Not systable Is Nothing Then
            Dim idx As Table.Index = systable.GetIndex("id", "id")
            If Not idx Is Nothing Then
                idx.SetFilter(System)
                If idx.FilterDataSet.RecordCount <> 0 Then
                    idx.FilterDataSet.First()
                    ConnectedCheckBox.Text = (Index + 1).ToString() & " - " & idx.FilterDataSet.Fields.FieldByNameLang("name").Value.ToString()
                End If
            End If
        End If
        m_Type = type
        m_Name = Name
        m_Index = Index
        m_Diameter = Diameter
        m_Connectivity = Connectivity
        LoadKinds()
        LoadDirections()
        DataLoad()
    End Sub

    Public Sub DataLoad()
        ' Only a Nothing name disables the control. An empty name still loads, but UpdateDatabase
        ' caches nothing for it.
        If m_Name Is Nothing Then
            Enabled = False
            Exit Sub
        End If
        Dim conn As Object = UserSettings.Get("Connection" & m_Index, Table, m_Name)
        ' Only a stored Boolean True checks the box; a missing value or one of another type leaves
        ' it unchecked.
        ConnectedCheckBox.Checked = If(conn Is Nothing OrElse Not conn.GetType().Equals(GetType(Boolean)) OrElse Not CType(conn, Boolean), False, True)
        If Connected Then
            Dim k As String = CStr(UserSettings.Get("Kind" & m_Index, Table, m_Name))
            If k <> "" Then
                ' The order matters: setting the kind reloads the families before the family is
                ' set, and setting the family reloads the type ids before the type id is set. A
                ' saved value absent from the reloaded list depends on SetComboValue.
                FormSupport.SetComboValue(KindComboBox, Type.GetType(k))
                FormSupport.SetComboValue(FamilyComboBox, UserSettings.Get("Family" & m_Index, Table, m_Name))
                FormSupport.SetComboValue(TypeIdComboBox, UserSettings.Get("TypeId" & m_Index, Table, m_Name))
                ' A missing direction converts to 0 through CInt, which gives Up.
                FormSupport.SetComboValue(DirectionComboBox, CType(CInt(UserSettings.Get("Direction" & m_Index, Table, m_Name)), FittingDirection))
            End If
        End If
        ' Called directly because setting Checked to the value it already has raises no event, and
        ' the combos' Enabled state must still match the box.
        CheckedChanged()
    End Sub

    ''' <summary>
    ''' All five values are written even when not connected, so the current selections are kept
    ''' alongside a false Connection flag.
    ''' </summary>
    Public Sub DataSave()
        UserSettings.Set("Connection" & m_Index, Connected, Table, m_Name)
        UserSettings.Set("Kind" & m_Index, KindName, Table, m_Name)
        UserSettings.Set("Family" & m_Index, Family, Table, m_Name)
        UserSettings.Set("TypeId" & m_Index, TypeId, Table, m_Name)
        UserSettings.Set("Direction" & m_Index, CInt(Direction), Table, m_Name)
    End Sub

    Private Sub CheckedChanged()
        KindComboBox.Enabled = ConnectedCheckBox.Checked
        FamilyComboBox.Enabled = ConnectedCheckBox.Checked
        TypeIdComboBox.Enabled = ConnectedCheckBox.Checked
        DirectionComboBox.Enabled = ConnectedCheckBox.Checked
    End Sub

    Private Sub EquipmentConnUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        KindLabel.Text = "Idomtípus:"
        FamilyLabel.Text = "Család:"
        TypeIdLabel.Text = "Típus:"
        DirectionLabel.Text = "Irány:"
    End Sub

    ''' <summary>
    ''' Once the state is synced, this makes sure a kind and a direction are chosen; selecting the
    ''' first kind starts the family and type id cascade.
    ''' </summary>
    Private Sub ConnectedCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectedCheckBox.CheckedChanged
        CheckedChanged()
        If KindComboBox.SelectedIndex = -1 AndAlso KindComboBox.Items.Count > 0 Then
            KindComboBox.SelectedIndex = 0
        End If
        If DirectionComboBox.SelectedIndex = -1 AndAlso DirectionComboBox.Items.Count > 0 Then
            DirectionComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub KindComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KindComboBox.SelectedIndexChanged
        LoadFamilies()
    End Sub

    Private Sub FamilyComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FamilyComboBox.SelectedIndexChanged
        LoadTypeIds()
    End Sub

    ''' <summary>
    ''' Runs only when connected. OrElse stops at the first combo for which CheckComboBox returns
    ''' True, so later combos are not checked in that pass, and Cancel keeps focus in the control.
    ''' </summary>
    Private Sub EquipmentConnUserControl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ErrorProvider.Clear()
        If Connected Then
            If FormSupport.CheckComboBox(ErrorProvider, KindComboBox) OrElse _
               FormSupport.CheckComboBox(ErrorProvider, FamilyComboBox) OrElse _
               FormSupport.CheckComboBox(ErrorProvider, TypeIdComboBox) OrElse _
               FormSupport.CheckComboBox(ErrorProvider, DirectionComboBox) _
            Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A record passes when any of the slots 0 to 3 has both fields present and non-null, a
    ''' diameter equal to m_Diameter and a connectivity that ConnectionTypeFits accepts. For
    ''' example, diameter2 "50" with m_Diameter "50" passes if connectivity2 fits, even when slots 0
    ''' and 1 do not. Equals is Object.Equals, so a stored number does not match a diameter string,
    ''' and case matters despite Option Compare Text.
    ''' </summary>
    Public Function Filter(ByVal ds As DataSetBase) As Boolean Implements FormSupport.RecordFilterer.Filter
        For i As Integer = 0 To 3
            Dim cf_dia As String = "diameter" & i
            Dim cf_con As String = "connectivity" & i
            Dim fld_dia As Field = ds.Fields.FieldByName(cf_dia)
            Dim fld_con As Field = ds.Fields.FieldByName(cf_con)
            If Not fld_dia Is Nothing AndAlso Not fld_con Is Nothing AndAlso Not fld_dia.Value Is Nothing AndAlso Not fld_con.Value Is Nothing AndAlso fld_dia.Value.Equals(m_Diameter) AndAlso Objects.PipeSystemConnection.ConnectionTypeFits(CInt(fld_con.Value), m_Connectivity) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
