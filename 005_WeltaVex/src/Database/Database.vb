' Implements an in-memory, cursor-based record set. DataSetBase keeps a list of RecordBuffer
' dictionaries, the index of the current record and a Closed/Browse/Insert/Edit state, and it
' calls overridable Before/After hooks around each transition. DataSet binds a field set to
' itself, so each Field reads and writes the value under its name in whichever buffer the cursor
' points at. Callers must Open before moving the cursor, start Insert or Edit from Browse, and
' finish with Post or Cancel before browsing again. Calls in the wrong order raise DBException
' subclasses. The types serialize through ISerializable under short keys, which their protected
' constructors read back.
Namespace Database

#Region "DataSetBase"
    Public MustInherit Class DataSetBase
        Implements System.Runtime.Serialization.ISerializable

        'Állapot változók -------------------------------------------------------
        Private m_Bof As Boolean = True 'A kurzor fájl elején van.
        Private m_Eof As Boolean = True 'A kurzor fájl végén van.
        Private m_State As DataSetState = DataSetState.Closed    'Adathalmaz állapot változója
        ''' <summary>
        ''' Insert, Edit and Delete check this flag. Post and Cancel do not consult it.
        ''' </summary>
        Private m_Writeable As Boolean = True   'Adathalmaz írhatósága.

        'Adathalmaz kezeléshez szükséges objektum változók ----------------------
        Private m_DomainFields As New List(Of String)  'Vizsgált mezők
        ''' <summary>
        ''' -1 means there is no current record. It stays -1 after Open until Insert adds a record,
        ''' and while it is -1, First, Prev, Next and Last leave it unchanged.
        ''' </summary>
        Protected m_RecordNo As Integer = -1    'Aktuális rekord sorszáma
        Protected m_RecordBuffers As New List(Of RecordBuffer)
        ''' <summary>
        ''' Insert and Edit save the cursor position here. Cancel after an Insert moves the cursor
        ''' back to it, and Post resets it to -1.
        ''' </summary>
        Protected m_StoreRecordNo As Integer    'Tárolt rekord sorszáma
        ''' <summary>
        ''' Edit stores its snapshot of the edited record here. Cancel puts this copy back into the
        ''' list in place of the changed buffer, and Post drops it.
        ''' </summary>
        Protected m_StoreRecord As RecordBuffer 'Tárolt rekord----------------------

        'Mezőket tartalmazó objektum
        Public MustOverride ReadOnly Property Fields() As FieldSetBase
        'Új rekord létrehozása
        Protected MustOverride Function CreateRecord() As RecordBuffer

        'Konstruktor
        Public Sub New()
            MyBase.New()
        End Sub

        'Deklarált domain mezők
        Friend Sub AddDomainField(ByVal name As String)
            ' Names are appended as given, and duplicates are kept.
            m_DomainFields.Add(name)
        End Sub
        Public ReadOnly Property DomainFieldCount() As Integer
            Get
                Return (m_DomainFields.Count)
            End Get
        End Property
        Default Public ReadOnly Property DomainField(ByVal idx As Integer) As String
            Get
                ' An idx outside 0..DomainFieldCount-1 throws from the list indexer.
                Return (m_DomainFields.Item(idx))
            End Get
        End Property

        '================================================================================
        'Kurzor mozgatás ----------------------------------------------------------------
        '================================================================================
        'Kurzor a fájl elejére----------------
        Public Overridable Function Bof() As Boolean
            ' Reading Bof or Eof also needs an open set in Browse state, so asking during Insert
            ' or Edit throws EDataSetNotBrowse.
            CheckCursorMove()
            Return (m_Bof)
        End Function
        'Kurzor a fájl végére-----------------
        Public Overridable Function Eof() As Boolean
            CheckCursorMove()
            Return (m_Eof)
        End Function
        'Első rekordra------------------------
        Public Overridable Sub First()
            ' With three records and the cursor on 2, First moves to 0 and leaves Bof True. With
            ' no current record only Eof is set, and both flags end up True.
            CheckCursorMove()
            m_Bof = True
            If m_RecordNo <> -1 Then
                m_RecordNo = 0
                m_Eof = False
                RecordChanged()
                DataChanged()
            Else
                m_Eof = True
            End If
        End Sub
        'Előző rekordra----------------------
        Public Overridable Sub Prev()
            CheckCursorMove()
            If m_RecordNo <> -1 Then
                ' At index 0 the cursor stays and Bof becomes True. Eof is cleared only when the
                ' cursor actually moves.
                If m_RecordNo > 0 Then
                    m_RecordNo -= 1
                    m_Eof = False
                    RecordChanged()
                    DataChanged()
                Else
                    m_Bof = True
                End If
            End If
        End Sub
        'Következő rekordra-------------------
        Public Overridable Sub [Next]()
            CheckCursorMove()
            If m_RecordNo <> -1 Then
                ' With 3 buffers the cursor steps 0 to 1 to 2. A Next on 2 keeps it there and only
                ' sets Eof.
                If m_RecordNo < m_RecordBuffers.Count - 1 Then
                    m_RecordNo += 1
                    m_Bof = False
                    RecordChanged()
                    DataChanged()
                Else
                    m_Eof = True
                End If
            End If
        End Sub
        'Utolsó rekordra----------------------
        Public Overridable Sub Last()
            CheckCursorMove()
            m_Eof = True
            If m_RecordNo <> -1 Then
                ' Last sets Eof even though it lands on a record, so Eof is True both on the last
                ' record and after stepping past it.
                m_RecordNo = m_RecordBuffers.Count - 1
                m_Bof = False
                RecordChanged()
                DataChanged()
            Else
                m_Bof = True
            End If
        End Sub
        '================================================================================

        '================================================================================
        'Adathalmaz kezelés -------------------------------------------------------------
        '================================================================================
        'Megnyitás
        Public Sub Open()
            'Csak zárt adathalmaz nyitható meg
            If m_State <> DataSetState.Closed Then Return
            ' Open does not touch the cursor or the buffers. Records already in the list stay, and
            ' RecordChanged fires for whatever record the cursor designates.
            BeforeOpen()
            m_State = DataSetState.Browse
            StateChanged()
            RecordChanged()
            AfterOpen()
        End Sub

        'Zárás
        Public Sub Close()
            'Csak nyitott adathalmaz zárható
            If m_State = DataSetState.Closed Then Return
            'Elvetjük a bufferben hagyott módosításokat
            If m_State <> DataSetState.Browse Then Cancel()
            ' Any pending Insert or Edit has been rolled back by this point. That rollback must
            ' happen while the state is not yet Closed, because Cancel itself checks that the set
            ' is open.
            BeforeClose()
            m_State = DataSetState.Closed
            m_RecordNo = -1
            m_Bof = True
            m_Eof = True
            ' Close empties the record list, so closing and reopening gives an empty set.
            ' DataChanged and RecordChanged fire before StateChanged.
            m_RecordBuffers.Clear()
            DataChanged()
            RecordChanged()
            StateChanged()
            AfterClose()
        End Sub

        'Beszúrás
        Public Sub Insert()
            CheckOpen()     'Ellenőrizzük a megnyitás tényét
            CheckBrowse()   'Csak tallózó állapotból lehet beszúrni új rekordot
            CheckWriteable()    'Ellenőrizzük az írhatóság tényét
            'Hívjuk fel a beszúrás előtt esemény lekezelő függvényt
            BeforeInsert()
            'Létrehozunk egy új rekord puffert
            Dim rb As RecordBuffer = CreateRecord()
            'Eltároljuk az előző rekord címét
            m_StoreRecordNo = m_RecordNo
            'Az utolsó helyre tesszük az új rekordot
            m_RecordBuffers.Add(rb)
            'Beállítjuk az új rekordra mutató kurzort
            m_RecordNo = m_RecordBuffers.Count - 1
            ' The buffer from CreateRecord is appended and becomes current. For example, with 4
            ' records and the cursor on 1, the new record gets index 4 and index 1 is kept in
            ' m_StoreRecordNo for Cancel.
            m_Bof = False
            m_Eof = False
            'Beállítjuk a változás alatt álló módba az állapotát
            m_State = DataSetState.Insert
            ' From here on, Field.Value writes go straight into the new buffer. Post only
            ' validates and returns to Browse; it copies nothing.
            StateChanged()
            'Jelezzük, hogy rekord változott
            RecordChanged()
            'Hívjuk fel a beszúrás után esemény lekezelő függvényt
            AfterInsert()
        End Sub

        'Szerkesztés
        Public Sub Edit()
            CheckOpen()     'Ellenőrizzük a megnyitás tényét
            CheckBrowse()   'Csak tallózó állapotból lehet megkezdeni a szerkesztést
            CheckWriteable()    'Ellenőrizzük az írhatóság tényét
            'Ellenőrizzük, hogy van-e kurzor
            If m_RecordNo = -1 Then Throw New EDataSetNoRecordForEdit()
            'Hívjuk fel a szerkesztés előtti esemény lekezelő függvényt
            BeforeEdit()
            'Eltároljuk az előző rekord címét
            m_StoreRecordNo = m_RecordNo
            'Lementünk egy aktuális rekordot, másolatot készítünk.
            m_StoreRecord = m_RecordBuffers.Item(m_RecordNo).Copy
            'Beállítjuk a változás alatt álló módba az állapotát
            m_State = DataSetState.Edit
            ' Changes made in Edit state go into the live buffer in the list, not into
            ' m_StoreRecord. The snapshot is what Cancel restores, and it carries the original
            ' RecordID because Copy keeps it.
            StateChanged()
            'Hívjuk fel a szerkesztés után esemény lekezelő függvényt
            AfterEdit()
        End Sub

        'Adatok kiírása
        Public Sub Post()
            CheckOpen()     'Ellenőrizzük a megnyitás tényét
            ' Post needs Insert or Edit state; from Browse it throws EDataSetCanNotModifying.
            CheckModifying()
            ' Ellenőrizzük, hogy nincs-e üres mező, amelynek nem lehet üres
            For i As Integer = 0 To Fields.FieldCount - 1
                Dim f As Field = Fields.Field(i)
                ' A Required field fails only when its value in the current buffer is Nothing; an
                ' empty string or zero passes. The check runs before BeforePost, so a failing
                ' record stays in Insert or Edit state for more changes or for Cancel.
                If f.Required And f.Value Is Nothing Then
                    Throw New EFieldMustHaveValue(f.Name)
                End If
            Next
            'Hívjuk fel a kiírás előtti esemény lekezelő függvényt
            BeforePost()
            ' Post leaves the cursor on the posted record. After an Insert, that is the newly
            ' appended last record.
            m_StoreRecord = Nothing
            m_StoreRecordNo = -1
            'Helyreállítjuk a szerkesztési állapotot
            m_State = DataSetState.Browse
            StateChanged()
            DataChanged()
            'Hívjuk fel a kiírás utáni esemény lekezelő függvényt
            AfterPost()
        End Sub

        'Vissza vonás
        Public Sub Cancel()
            CheckOpen()
            CheckModifying()
            'Hívjuk fel a vissza vonás előtti esemény lekezelő függvényt
            BeforeCancel()
            'Visszaállítjuk a puffer állapotát
            If Me.State = DataSetState.Edit Then
                ' The snapshot object itself replaces the edited buffer in the list, so the edited
                ' buffer no longer belongs to the set, even if other code still holds a reference
                ' to it.
                m_RecordBuffers(m_RecordNo) = m_StoreRecord
            ElseIf Me.State = DataSetState.Insert Then
                ' The inserted record is the one at m_RecordNo, since navigation is refused
                ' outside Browse. Removing it and restoring the saved index returns the cursor to
                ' its previous position, which is -1 if the set was empty before the Insert.
                m_RecordBuffers.RemoveAt(m_RecordNo)
                m_RecordNo = m_StoreRecordNo
            End If
            'Helyreállítjuk a szerkesztési állapotot
            m_State = DataSetState.Browse
            StateChanged()
            DataChanged()
            'Hívjuk fel a vissza vonás utáni esemény lekezelő függvényt
            AfterCancel()
        End Sub

        'Törlés
        Public Sub Delete()
            CheckOpen()
            CheckWriteable()
            ' With no current record, Delete silently does nothing. Delete does not require Browse
            ' state.
            If m_RecordNo = -1 Then Return
            'Hívjuk fel a törlés előtti esemény lekezelő függvényt
            BeforeDelete()
            m_RecordBuffers.RemoveAt(m_RecordNo)
            ' Example: with 3 records and the cursor on 2, removal leaves 2 records and the cursor
            ' on 1. With the cursor on 0 it stays 0, now on the former second record. Deleting the
            ' only record sets the cursor to -1.
            If m_RecordBuffers.Count = 0 Then
                'Ha kiürítettük az adathalmazt, akkor nincs kurzor.
                m_RecordNo = -1
            ElseIf m_RecordBuffers.Count - 1 < m_RecordNo Then
                'Ha az utolsó rekordot töröltük, akkor visszább helyezzük a kurzort.
                m_RecordNo = m_RecordBuffers.Count - 1
            End If
            ' Both flags are True only when the set became empty; otherwise both are cleared.
            m_Bof = (m_RecordNo = -1)
            m_Eof = (m_RecordNo = -1)
            ' Deleting while in Insert or Edit removes the current buffer and returns to Browse
            ' directly; Cancel and its hooks are not called.
            If m_State <> DataSetState.Browse Then
                m_State = DataSetState.Browse
                StateChanged()
            End If
            'Rekord csere esemény meghívása
            RecordChanged()
            DataChanged()
            'Hívjuk fel a törlés utáni esemény lekezelő függvényt
            AfterDelete()
        End Sub

        'Rekordok száma--------------------------------------------
        Public ReadOnly Property RecordCount() As Integer
            Get
                Return (m_RecordBuffers.Count)
            End Get
        End Property
        ''' <summary>
        ''' Returns the current buffer, or Nothing when the cursor is -1. This is what
        ''' DataSetFieldSet hands to every Field.
        ''' </summary>
        Friend ReadOnly Property RecordBuffer() As RecordBuffer
            Get
                If (m_RecordNo > -1) Then
                    Return (m_RecordBuffers.Item(m_RecordNo))
                End If
                Return (Nothing)
            End Get
        End Property
        ''' <summary>
        ''' Returns the live list, not a copy. Join and LookupDataSet iterate it directly, and
        ''' changes made through it bypass the state checks and hooks.
        ''' </summary>
        Friend ReadOnly Property RecordBuffers() As List(Of RecordBuffer)
            Get
                Return (m_RecordBuffers)
            End Get
        End Property
        'Állapot--------------------------------------------
        Public Enum DataSetState
            ''' <summary>
            ''' GetObjectData stores these numeric values under "s", so reordering the members would
            ''' change how stored streams map back.
            ''' </summary>
            Closed = 0      'Zárt
            Browse          'Tallózó
            Insert          'Beszúrás
            Edit            'Szerkesztés
        End Enum
        Public ReadOnly Property [State]() As DataSetState
            Get
                Return (m_State)
            End Get
        End Property

        'Írhatóság--------------------------------------------
        Public Property Writeable() As Boolean
            Get
                Return (m_Writeable)
            End Get
            Set(ByVal value As Boolean)
                m_Writeable = value
            End Set
        End Property
        '================================================================================

        '================================================================================
        'Esemény lekezelő szubrutinok----------------------------------------------------
        '================================================================================
        Protected Overridable Sub StateChanged()
        End Sub
        ''' <summary>
        ''' The hooks are empty here. Each Before hook runs after the guard checks but before its
        ''' operation changes anything, so an exception thrown in one aborts that operation's own
        ''' changes.
        ''' </summary>
        Protected Overridable Sub BeforeOpen()
        End Sub
        Protected Overridable Sub AfterOpen()
        End Sub
        Protected Overridable Sub BeforeClose()
        End Sub
        Protected Overridable Sub AfterClose()
        End Sub
        Protected Overridable Sub BeforeInsert()
        End Sub
        Protected Overridable Sub AfterInsert()
        End Sub
        Protected Overridable Sub BeforeEdit()
        End Sub
        Protected Overridable Sub AfterEdit()
        End Sub
        Protected Overridable Sub BeforeDelete()
        End Sub
        Protected Overridable Sub AfterDelete()
        End Sub
        Protected Overridable Sub BeforePost()
        End Sub
        Protected Overridable Sub AfterPost()
        End Sub
        Protected Overridable Sub BeforeCancel()
        End Sub
        Protected Overridable Sub AfterCancel()
        End Sub
        ''' <summary>
        ''' DataChanged fires after cursor moves, Post, Cancel, Delete and Close. RecordChanged
        ''' fires after cursor moves, Open, Insert, Delete and Close.
        ''' </summary>
        Protected Overridable Sub DataChanged()
        End Sub
        Protected Overridable Sub RecordChanged()
        End Sub
        '================================================================================

        '================================================================================
        'Segéd metódusok, függvények----------------------------------------------------
        '================================================================================
        'Ellenőrzi a kurzormozgatást
        Private Sub CheckCursorMove()
            ' The checks run in this order, so a closed set reports EDataSetNotOpened rather than
            ' EDataSetNotBrowse.
            CheckOpen()
            CheckBrowse()
        End Sub

        'Ellenőrzi a megnyitás tényét
        Private Sub CheckOpen()
            If m_State = DataSetState.Closed Then Throw New EDataSetNotOpened
        End Sub

        'Ellenőrzi a szerkesztési-, vagy beszúrás állapotot
        Private Sub CheckModifying()
            ' This uses non-short-circuit Or, but both sides are plain field reads, so the result
            ' is the same as with OrElse.
            If Not (m_State = DataSetState.Edit Or m_State = DataSetState.Insert) Then
                Throw New EDataSetCanNotModifying
            End If
        End Sub

        'Ellenőrzi a tallózási állapotot
        Private Sub CheckBrowse()
            If m_State <> DataSetState.Browse Then Throw New EDataSetNotBrowse
        End Sub

        'Ellenőrzi az írhatóságot.
        Private Sub CheckWriteable()
            If Not Writeable Then Throw New ECanNotModifyReadOnlyDataset
        End Sub
        '================================================================================

        '================================================================================
        Protected Sub GotoRecord(ByVal No As Integer)
            ' A Closed set also fails this check. An out-of-range No is ignored silently, and Bof
            ' and Eof are not updated; with 5 records, GotoRecord(5) or GotoRecord(-1) leaves the
            ' cursor where it is.
            CheckBrowse()
            If (0 <= No And No < m_RecordBuffers.Count) Then
                m_RecordNo = No
                RecordChanged()
                DataChanged()
            End If
        End Sub
        '================================================================================

        '================================================================================
        'Sorosítható osztály------------------------------------------------------------
        '================================================================================
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' The keys are "o" for the cursor, "so" for the saved cursor, "x" for the buffer
            ' count, "b0" to "b{x-1}" for the buffers, "s" for the state as an integer and "v" for
            ' writeability. The constructor below reads exactly these names. Bof, Eof, the Edit
            ' snapshot and the domain field list are not written.
            info.AddValue("o", m_RecordNo)
            info.AddValue("so", m_StoreRecordNo)
            info.AddValue("x", m_RecordBuffers.Count)
            For i As Integer = 0 To m_RecordBuffers.Count - 1
                info.AddValue("b" & i.ToString(), m_RecordBuffers.Item(i), GetType(RecordBuffer))
            Next
            info.AddValue("s", CInt(m_State))
            info.AddValue("v", m_Writeable)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New()
            m_RecordNo = info.GetInt32("o")
            m_StoreRecordNo = info.GetInt32("so")
            ' This replaces the list created by the field initializer. Buffers are read back in
            ' index order, so the restored "o" and "so" point at the same records as before.
            m_RecordBuffers = New List(Of RecordBuffer)
            Dim c As Integer = info.GetInt32("x")
            For i As Integer = 0 To c - 1
                Dim rb As RecordBuffer = CType(info.GetValue("b" & i.ToString(), GetType(RecordBuffer)), RecordBuffer)
                m_RecordBuffers.Add(rb)
            Next
            ' The state is restored exactly as stored, so a set serialized while in Insert or Edit
            ' comes back in that state.
            m_State = CType(info.GetInt32("s"), DataSetState)
            m_Writeable = info.GetBoolean("v")
        End Sub
        '================================================================================

    End Class
