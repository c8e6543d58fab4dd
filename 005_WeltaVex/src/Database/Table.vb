' Table is a DataSet that keeps named indexes over its record buffers. Each index is a tree of
' IndexNode objects with one level per indexed field, keyed by that field's value, and leaves hold
' the records by RecordID. Table's BeforePost, BeforeCancel and BeforeDelete hooks update every
' index as records change. BeforeClose clears the indexes, and adding or deleting a field rebuilds
' them. Index.SetFilter walks the tree by a prefix of values and copies the matching buffers into
' an IndexDataSet, which forwards its edits back to the table so the same hooks run. Only the
' table name is serialized.
Option Compare Text
Option Strict On
Option Explicit On 
Option Infer Off

Imports System.Runtime.Serialization
Imports System.Security.Permissions

''' <summary>
'''     Пользовательская таблица.
''' </summary>
Namespace Database
<Serializable()> _
Public Class Table
    Inherits DataSet
    ''' <summary>
    ''' The order of m_Fields gives the tree levels: field 0 keys the root, field 1 keys the next
    ''' level, and so on.
    ''' </summary>
    Public Class Index
        ''' <summary>
        ''' While True, AddField skips its rebuild, so several fields can be added and the tree
        ''' built once afterwards.
        ''' </summary>
        Private m_Modifying As Boolean = False
        Private m_t As Table
        Private m_Name As String
        Private m_Fields As New List(Of Field)
        ''' <summary>
        ''' Comparers are keyed by field name and read only when a node for that level is
        ''' constructed, so a comparer added after the tree exists affects only nodes created later.
        ''' </summary>
        Private m_Comparers As New Dictionary(Of String, IComparer)
        ''' <summary>
        ''' Nothing until the first insert into an index that has at least one field, and again
        ''' after ClearIndex.
        ''' </summary>
        Private m_ParentNode As IndexNode

        Private m_Filtered As Boolean = False
        ''' <summary>
        ''' A new dataset is created on every SetFilter call, so a reference taken earlier keeps
        ''' showing the old selection.
        ''' </summary>
        Private m_FilterDataSet As IndexDataSet

        ''' <summary>
        ''' Kept so that InsertElement, RemoveElement and the Filtered setter can apply the same
        ''' selection again.
        ''' </summary>
        Private m_FilterValues() As Object = Nothing

        Public Sub New(ByVal t As Table, ByVal Name As String)
            m_t = t
            m_Name = Name
        End Sub

        Public Sub StartModify()
            m_Modifying = True
        End Sub

        Public Sub EndModify()
            m_Modifying = False
        End Sub

        ''' <summary>
        ''' The field must exist in the table and may appear only once, because its position becomes
        ''' its level in the tree.
        ''' </summary>
        Public Sub AddField(ByVal Name As String)
            Dim f As Field = m_t.Fields.FieldByName(Name)
            If f Is Nothing Then Throw New EFieldNotFoundInDataSet(Name)
            If (m_Fields.Contains(f)) Then Throw New EIndexAlreadyContainsField(Name)
            m_Fields.Add(f)
            If (Not m_Modifying) Then RebuildIndex()
        End Sub

        Public Sub AddFields(ByVal Names() As String)
            For Each nm As String In Names
                AddField(nm)
            Next
        End Sub

        ''' <summary>
        ''' Replaces any comparer already registered for the name and does not rebuild the tree.
        ''' </summary>
        Public Sub AddComparer(ByVal Name As String, ByVal Comparer As IComparer)
            If (m_Comparers.ContainsKey(Name)) Then m_Comparers.Remove(Name)
            m_Comparers.Add(Name, Comparer)
        End Sub

        ''' <summary>
        ''' ClearIndex also drops the filter, so the InsertElement calls below do not refresh a
        ''' selection after every record.
        ''' </summary>
        Public Sub RebuildIndex()
            ClearIndex()
            For Each rb As RecordBuffer In m_t.RecordBuffers
                InsertElement(rb)
            Next
        End Sub

        Public Sub FieldChanged()
            RebuildIndex()
        End Sub


        ''' <summary>
        ''' Names must match the index fields in count and order, ignoring case; {"group","key"}
        ''' matches an index on group, key but not one on key, group.
        ''' </summary>
        Public Function MatchFields(ByVal Names() As String) As Boolean
            If (Names.Length = m_Fields.Count) Then
                Dim i As Integer = 0
                For Each nm As String In Names
                    If Not (nm.Equals(m_Fields(i).Name, StringComparison.OrdinalIgnoreCase)) Then Return False
                    i += 1
                Next
                Return True
            Else
                Return False
            End If
        End Function

        Public Function MatchFields(ByVal Name As String) As Boolean
            If (m_Fields.Count = 1) AndAlso (Name.Equals(m_Fields(0).Name, StringComparison.OrdinalIgnoreCase)) Then
                Return (True)
            Else
                Return (False)
            End If
        End Function

        ''' <summary>
        ''' The values are a prefix of the index fields, and an empty array selects the whole tree.
        ''' If no node matches, the stored values are emptied and Filtered stays False. If the tree
        ''' is empty, Filtered becomes True with an empty FilterDataSet.
        ''' </summary>
        Public Sub SetFilter(ByVal ParamArray values() As Object)
            m_FilterValues = values
            CreateFilterDataset()
            If Not (m_ParentNode Is Nothing) Then
                m_FilterDataSet.Open()
                Dim n As IndexNode = m_ParentNode
                ' For an index on group, key, the values {"g","k"} descend two levels to the node
                ' for key "k" under group "g".
                If (values.Length <> 0) Then n = m_ParentNode.FindNode(values)
                ' Заполняем выборку
                If Not (n Is Nothing) Then
                    n.AddRecordsToDataSet(m_FilterDataSet)
                Else
                    Array.Resize(m_FilterValues, 0)
                    m_Filtered = False
                    Exit Sub
                End If
            End If
            m_Filtered = True
        End Sub

        ''' <summary>
        ''' Wraps the single value so it filters on the first index field only.
        ''' </summary>
        Public Sub SetFilter(ByVal value As Object)
            Dim values() As Object = New Object(0) {value}
            SetFilter(values)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return (m_Name)
            End Get
        End Property

        Public ReadOnly Property Table() As Table
            Get
                Return (m_t)
            End Get
        End Property

        ''' <summary>
        ''' Setting True applies the stored values again only when not already filtered; setting
        ''' False drops the filter dataset but keeps the values.
        ''' </summary>
        Public Property Filtered() As Boolean
            Get
                Return (m_Filtered)
            End Get
            Set(ByVal value As Boolean)
                If Not (m_Filtered) And value And (m_FilterValues IsNot Nothing) Then
                    SetFilter(m_FilterValues)
                ElseIf Not (value) Then
                    m_Filtered = False
                    m_FilterDataSet = Nothing
                End If
            End Set
        End Property

        Public ReadOnly Property FilterDataSet() As IndexDataSet
            Get
                Return (m_FilterDataSet)
            End Get
        End Property

        ''' <summary>
        '''     Очищает индекс и выборку
        ''' </summary>
        ''' <remarks>
        '''     Очищает индекс и выборку
        ''' </remarks>
        Friend Sub ClearIndex()
            ' The selection is dropped together with the tree because its buffers were copied from
            ' the tree.
            m_Filtered = False
            m_FilterDataSet = Nothing

            ' Очищаем таблицу
            If (m_ParentNode IsNot Nothing) Then m_ParentNode.Dispose()
            m_ParentNode = Nothing
        End Sub

        ''' <summary>
        '''     Вставляет новую запись в индекс
        ''' </summary>
        ''' <remarks>
        '''     Вставляет новую запись в индекс
        ''' </remarks>
        Friend Sub InsertElement(ByVal record As RecordBuffer)
            ' Если массив полей не пустой, а индекс еще не создан
            If (m_ParentNode Is Nothing) And (m_Fields.Count > 0) Then m_ParentNode = New IndexNode(Me, 0)
            ' An index with no fields never creates a root, so it stays empty and SetFilter finds
            ' nothing.
            If (m_ParentNode IsNot Nothing) Then m_ParentNode.InsertRecord(record)
            ' The filter is refreshed after every insert, so an open FilterDataSet is replaced by
            ' a new one.
            If Filtered Then SetFilter(m_FilterValues)
        End Sub

        ''' <summary>
        ''' refresh is False where the caller inserts straight afterwards (Cancel) or removes a
        ''' record during a delete (BeforeDelete), so the selection is not rebuilt midway.
        ''' </summary>
        Friend Sub RemoveElement(ByVal record As RecordBuffer, Optional ByVal refresh As Boolean = True)
            If (m_ParentNode IsNot Nothing) Then
                m_ParentNode.RemoveRecord(record)
            End If
            If (Filtered) And (refresh) Then SetFilter(m_FilterValues)
        End Sub

        ''' <summary>
        ''' The view gets its own Field objects with the table's names and types, plus the table's
        ''' domain fields.
        ''' </summary>
        Private Sub CreateFilterDataset()
            m_FilterDataSet = New IndexDataSet(Me)
            m_FilterDataSet.CopyFields(m_t)
            m_FilterDataSet.Open()
        End Sub

        ''' <summary>
        ''' The view holds the same RecordBuffer objects as the table. Each Insert, Edit, Delete,
        ''' Post and Cancel on it starts the same operation on the table, so the table's hooks keep
        ''' the indexes up to date.
        ''' </summary>
        Public Class IndexDataSet
            Inherits DataSetBase
            Public Class IndexFieldSet
                Inherits FieldSetBase
                Private m_DataSet As IndexDataSet

                Public Sub New(ByVal ids As IndexDataSet)
                    m_DataSet = ids
                End Sub

                ''' <summary>
                ''' Fields of the view read and write the view's current buffer, which is a buffer
                ''' shared with the table.
                ''' </summary>
                Public Overrides ReadOnly Property RecordBuffer() As RecordBuffer
                    Get
                        If (m_DataSet Is Nothing) Then Return Nothing Else Return (m_DataSet.RecordBuffer)
                    End Get
                End Property

                ''' <summary>
                ''' Fields are recreated, not shared, so they bind to this field set; a Nothing
                ''' source leaves the set empty.
                ''' </summary>
                Friend Sub CopyFields(ByVal ds As DataSet)
                    m_Fields.Clear()
                    If (ds Is Nothing) Then Exit Sub
                    For i As Integer = 0 To ds.Fields.FieldCount - 1
                        Dim f0 As Field = ds.Fields(i)
                        Dim f As Field = New Field(Me, f0.Name, f0.DataType)
                        m_Fields.Add(f)
                    Next
                End Sub
            End Class
            Private m_Fields As New IndexFieldSet(Me)
            Private m_Index As Index
            Public Sub New(ByVal idx As Index)
                m_Index = idx
            End Sub

            Public Overrides ReadOnly Property Fields() As FieldSetBase
                Get
                    Return (m_Fields)
                End Get
            End Property

            ''' <summary>
            ''' Inserting through the view starts an Insert on the table and uses the table's new
            ''' buffer, so posting the view indexes the record in the table.
            ''' </summary>
            Protected Overrides Function CreateRecord() As RecordBuffer
                m_Index.Table.Insert()
                Return (m_Index.Table.RecordBuffer)
            End Function

            ''' <summary>
            ''' While browsing, the table cursor is moved to the position of the view's current
            ''' buffer. This makes a later Edit or Delete forwarded to the table act on the same
            ''' record.
            ''' </summary>
            Protected Overrides Sub RecordChanged()
                MyBase.RecordChanged()
                If (State = DataSetState.Browse) And (RecordBuffer IsNot Nothing) Then
                    Dim n As Integer = m_Index.Table.RecordBuffers.IndexOf(RecordBuffer)
                    m_Index.Table.GotoRecord(n)
                End If
            End Sub

            ''' <summary>
            ''' Closing the view while the table is in Edit or Insert cancels the table's pending
            ''' change.
            ''' </summary>
            Protected Overrides Sub AfterClose()
                MyBase.AfterClose()
                If (m_Index.Table.State = DataSetState.Edit) Or (m_Index.Table.State = DataSetState.Insert) Then
                    m_Index.Table.Cancel()
                End If
            End Sub

            Protected Overrides Sub BeforeEdit()
                MyBase.BeforeEdit()
                m_Index.Table.Edit()
            End Sub

            ''' <summary>
            ''' The table deletes its current record, which RecordChanged has already aligned with
            ''' the view's current record.
            ''' </summary>
            Protected Overrides Sub BeforeDelete()
                MyBase.BeforeDelete()
                m_Index.Table.Delete()
            End Sub

            Protected Overrides Sub BeforePost()
                MyBase.BeforePost()
                m_Index.Table.Post()
            End Sub

            Protected Overrides Sub BeforeCancel()
                MyBase.BeforeCancel()
                m_Index.Table.Cancel()
            End Sub

            ''' <summary>
            ''' Domain fields are added through the view's own AddDomainField after the ordinary
            ''' fields are copied.
            ''' </summary>
            Friend Sub CopyFields(ByVal ds As DataSet)
                m_Fields.CopyFields(ds)
                For i As Integer = 0 To ds.DomainFieldCount - 1
                    AddDomainField(ds(i))
                Next
            End Sub

            Public Sub JumpRecord(ByVal No As Integer)
                GotoRecord(No)
            End Sub

            ''' <summary>
            ''' The first added buffer moves the current position from -1 to 0, so First and field
            ''' access work right after SetFilter fills the view.
            ''' </summary>
            Friend Sub AddRecord(ByVal rb As RecordBuffer)
                m_RecordBuffers.Add(rb)
                ' Если номер текущей строки -1, то надо его сделать 0-ым
                If (m_RecordNo = -1) Then m_RecordNo = 0
            End Sub
        End Class

        ''' <summary>
        ''' A node at level L keys its children by the value of index field L in a SortedList, and
        ''' records with a Nothing value go to m_NullNode. A node whose level equals the field count
        ''' is a leaf and stores buffers by RecordID. For an index on group, key the leaves are at
        ''' level 2.
        ''' </summary>
        Private Class IndexNode
            Implements IDisposable
            Public m_RecBufs As Dictionary(Of Integer, RecordBuffer)
            Public m_Nodes As SortedList
            Public m_NullNode As IndexNode = Nothing

            Private m_Index As Index
            Private m_Level As Integer

            Public Sub New(ByVal idx As Index, ByVal level As Integer)
                m_Index = idx
                m_Level = level
                ' The comparer is looked up by the name of this level's field. Leaves have level
                ' equal to the field count and get the default SortedList.
                If (level < idx.m_Fields.Count) AndAlso (idx.m_Comparers.ContainsKey(idx.m_Fields(level).Name)) Then
                    m_Nodes = New SortedList(idx.m_Comparers(idx.m_Fields(level).Name))
                Else
                    m_Nodes = New SortedList()
                End If
                m_RecBufs = New Dictionary(Of Integer, RecordBuffer)()
            End Sub

            ''' <summary>
            ''' Strings are lowercased before use as keys, so "Theme" and "theme" share one node. A
            ''' RecordID already in a leaf is not added twice.
            ''' </summary>
            Public Sub InsertRecord(ByVal record As RecordBuffer)
                If (m_Level = m_Index.m_Fields.Count) Then
                    If Not (m_RecBufs.ContainsKey(record.RecordID)) Then m_RecBufs.Add(record.RecordID, record)
                Else
                    Dim n As IndexNode
                    Dim o As Object = record.Fields(m_Index.m_Fields(m_Level).Name).Value
                    If o IsNot Nothing Then
                        If o.[GetType]() Is GetType(String) Then o = CType(o, String).ToLower()
                        If (m_Nodes.ContainsKey(o)) Then
                            n = CType(m_Nodes(o), IndexNode)
                        Else
                            n = New IndexNode(m_Index, m_Level + 1)
                            m_Nodes.Add(o, n)
                        End If
                        n.InsertRecord(record)
                    Else
                        If (m_NullNode Is Nothing) Then m_NullNode = New IndexNode(m_Index, m_Level + 1)
                        m_NullNode.InsertRecord(record)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' The record's current values must equal those it was inserted with, or the path is
            ''' not found and nothing is removed. Child nodes left with no children, records or null
            ''' node are pruned and disposed.
            ''' </summary>
            Public Sub RemoveRecord(ByVal record As RecordBuffer)
                If (m_Level = m_Index.m_Fields.Count) Then
                    If (m_RecBufs.ContainsKey(record.RecordID)) Then m_RecBufs.Remove(record.RecordID)
                Else
                    Dim o As Object = record.Fields(m_Index.m_Fields(m_Level).Name).Value
                    If o IsNot Nothing Then
                        If o.[GetType]() Is GetType(String) Then o = CType(o, String).ToLower()
                        If (m_Nodes.ContainsKey(o)) Then
                            Dim n As IndexNode = DirectCast(m_Nodes(o), IndexNode)
                            n.RemoveRecord(record)
                            If (n.m_Nodes.Count = 0) And (n.m_RecBufs.Count = 0) And (n.m_NullNode Is Nothing) Then
                                m_Nodes.Remove(o)
                                n.Dispose()
                            End If
                        End If
                    Else
                        m_NullNode.RemoveRecord(record)
                        If (m_NullNode.m_Nodes.Count = 0) And (m_NullNode.m_RecBufs.Count = 0) And (m_NullNode.m_NullNode Is Nothing) Then
                            m_NullNode.Dispose()
                            m_NullNode = Nothing
                        End If
                    End If
                End If
            End Sub

            Public Function FindNode(ByVal value As Object) As IndexNode
                Return (FindNode(New Object() {value}))
            End Function

            ''' <summary>
            ''' Returns the node at the level of the last value, and a Nothing element follows the
            ''' null branch. With the default comparer, ContainsKey throws when the key types
            ''' differ. The Catch then retries with an Integer: "5" looked up among Integer keys
            ''' becomes 5; a value that cannot convert gives Nothing.
            ''' </summary>
            Public Function FindNode(ByVal value() As Object) As IndexNode
                If (m_Level < value.Length) Then
                    If (value(m_Level) IsNot Nothing) Then
                        Dim o As Object = value(m_Level)
                        If (o IsNot Nothing) AndAlso (o.[GetType]() Is GetType(String)) Then o = CType(o, String).ToLower()
                        Try
                            If (m_Nodes.ContainsKey(o)) Then
                                Dim n As IndexNode = DirectCast(m_Nodes(o), IndexNode)
                                If (value.Length - 1 = m_Level) Then
                                    Return (n)
                                Else
                                    Return (n.FindNode(value))
                                End If
                            End If
                        Catch ex As Exception
                            Dim iv As Integer
                            Try
                                iv = CType(o, Integer)
                            Catch ex2 As Exception
                                Return (Nothing)
                            End Try
                            If (m_Nodes.ContainsKey(iv)) Then
                                Dim n As IndexNode = DirectCast(m_Nodes(iv), IndexNode)
                                If (value.Length - 1 = m_Level) Then
                                    Return (n)
                                Else
                                    Return (n.FindNode(value))
                                End If
                            End If
                        End Try
                    Else
                        If (value.Length - 1 = m_Level) Then
                            Return (m_NullNode)
                        ElseIf (m_NullNode IsNot Nothing) Then
                            Return (m_NullNode.FindNode(value))
                        End If
                    End If
                End If
                Return (Nothing)
            End Function

            ''' <summary>
            ''' Records are added depth first in sorted key order, with each null branch after the
            ''' keyed children, so the view is ordered by the index fields.
            ''' </summary>
            Friend Sub AddRecordsToDataSet(ByVal ds As IndexDataSet)
                If (m_Nodes.Count > 0) Or (m_NullNode IsNot Nothing) Then
                    For Each n As IndexNode In m_Nodes.Values
                        n.AddRecordsToDataSet(ds)
                    Next
                    If (m_NullNode IsNot Nothing) Then m_NullNode.AddRecordsToDataSet(ds)
                ElseIf (m_RecBufs.Count > 0) Then
                    For Each rb As RecordBuffer In m_RecBufs.Values
                        ds.AddRecord(rb)
                    Next
                End If
            End Sub

            ' Обнаруживает излишние вызовы
            Private disposedValue As Boolean = False        

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Children are disposed recursively before the collections are cleared, so
                ' disposing the root releases the whole tree.
                If Not Me.disposedValue Then
                    If disposing Then
                        m_RecBufs.Clear()
                        For Each n As IndexNode In m_Nodes.Values
                            n.Dispose()
                        Next
                        m_Nodes.Clear()
                        If Not (m_NullNode Is Nothing) Then
                            m_NullNode.Dispose()
                            m_NullNode = Nothing
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' Visual Basic добавляет этот код для правильной реализации шаблона высвобождаемого класса.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Не изменяйте этот код.  Разместите код очистки выше в методе Dispose(ByVal disposing As Boolean).
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class
    End Class

    Private m_Name As String
    ''' <summary>
    ''' Indexes are keyed by name; the dictionary comparer is the default one, so lookups by name
    ''' are case-sensitive.
    ''' </summary>
    Private m_Indexes As Dictionary(Of String, Index)

    ''' <summary>
    ''' Dictionary.Add throws ArgumentException if the name is already used; the new index has no
    ''' fields and builds nothing until fields are added.
    ''' </summary>
    Public Function AddIndex(ByVal Name As String) As Index
        Dim idx As New Index(Me, Name)
        m_Indexes.Add(Name, idx)
        Return idx
    End Function

    Public Sub RemoveIndex(ByVal Name As String)
        If (m_Indexes.ContainsKey(Name)) Then m_Indexes.Remove(Name)
    End Sub

    ''' <summary>
    ''' Returns the first index whose field list matches exactly, in dictionary enumeration order.
    ''' </summary>
    Public Function SearcIndexByFields(ByVal Names() As String) As Index
        For Each idx As Index In m_Indexes.Values
            If (idx.MatchFields(Names)) Then Return (idx)
        Next
        Return Nothing
    End Function

    Public Function SearcIndexByFields(ByVal Name As String) As Index
        For Each idx As Index In m_Indexes.Values
            If (idx.MatchFields(Name)) Then Return (idx)
        Next
        Return Nothing
    End Function

    Public Sub New(ByVal Name As String)
        m_Name = Name
        m_Indexes = New Dictionary(Of String, Index)
    End Sub

    ' Свойства
    Public ReadOnly Property Name() As String
        Get
            Return (m_Name)
        End Get
    End Property

    ''' <summary>
    ''' An unknown name gives Nothing rather than an exception; GetIndex relies on this to decide
    ''' whether to create.
    ''' </summary>
    Default Public ReadOnly Property Indexes(ByVal name As String) As Index
        Get
            If (m_Indexes.ContainsKey(name)) Then
                Return (m_Indexes(name))
            Else
                Return (Nothing)
            End If
        End Get
    End Property

    Public Function GetIndex(ByVal name As String, ByVal ParamArray fields() As String) As Index
        Return GetIndex(name, fields, Nothing)
    End Function

    ''' <summary>
    ''' An existing index is returned as it is, and the fields and comparers passed in are ignored.
    ''' For a new index the comparers go in first so the nodes are built with them. The fields are
    ''' added inside StartModify and EndModify, so the tree is built once at RebuildIndex. Any
    ''' failure removes the partly built index and rethrows.
    ''' </summary>
    Public Function GetIndex(ByVal name As String, ByVal fields() As String, ByVal comparers As Dictionary(Of String, System.Collections.IComparer)) As Index
        Dim idx As Index = Indexes(name)
        If (idx Is Nothing) Then
            idx = AddIndex(name)
            Try
                If (comparers IsNot Nothing) Then
                    For Each nm As String In comparers.Keys
                        idx.AddComparer(nm, comparers(nm))
                    Next
                End If
                idx.StartModify()
                Try
                    For Each nm As String In fields
                        idx.AddField(nm)
                    Next
                Finally
                    idx.EndModify()
                End Try
                idx.RebuildIndex()
            Catch ex As Exception
                RemoveIndex(name)
                Throw
            End Try
        End If
        Return idx
    End Function

    Public Function GetIndex(ByVal name As String, ByVal field As String) As Index
        Return GetIndex(name, New String() {field})
    End Function
    ''' <summary>
    ''' Every index drops its tree and its selection when the table closes.
    ''' </summary>
    Protected Overrides Sub BeforeClose()
        ' Очищаем все индексы
        For Each idx As Index In m_Indexes.Values : idx.ClearIndex() : Next
    End Sub

    ''' <summary>
    ''' For an Edit, the index entry is removed by m_StoreRecord, the snapshot whose values still
    ''' lead to the old path and whose RecordID matches the live leaf entry. The current buffer is
    ''' then inserted under its new values. For an Insert only the insert runs.
    ''' </summary>
    Protected Overrides Sub BeforePost()
        For Each idx As Index In m_Indexes.Values
            ' Удаляем
            If State = DataSetState.Edit Then idx.RemoveElement(m_StoreRecord, refresh:=True)
            idx.InsertElement(RecordBuffer)
        Next
    End Sub

    Protected Overrides Sub BeforeCancel()
        ' Cancel of an Edit puts the snapshot in place of the live record, which the indexes hold:
        ' they get the snapshot too (found under its own values, by the RecordID both share).
        If State = DataSetState.Edit Then
            For Each idx As Index In m_Indexes.Values
                idx.RemoveElement(m_StoreRecord, refresh:=False)
                idx.InsertElement(m_StoreRecord)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the current record from every index before the delete, without rebuilding any filter
    ''' view.
    ''' </summary>
    Protected Overrides Sub BeforeDelete()
        For Each idx As Index In m_Indexes.Values
            idx.RemoveElement(RecordBuffer, refresh:=False)
        Next
    End Sub

    ''' <summary>
    '''     Обновляет индексы после добавления поля
    ''' </summary>
    Protected Friend Overrides Sub AfterInsertField(ByVal f As Field)
        ' A new field changes nothing in the tree, but every index is rebuilt from all buffers
        ' anyway.
        MyBase.AfterInsertField(f)
        ' Изменяем состояние индекса
        For Each idx As Index In m_Indexes.Values : idx.FieldChanged() : Next
    End Sub

    ''' <summary>
    '''     Обновляет индексы после удаления поля
    ''' </summary>
    Protected Friend Overrides Sub AfterDeleteField()
        MyBase.AfterDeleteField()
        ' Изменяем состояние индекса
        For Each idx As Index In m_Indexes.Values : idx.FieldChanged() : Next
    End Sub

    ''' <summary>
    ''' Only the name is written, under the key "n", and read back by the deserialization
    ''' constructor.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
            ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("n", m_Name)
    End Sub

    ' Constructor required for deserialization
    Protected Sub New(ByVal info As SerializationInfo, _
            ByVal context As StreamingContext)
        MyBase.New(info, context)
        m_Name = info.GetString("n")
        m_Indexes = New Dictionary(Of String, Index)
    End Sub

End Class
End Namespace
