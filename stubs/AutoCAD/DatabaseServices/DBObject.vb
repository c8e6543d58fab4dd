' Stand-in for the host's database objects: DBObject (identity, owner, open state, erase, extension
' dictionary, copying), DBDictionary and Xrecord (named entries holding typed values), and the
' symbol tables with their records: BlockTable/BlockTableRecord (block definitions, model space),
' LayerTable/LayerTableRecord, LinetypeTable/LinetypeTableRecord, and ViewTableRecord.
Namespace DatabaseServices

    Public MustInherit Class DBObject
        Inherits GraphicsInterface.Drawable

        Friend m_Db As Database
        Friend m_Handle As Long
        Friend m_Owner As ObjectId
        Friend m_Erased As Boolean
        Friend m_Write As Boolean = True
        Friend m_XDict As ObjectId

        Public ReadOnly Property Database As Database
            Get
                Return m_Db
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(m_Handle)
            End Get
        End Property

        Public ReadOnly Property ObjectId As ObjectId
            Get
                If m_Db Is Nothing Then Return ObjectId.Null
                Return New ObjectId(Me)
            End Get
        End Property

        Public Overrides ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property

        Public Property OwnerId As ObjectId
            Get
                Return m_Owner
            End Get
            Set(value As ObjectId)
                m_Owner = value
            End Set
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return m_Erased
            End Get
        End Property

        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return m_Write
            End Get
        End Property

        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                Return m_XDict
            End Get
        End Property

        Public Sub UpgradeOpen()
            Remember()
            m_Write = True
        End Sub

        ''' <summary>Marks the object erased and tells the database's ObjectErased listeners.</summary>
        Public Sub [Erase]()
            If m_Erased Then Return
            Remember()
            m_Erased = True
            If m_Db IsNot Nothing Then m_Db.OnErased(Me)
        End Sub

        Public Sub CreateExtensionDictionary()
            If Not m_XDict.IsNull Then Return
            Remember()
            Dim dict As New DBDictionary()
            m_Db.AddObject(dict, ObjectId)
            m_XDict = dict.ObjectId
        End Sub

        ''' <summary>Erases the extension dictionary when it holds no entries.</summary>
        Public Sub ReleaseExtensionDictionary()
            If m_XDict.IsNull Then Return
            Dim dict = DirectCast(m_XDict.Obj, DBDictionary)
            If dict.Count > 0 Then Return
            Remember()
            If Not dict.IsErased Then dict.Erase()
            m_XDict = ObjectId.Null
        End Sub

        ''' <summary>A copy outside any database; the extension dictionary stays with the original.</summary>
        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(Activator.CreateInstance([GetType](), True), DBObject)
            copy.ReadFields(SaveState())
            copy.m_XDict = ObjectId.Null
            Return copy
        End Function

        ''' <summary>Takes over the properties of another object of the same kind, keeping its own identity.</summary>
        Public Overrides Sub CopyFrom(source As Runtime.RXObject)
            Remember()
            Dim xdict = m_XDict
            ReadFields(DirectCast(source, DBObject).SaveState())
            m_XDict = xdict
        End Sub

        ''' <summary>Whether o is still one of the objects this one owns.</summary>
        Friend Overridable Function Owns(o As DBObject) As Boolean
            Return m_XDict.Obj Is o
        End Function

        ''' <summary>Writes the object's own properties (see DrawingFile.vb for the form).</summary>
        Friend Overridable Sub WriteFields(r As DwgRecord)
            r.Put("xdict", m_XDict)
        End Sub

        Friend Overridable Sub ReadFields(r As DwgRecord)
            m_XDict = r.Id("xdict")
        End Sub

        ''' <summary>The whole state as a record (the identity in its head, the properties as fields).</summary>
        Friend Function SaveState() As DwgRecord
            Dim r As New DwgRecord([GetType]().Name, m_Handle, m_Owner, m_Erased)
            WriteFields(r)
            Return r
        End Function

        Friend Sub RestoreState(r As DwgRecord)
            m_Erased = r.Erased
            m_Owner = r.IdFrom(r.Owner)
            ReadFields(r)
        End Sub

        ''' <summary>Lets the running transaction keep the state before a change, for Abort.</summary>
        Friend Sub Remember()
            ' Every setter in this file calls this without testing IsWriteEnabled, so an object
            ' opened for read can still be changed here. The host instead throws eNotOpenForWrite
            ' when an object opened for read is modified.
            If m_Db Is Nothing Then Return
            Dim t = m_Db.TopTransaction
            If t IsNot Nothing Then t.Remember(Me)
        End Sub
    End Class

    Public Class Xrecord
        Inherits DBObject

        Private m_Data As New List(Of TypedValue)

        Public Property Data As ResultBuffer
            Get
                Return New ResultBuffer(m_Data.ToArray())
            End Get
            Set(value As ResultBuffer)
                Remember()
                m_Data = New List(Of TypedValue)(value.AsArray())
            End Set
        End Property

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            For Each tv In m_Data
                r.Put("value", tv)
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Data = (From v In r.All("value") Select DwgRecord.Typed(v)).ToList()
        End Sub
    End Class

    ''' <summary>Named entries, each owning an object; enumerated as DictionaryEntry (name, ObjectId).</summary>
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable

        Private m_Names As New List(Of String)
        Private m_Ids As New List(Of ObjectId)
        Private m_Hard As Boolean

        Public Property TreatElementsAsHard As Boolean
            Get
                Return m_Hard
            End Get
            Set(value As Boolean)
                Remember()
                m_Hard = value
            End Set
        End Property

        ''' <summary>
        ''' Friend in this stub, while the host's DBDictionary exposes Count publicly, so code
        ''' outside this assembly has to enumerate the entries to count them.
        ''' </summary>
        Friend ReadOnly Property Count As Integer
            Get
                Return m_Names.Count
            End Get
        End Property

        Private Function IndexOf(name As String) As Integer
            Return m_Names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        Public Function GetAt(name As String) As ObjectId
            Dim i = IndexOf(name)
            ' A missing name throws the framework's KeyNotFoundException here; the host's GetAt
            ' throws its own Runtime.Exception with ErrorStatus.KeyNotFound, so a handler written
            ' for one will not catch the other.
            If i < 0 Then Throw New KeyNotFoundException(name)
            Return m_Ids(i)
        End Function

        ''' <summary>Adds the object to the database under this dictionary; an entry of that name is replaced and its object erased.</summary>
        Public Function SetAt(name As String, value As DBObject) As ObjectId
            Remember()
            If value.m_Db Is Nothing Then m_Db.AddObject(value, ObjectId) Else value.m_Owner = ObjectId
            Dim i = IndexOf(name)
            If i >= 0 Then
                Dim old = m_Ids(i).Obj
                If old IsNot value AndAlso old IsNot Nothing AndAlso Not old.IsErased Then old.Erase()
                m_Ids(i) = value.ObjectId
            Else
                m_Names.Add(name)
                m_Ids.Add(value.ObjectId)
            End If
            Return value.ObjectId
        End Function

        ''' <summary>Takes the entry out of the dictionary; the object itself stays.</summary>
        Public Function Remove(name As String) As ObjectId
            Dim i = IndexOf(name)
            If i < 0 Then Throw New KeyNotFoundException(name)
            Remember()
            Dim id = m_Ids(i)
            m_Names.RemoveAt(i)
            m_Ids.RemoveAt(i)
            Return id
        End Function

        Friend Overrides Function Owns(o As DBObject) As Boolean
            Return MyBase.Owns(o) OrElse m_Ids.Contains(o.ObjectId)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim entries As New List(Of DictionaryEntry)
            For i = 0 To m_Names.Count - 1
                entries.Add(New DictionaryEntry(m_Names(i), m_Ids(i)))
            Next
            Return entries.GetEnumerator()
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("hard", m_Hard)
            For i = 0 To m_Names.Count - 1
                r.Put("entry", m_Ids(i))
                r.Put("entryname", m_Names(i))
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Hard = r.Flag("hard")
            m_Names = New List(Of String)
            m_Ids = New List(Of ObjectId)
            Dim ids = r.Ids("entry"), names = r.All("entryname")
            For i = 0 To ids.Count - 1
                If ids(i).IsNull Then Continue For
                m_Names.Add(CStr(names(i)))
                m_Ids.Add(ids(i))
            Next
        End Sub
    End Class

    ''' <summary>Records by name, in the order added; enumerated as ObjectId (erased records left out).</summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Private m_Records As New List(Of ObjectId)

        Private Function Find(name As String) As ObjectId
            For Each rid In m_Records
                Dim rec = DirectCast(rid.Obj, SymbolTableRecord)
                If Not rec.IsErased AndAlso String.Equals(rec.Name, name, StringComparison.OrdinalIgnoreCase) Then Return rid
            Next
            Return ObjectId.Null
        End Function

        Public Function Has(name As String) As Boolean
            Return Not Find(name).IsNull
        End Function

        Public Function Has(id As ObjectId) As Boolean
            Return m_Records.Contains(id) AndAlso Not id.IsErased
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = Find(name)
                If id.IsNull Then Throw New Runtime.Exception(Runtime.ErrorStatus.KeyNotFound, name)
                Return id
            End Get
        End Property

        ''' <summary>Adds the record to the table and to the database.</summary>
        Public Function Add(value As SymbolTableRecord) As ObjectId
            ' A second record with the same name is refused with DuplicateKey here, while the host
            ' reports this case as DuplicateRecordName, so code that checks the ErrorStatus will
            ' see different values.
            If Has(value.Name) Then Throw New Runtime.Exception(Runtime.ErrorStatus.DuplicateKey, value.Name)
            m_Db.AddObject(value, ObjectId)
            Insert(value)
            Return value.ObjectId
        End Function

        Friend Sub Insert(value As DBObject)
            Remember()
            m_Records.Add(value.ObjectId)
        End Sub

        Friend Overrides Function Owns(o As DBObject) As Boolean
            Return MyBase.Owns(o) OrElse m_Records.Contains(o.ObjectId)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return m_Records.Where(Function(x) Not x.IsErased).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            For Each rid In m_Records
                r.Put("record", rid)
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Records = (From x In r.Ids("record") Where Not x.IsNull).ToList()
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject

        Private m_Name As String = ""

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                Remember()
                m_Name = value
            End Set
        End Property

        ''' <summary>The name stays: two records of one table never share a name.</summary>
        Public Overrides Sub CopyFrom(source As Runtime.RXObject)
            Dim name = m_Name
            MyBase.CopyFrom(source)
            m_Name = name
        End Sub

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("name", m_Name)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Name = r.Text("name")
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    ''' <summary>A block definition (or model space): its entities, enumerated as ObjectId (erased ones left out).</summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Shared ReadOnly ModelSpace As String = "*Model_Space"
        ''' <summary>
        ''' Friend in this stub, while the host's BlockTableRecord.PaperSpace is public like
        ''' ModelSpace, so code outside this assembly cannot use it.
        ''' </summary>
        Friend Shared ReadOnly PaperSpace As String = "*Paper_Space"

        Private m_Entities As New List(Of ObjectId)
        Private m_Origin As Geometry.Point3d

        Public Property Origin As Geometry.Point3d
            Get
                Return m_Origin
            End Get
            Set(value As Geometry.Point3d)
                Remember()
                m_Origin = value
            End Set
        End Property

        ''' <summary>Adds the entity to the database, owned by this block.</summary>
        Public Function AppendEntity(entity As Entity) As ObjectId
            If m_Db Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.NullObjectId)
            m_Db.AddObject(entity, ObjectId)
            Insert(entity)
            Return entity.ObjectId
        End Function

        Friend Sub Insert(entity As DBObject)
            Remember()
            m_Entities.Add(entity.ObjectId)
        End Sub

        Friend Overrides Function Owns(o As DBObject) As Boolean
            Return MyBase.Owns(o) OrElse m_Entities.Contains(o.ObjectId)
        End Function

        ''' <summary>The entities still in the drawing.</summary>
        Friend Function Entities() As IEnumerable(Of Entity)
            Return From x In m_Entities Where x.IsValid AndAlso Not x.IsErased Select DirectCast(x.Obj, Entity)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return m_Entities.Where(Function(x) Not x.IsErased).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>Only the definition's own properties: the entities stay with their block.</summary>
        Public Overrides Sub CopyFrom(source As Runtime.RXObject)
            Dim entities = m_Entities
            MyBase.CopyFrom(source)
            m_Entities = entities
        End Sub

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("origin", m_Origin)
            For Each rid In m_Entities
                r.Put("entity", rid)
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Origin = r.Point("origin")
            m_Entities = (From x In r.Ids("entity") Where Not x.IsNull).ToList()
        End Sub
    End Class

    Public Class LayerTable
        Inherits SymbolTable

        ''' <summary>Removes the named field from the table's property list; the stand-in keeps no such fields.</summary>
        Public Sub RemoveField(name As String)
        End Sub
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Private m_Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Private m_Linetype As ObjectId
        Private m_LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Private m_Off, m_Hidden As Boolean

        Public Property Color As Colors.Color
            Get
                Return m_Color
            End Get
            Set(value As Colors.Color)
                Remember()
                m_Color = value
            End Set
        End Property

        Public Property LinetypeObjectId As ObjectId
            Get
                Return m_Linetype
            End Get
            Set(value As ObjectId)
                Remember()
                m_Linetype = value
            End Set
        End Property

        Public Property LineWeight As LineWeight
            Get
                Return m_LineWeight
            End Get
            Set(value As LineWeight)
                Remember()
                m_LineWeight = value
            End Set
        End Property

        Public Property IsOff As Boolean
            Get
                Return m_Off
            End Get
            Set(value As Boolean)
                Remember()
                m_Off = value
            End Set
        End Property

        Public Property IsHidden As Boolean
            Get
                Return m_Hidden
            End Get
            Set(value As Boolean)
                Remember()
                m_Hidden = value
            End Set
        End Property

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("color", m_Color)
            r.Put("linetype", m_Linetype)
            r.Put("lineweight", CInt(m_LineWeight))
            r.Put("off", m_Off)
            r.Put("hidden", m_Hidden)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Color = r.Color("color")
            m_Linetype = r.Id("linetype")
            m_LineWeight = CType(CInt(r.Number("lineweight")), LineWeight)
            m_Off = r.Flag("off")
            m_Hidden = r.Flag("hidden")
        End Sub
    End Class

    Public Class LinetypeTable
        Inherits SymbolTable
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord

        Private m_Description As String = ""

        ''' <summary>
        ''' Friend in this stub, while the host's LinetypeTableRecord.AsciiDescription is public, so
        ''' code outside this assembly can neither read nor set it.
        ''' </summary>
        Friend Property AsciiDescription As String
            Get
                Return m_Description
            End Get
            Set(value As String)
                Remember()
                m_Description = value
            End Set
        End Property

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("description", m_Description)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Description = r.Text("description")
        End Sub
    End Class

    Public MustInherit Class AbstractViewTableRecord
        Inherits SymbolTableRecord

        Private m_Center As Geometry.Point2d
        Private m_Height, m_Width As Double

        ''' <summary>
        ''' In this stub the centre, height and width are neither written by WriteFields nor kept by
        ''' Remember, so they are lost when the drawing is saved and are not restored on Abort. The
        ''' host's view records keep these values in the drawing.
        ''' </summary>
        Public Property CenterPoint As Geometry.Point2d
            Get
                Return m_Center
            End Get
            Set(value As Geometry.Point2d)
                m_Center = value
            End Set
        End Property

        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(value As Double)
                m_Height = value
            End Set
        End Property

        Public Property Width As Double
            Get
                Return m_Width
            End Get
            Set(value As Double)
                m_Width = value
            End Set
        End Property
    End Class

    ''' <summary>A view (centre and size of what is shown), given to the editor to set the current view.</summary>
    Public Class ViewTableRecord
        Inherits AbstractViewTableRecord
    End Class

End Namespace