#End Region

#Region "DataSet"
    ''' <summary>
    ''' A concrete set whose fields are defined at run time through Fields.Add or Fields.Insert.
    ''' Each new record starts with one Nothing entry per defined field.
    ''' </summary>
    <Serializable()> Public Class DataSet
        Inherits DataSetBase

        Private m_FieldSet As DataSetFieldSet
        Public Sub New()
            MyBase.New()
            ' The field set keeps a back-reference to this instance, and Field.Value uses that
            ' link to find the current record.
            m_FieldSet = New DataSetFieldSet(Me)
        End Sub

        'Új rekord létrehozása
        Protected Overrides Function CreateRecord() As RecordBuffer
            Return (Fields.CreateRecordBuffer())
        End Function

        'Esemény lekezelő szubrutinok----------------------------------------------------
        Protected Friend Overridable Sub BeforeInsertField(ByVal n As String, ByVal dt As Type)
        End Sub
        ''' <summary>
        ''' These field-structure hooks are called by DataSetFieldSet around FieldSet.Add, Insert,
        ''' Clear and RemoveAt, and are empty here. BeforeDeleteField receives Nothing when Clear
        ''' removes all fields at once.
        ''' </summary>
        Protected Friend Overridable Sub AfterInsertField(ByVal f As Field)
        End Sub
        Protected Friend Overridable Sub BeforeDeleteField(ByVal f As Field)
        End Sub
        Protected Friend Overridable Sub AfterDeleteField()
        End Sub

        Public Overrides ReadOnly Property Fields() As FieldSetBase
            Get
                Return (m_FieldSet)
            End Get
        End Property

        ''' <summary>
        ''' A field set bound to one DataSet, whose current record supplies the buffer for all its
        ''' fields.
        ''' </summary>
        <Serializable()> Public Class DataSetFieldSet
            Inherits FieldSet
            Friend m_DataSet As DataSet

            'Konstruktor
            Public Sub New(ByVal ds As DataSet)
                ' A field set with no owner would have no record to read, so Nothing is refused
                ' with EDataSetIsNothing.
                If ds Is Nothing Then Throw New EDataSetIsNothing
                m_DataSet = ds
            End Sub

            Public Overrides ReadOnly Property RecordBuffer() As RecordBuffer
                Get
                    ' The deserialization constructor of this class does not set m_DataSet; the
                    ' owning DataSet's constructor sets it afterwards.
                    If m_DataSet Is Nothing Then Return Nothing
                    Return (m_DataSet.RecordBuffer)
                End Get
            End Property

            Protected Overrides Sub BeforeInsertField(ByVal n As String, ByVal dt As System.Type)
                ' Each forwarder checks for Nothing, so field changes on an unlinked set still go
                ' through.
                If DataSet IsNot Nothing Then DataSet.BeforeInsertField(n, dt)
            End Sub
            Protected Overrides Sub AfterInsertField(ByVal f As Field)
                If DataSet IsNot Nothing Then DataSet.AfterInsertField(f)
            End Sub
            Protected Overrides Sub BeforeDeleteField(ByVal f As Field)
                If DataSet IsNot Nothing Then DataSet.BeforeDeleteField(f)
            End Sub
            Protected Overrides Sub AfterDeleteField()
                If DataSet IsNot Nothing Then DataSet.AfterDeleteField()
            End Sub

            Public ReadOnly Property DataSet() As DataSet
                Get
                    Return (m_DataSet)
                End Get
            End Property


            <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub
            ''' <summary>
            ''' Reads back only the fields and leaves m_DataSet for the owner to set.
            ''' </summary>
            Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub
        End Class

        '================================================================================
        'Sorosítható osztály------------------------------------------------------------
        '================================================================================
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' The field set is stored under "f" after the base keys. Its fields are serialized
            ' with it, including each field's back-reference to the set.
            info.AddValue("f", m_FieldSet, GetType(DataSetFieldSet))
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            m_FieldSet = CType(info.GetValue("f", GetType(DataSetFieldSet)), DataSetFieldSet)
            ' The field set's own stream holds only its fields, so the owner link is re-pointed
            ' here. Without it, Field.Value would find no record buffer.
            m_FieldSet.m_DataSet = Me
        End Sub
        '================================================================================

    End Class
#End Region

#Region "Rekord puffer"
    ''' <summary>
    ''' One record: the values by field name (the case of the name does not matter). RecordID is the
    ''' record's number in its table: a catalogue row gets its row number from the loader (child
    ''' tables refer to it in "rec_no"), a new record the next free number. Copy keeps the RecordID,
    ''' so the indexes find the record an Edit snapshot stands for.
    ''' </summary>
    <Serializable()> Public Class RecordBuffer
        ''' <summary>
        ''' Shared by all record buffers in the process. It holds the highest ID handed out or
        ''' assigned so far.
        ''' </summary>
        Private Shared s_LastID As Integer = 0
        ''' <summary>
        ''' 0 means the buffer is not yet numbered; a number is taken on the first read of RecordID.
        ''' </summary>
        Private m_RecordID As Integer = 0
        Private m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        'Mező értéke (hiányzó mező: Nothing)
        Default Public Property Item(ByVal name As String) As Object
            Get
                Dim v As Object = Nothing
                ' A missing name leaves v as Nothing, so an absent field and a field holding
                ' Nothing read the same.
                m_Values.TryGetValue(name, v)
                Return (v)
            End Get
            Set(ByVal value As Object)
                ' Setting an unknown name adds it. Lookup ignores case, so "Price" and "PRICE" are
                ' one entry.
                m_Values(name) = value
            End Set
        End Property

        'Mező név és érték párja
        Public ReadOnly Property Fields(ByVal name As String) As KeyValuePair(Of String, Object)
            Get
                Return (New KeyValuePair(Of String, Object)(name, Item(name)))
            End Get
        End Property

        'Rekord azonosító
        Public Property RecordID() As Integer
            Get
                ' The first read of a zero ID draws the next counter value atomically. For
                ' example, after the loader set IDs 1 to 3, s_LastID is 3, and the first new
                ' buffer to be read gets 4.
                If m_RecordID = 0 Then m_RecordID = Threading.Interlocked.Increment(s_LastID)
                Return (m_RecordID)
            End Get
            Friend Set(ByVal value As Integer)
                m_RecordID = value
                ' Raises the counter to any assigned ID above it, so lazily numbered buffers draw
                ' numbers above every assigned one.
                If s_LastID < value Then s_LastID = value
            End Set
        End Property

        'Betöltés után a következő új rekord száma a betöltöttek fölött marad
        <System.Runtime.Serialization.OnDeserialized()> Private Sub Deserialized(ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runs after the formatter has restored m_RecordID and raises the counter the same way
            ' the setter does.
            If s_LastID < m_RecordID Then s_LastID = m_RecordID
        End Sub

        'Másolat
        Public Function Copy() As RecordBuffer
            Dim rb As New RecordBuffer
            ' Reading RecordID rather than the field makes an unnumbered original take a number
            ' first, so the copy and the original share one ID.
            rb.m_RecordID = RecordID
            For Each kv As KeyValuePair(Of String, Object) In m_Values
                ' Entries are copied one by one, but the value objects themselves are not cloned;
                ' a mutable object stored as a value is shared with the copy. The new dictionary
                ' gets the same case-insensitive comparer from its field initializer.
                rb.m_Values.Add(kv.Key, kv.Value)
            Next
            Return (rb)
        End Function
    End Class
#End Region

    'Adatbázis hibák őse
    Public Class DBException
        Inherits Exception
        ''' <summary>
        ''' Base of the state and field errors in this namespace. The lookup and index errors at the
        ''' end derive from Exception directly, so catching DBException does not catch them.
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class EDataSetNotOpened
        Inherits DBException
        Public Sub New()
            MyBase.New("Az adathalmaz nincs megnyitva!")
        End Sub
    End Class

    Public Class EDataSetNotBrowse
        Inherits DBException
        Public Sub New()
            MyBase.New("Az adathalmaz nem tallózó állapotban van!")
        End Sub
    End Class

    Public Class EDataSetCanNotModifying
        Inherits DBException
        Public Sub New()
            MyBase.New("Az adathalmaz nincs szerkesztő vagy beszúró állapotban!")
        End Sub
    End Class

    Public Class EDataSetNoRecordForEdit
        Inherits DBException
        Public Sub New()
            MyBase.New("Nincs szerkeszthető rekord!")
        End Sub
    End Class

    Public Class ECanNotModifyReadOnlyDataset
        Inherits DBException
        Public Sub New()
            MyBase.New("Az adathalmaz csak olvasható!")
        End Sub
    End Class

    Public Class EFieldMustHaveValue
        Inherits DBException
        Public Sub New(ByVal name As String)
            MyBase.New(String.Format("A mezőnek ({0:G}) értéket kell kapnia!", name))
        End Sub
    End Class

    Public Class EDataSetIsNothing
        Inherits DBException
        Public Sub New()
            MyBase.New("Az adathalmaz üres vagy nem létezik!")
        End Sub
    End Class

    Public Class ECanNotModifyReadOnlyField
        Inherits DBException
        Public Sub New()
            MyBase.New("Az adatmező csak olvasható!")
        End Sub
    End Class

    Public Class EValueTypeNotMatchDataType
        Inherits DBException
        Public Sub New(ByVal value As Object, ByVal dt As System.Type)
            ' The value is formatted through its ToString, and the type as its full name.
            MyBase.New(String.Format("Az érték típusa ({0:G}) nem egyezik a mező típusával ({1:G})!", value, dt))
        End Sub
    End Class

#Region "Adatmező"
    ''' <summary>
    ''' A named, typed column that stores no value itself: Value reads and writes the entry under
    ''' Name in the field set's current record buffer.
    ''' </summary>
    <Serializable()> Public Class Field
        Protected m_FieldSet As FieldSetBase    'Mezőket tartalmazó halmaz.
        Private m_Name As String                'Mező neve
        Private m_DataType As Type              'Mező típusa
        Private m_Required As Boolean = False   'Kötelező-e értéket kapnia
        Private m_Writeable As Boolean = True   'A mező kitölthetősége

        'Konstruktor
        Public Sub New(ByRef fs As FieldSetBase, ByVal n As String, ByVal dt As Type)
            MyBase.New()
            ' Every Value access goes through the field set, so Nothing is rejected here.
            If fs Is Nothing Then Throw New ArgumentException
            m_FieldSet = fs
            m_DataType = dt
            m_Name = n
        End Sub

        'Mező neve, típusa
        Public ReadOnly Property Name() As String
            Get
                Return (m_Name)
            End Get
        End Property
        Public ReadOnly Property DataType() As Type
            Get
                Return (m_DataType)
            End Get
        End Property

        'A mező kitöltése kötelező-e
        Public Overridable Property Required() As Boolean
            Get
                Return (m_Required)
            End Get
            Set(ByVal value As Boolean)
                ' Only DataSetBase.Post consults this flag.
                m_Required = value
            End Set
        End Property

        'Mező írhatóságának tényéje.
        Public Overridable Property Writeable() As Boolean
            Get
                Return (m_Writeable)
            End Get
            Set(ByVal value As Boolean)
                ' Only the Value setter checks this flag; the record buffer can still be changed
                ' directly.
                m_Writeable = value
            End Set
        End Property

        'Mező érték
        Public Overridable Property Value() As Object
            Get
                ' With no current record the getter returns Nothing, the same as an unset value.
                If m_FieldSet.RecordBuffer Is Nothing Then Return Nothing
                Return (m_FieldSet.RecordBuffer.Item(m_Name))
            End Get
            Set(ByVal newValue As Object)
                If Not Writeable Then Throw New ECanNotModifyReadOnlyField
                ' The exact type or a subclass passes, and Nothing always passes. A boxed Integer
                ' into a Long field throws, because Int32 is neither Int64 nor derived from it; a
                ' String into an Object field passes.
                If (newValue IsNot Nothing AndAlso newValue.GetType IsNot m_DataType AndAlso Not newValue.GetType.IsSubclassOf(m_DataType)) Then
                    Throw New EValueTypeNotMatchDataType(newValue, m_DataType)
                End If
                ' Writes into the live buffer whatever the dataset state is. Value itself does not
                ' require Insert or Edit, but it expects a current record.
                m_FieldSet.RecordBuffer.Item(m_Name) = newValue
            End Set
        End Property

    End Class
#End Region

#Region "Adatmező-készlet"
    ''' <summary>
    ''' An ordered field list plus the current-record source that subclasses supply. The structural
    ''' methods here do nothing; FieldSet implements them.
    ''' </summary>
    Public MustInherit Class FieldSetBase
        Implements System.Runtime.Serialization.ISerializable
        Protected m_Fields As New List(Of Field)

        'Aktuális rekord puffer
        Public MustOverride ReadOnly Property RecordBuffer() As RecordBuffer

        'Konstruktor
        Public Sub New()
            MyBase.New()
        End Sub

        'Mező hozzáadása
        Public Overridable Function Add(ByVal n As String, ByVal dt As Type) As Field
            ' Returns Nothing and adds no field; only FieldSet subclasses define fields.
            Return Nothing
        End Function

        'Mező beillesztése
        Public Overridable Function Insert(ByVal i As Integer, ByVal n As String, ByVal dt As Type) As Field
            Return Nothing
        End Function

        'Törlés
        Public Overridable Sub Clear()
        End Sub

        'Mező törlése
        Public Overridable Sub RemoveAt(ByVal i As Integer)
        End Sub

        'Rekord ID kód
        Public ReadOnly Property RecordID() As Integer
            Get
                ' Reading this on a buffer with ID 0 assigns that buffer a new number. With no
                ' current record it returns 0.
                If (Me.RecordBuffer IsNot Nothing) Then Return (Me.RecordBuffer.RecordID)
                Return (0)
            End Get
        End Property

        'Mezők száma
        Public ReadOnly Property FieldCount() As Integer
            Get
                Return (m_Fields.Count)
            End Get
        End Property

        'Mező hivatkozása
        Default Public ReadOnly Property Field(ByVal i As Integer) As Field
            Get
                ' An index out of range throws from the list.
                Return (m_Fields.Item(i))
            End Get
        End Property
        'név szerinti mezőhivatkozás alapértelmezett tulajdonságként: Fields("param")
        Default Public ReadOnly Property Field(ByVal n As String) As Field
            Get
                Return (FieldByName(n))
            End Get
        End Property
        'név szerinti mezőhivatkozás
        Public ReadOnly Property FieldByName(ByVal n As String) As Field
            Get
                For Each f As Field In m_Fields
                    ' A linear, case-insensitive scan that returns the first match, so a
                    ' duplicated name hides the later field. Returns Nothing when the name is
                    ' absent.
                    If f.Name.Equals(n, StringComparison.OrdinalIgnoreCase) Then Return (f)
                Next
                Return (Nothing)
            End Get
        End Property
        'nyelv függő név szerinti mezőhivatkozás
        Public ReadOnly Property FieldByNameLang(ByVal n As String) As Field
            Get
                ' Tries the name with "HUN" appended first: "name" finds "nameHUN" when present
                ' and falls back to "name" otherwise.
                Dim f As Field = FieldByName(n & "HUN")
                If (f IsNot Nothing) Then Return (f)
                Return (FieldByName(n))
            End Get
        End Property

        'Ellenőrzi, hogy van-e ilyen nevű mező.
        Public Function Has(ByVal name As String) As Boolean
            For Each f As Field In m_Fields
                If f.Name.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        'Üres rekord puffer létrehozása
        Friend Function CreateRecordBuffer() As RecordBuffer
            ' One Nothing entry per field, keyed by field name, so a new record already lists
            ' every column.
            Dim rb As New RecordBuffer
            For Each f As Field In m_Fields
                rb.Item(f.Name) = Nothing
            Next
            Return (rb)
        End Function

        '================================================================================
        'Sorosítható osztály------------------------------------------------------------
        '================================================================================
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Stores the last index, not the count. Three fields store 2 and the reader loops 0 To
            ' 2; no fields store -1 and the loop runs zero times. Fields go under "f0", "f1" and
            ' so on.
            info.AddValue("c", m_Fields.Count - 1)
            For i As Integer = 0 To m_Fields.Count - 1
                info.AddValue("f" & i.ToString(), m_Fields.Item(i), GetType(Field))
            Next
        End Sub
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New()
            Dim c As Integer = info.GetInt32("c")
            For i As Integer = 0 To c
                Dim f As Field = CType(info.GetValue("f" & i.ToString(), GetType(Field)), Field)
                m_Fields.Add(f)
            Next
        End Sub
        '================================================================================

    End Class
#End Region

#Region "Adatmező-készlet beszúrást-, és törlést is lehetővé"
    ''' <summary>
    ''' Adds structural editing to FieldSetBase and wraps each change in Before/After hooks, which
    ''' DataSetFieldSet forwards to its DataSet.
    ''' </summary>
    Public MustInherit Class FieldSet
        Inherits FieldSetBase

        Public Sub New()
            MyBase.New()
        End Sub

        'Mező hozzáadása
        Public Overrides Function Add(ByVal n As String, ByVal dt As Type) As Field
            ' The field is created with Me as its set. Names are not checked for duplicates, and a
            ' Before hook that throws prevents the add.
            BeforeInsertField(n, dt)
            Dim f As New Field(Me, n, dt)
            m_Fields.Add(f)
            AfterInsertField(f)
            Return (f)
        End Function

        'Mező beillesztése
        Public Overrides Function Insert(ByVal i As Integer, ByVal n As String, ByVal dt As Type) As Field
            BeforeInsertField(n, dt)
            Dim f As New Field(Me, n, dt)
            ' i may equal FieldCount to append. A larger i throws from List.Insert after
            ' BeforeInsertField has already run.
            m_Fields.Insert(i, f)
            AfterInsertField(f)
            Return (f)
        End Function

        'Törlés
        Public Overrides Sub Clear()
            ' Nothing tells the hook that all fields are being removed at once.
            BeforeDeleteField(Nothing)
            ' Existing record buffers keep their entries for removed fields; only the field
            ' definitions go.
            m_Fields.Clear()
            AfterDeleteField()
        End Sub

        'Mező törlése
        Public Overrides Sub RemoveAt(ByVal i As Integer)
            ' The Before hook sees the field while it is still in the list. An invalid i throws
            ' from Item before any hook runs.
            BeforeDeleteField(m_Fields.Item(i))
            m_Fields.RemoveAt(i)
            AfterDeleteField()
        End Sub

        'Esemény lekezelő szubrutinok----------------------------------------------------
        Protected Overridable Sub BeforeInsertField(ByVal n As String, ByVal dt As Type)
        End Sub
        Protected Overridable Sub AfterInsertField(ByVal f As Field)
        End Sub
        Protected Overridable Sub BeforeDeleteField(ByVal f As Field)
        End Sub
        Protected Overridable Sub AfterDeleteField()
        End Sub

        '================================================================================
        'Sorosítható osztály------------------------------------------------------------
        '================================================================================
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
        '================================================================================

    End Class
#End Region

    'Adatmező nem található
    Public Class EFieldNotFoundInDataSet
        Inherits Exception
        Public Sub New(ByVal name As String)
            MyBase.New(String.Format("A mező ({0:G}) nem található az adathalmazban!", name))
        End Sub
    End Class

    'Két összehasonlított mezőnek egyező típusúnak kell lennie
    Public Class EFieldTypeAndKeyFieldTypeIsNotEqual
        Inherits Exception
        Public Sub New(ByVal fieldName As String, ByVal keyFieldName As String)
            MyBase.New(String.Format("A mező típusa ({0:G}) és a kulcs típusa ({1:G}) nem egyezik!", fieldName, keyFieldName))
        End Sub
    End Class

    Public Class EIndexAlreadyContainsField
        Inherits Exception
        Public Sub New(ByVal name As String)
            MyBase.New(String.Format("Az index már tartalmazza a mezőt: ({0:G})!", name))
        End Sub
    End Class

End Namespace
