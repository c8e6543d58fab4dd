' Holds the Wrapper objects of one AutoCAD document, keyed by entity handle, together with the
' single transaction in which all reads and writes run. Wrappers are loaded lazily and rebuilt by
' reflection from Xrecords in the entity's extension dictionary. Modified and Erased mark cached
' entries and append them to an ordered log, and ApplyCache replays that log into the drawing.
' CommitAndContinue, End and Abort then dispose what the transaction opened and commit or abort
' it. Only CommitAndContinue starts a new transaction afterwards. Store and Retrieve walk
' attribute-tagged properties recursively and write one Xrecord per value under names built from
' the prefix constants.
Imports WeltaVex.Objects
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects

Partial Public NotInheritable Class WrapperCache

    Partial Private Class WrapperCacheObject
        ''' <summary>
        ''' Pieces of Xrecord entry names. Each entry name is the parent prefix, then _PROP., then
        ''' the property name, optionally followed by _CLASSNAME plus an index, or by ._CNT.
        ''' </summary>
        Private Const _CLASSNAME As String = "_CLASSNAME"
        Private Const _PROPPREFIX As String = "_PROP."
        Private Const _FLDPREFIX As String = "_FLD_."
        Private Const _CNT As String = "._CNT"

        Private m_Document As Autodesk.AutoCAD.ApplicationServices.Document
        Private m_Transaction As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        ''' <summary>
        ''' Holds at most one entry per handle. An entry stays here across CommitAndContinue unless
        ''' it is marked erased, and ReleaseCache empties it on End and Abort.
        ''' </summary>
        Private m_Cache As New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, CachedWrapper)
        ''' <summary>
        ''' CachedWrapper is a value type, so reading m_Cache(h) returns a copy. Every change to a
        ''' flag or to the wrapper must be written back with m_Cache(h) = cw, or it is lost.
        ''' </summary>
        Private Structure CachedWrapper
            Dim Modified As Boolean, Erased As Boolean, Wrapper As Wrapper
        End Structure
        ''' <summary>
        ''' m_Log keeps the order of logged handles, and m_LogOp holds the last operation for each
        ''' one. Log keeps the two collections in step, with exactly one entry per handle.
        ''' </summary>
        Private m_Log As New List(Of Autodesk.AutoCAD.DatabaseServices.Handle)
        Private Enum Operation
            Erased
            Modified
        End Enum
        Private m_LogOp As New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, Operation)
        Private disposedValue As Boolean = False

        Public ReadOnly Property Document() As Autodesk.AutoCAD.ApplicationServices.Document
            Get
                Return (m_Document)
            End Get
        End Property
        Public ReadOnly Property Database() As Autodesk.AutoCAD.DatabaseServices.Database
            Get
                If (m_Document IsNot Nothing) Then
                    Return (m_Document.Database)
                End If
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Transaction() As Autodesk.AutoCAD.DatabaseServices.Transaction
            Get
                Return (m_Transaction)
            End Get
        End Property

        ''' <summary>
        ''' Starts the transaction that every later GetObject call in this class uses, until End or
        ''' Abort.
        ''' </summary>
        Public Sub New(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            If (m_Document IsNot Nothing) Then
                Abort()
                If (m_Transaction IsNot Nothing) Then
                    m_Transaction.Dispose()
                End If
            End If

            m_Document = doc
            m_Transaction = m_Document.TransactionManager.StartTransaction()
        End Sub

        ''' <summary>
        ''' Writes the log to the drawing first, so that the flags below describe work that has
        ''' already been applied.
        ''' </summary>
        Public Sub CommitAndContinue()
            ApplyCache()
            Dim toModify As New List(Of Autodesk.AutoCAD.DatabaseServices.Handle)
            Dim toErase As New List(Of Autodesk.AutoCAD.DatabaseServices.Handle)
            Dim cw As CachedWrapper
            ' Handles are collected first and changed afterwards, because changing m_Cache while
            ' enumerating its Keys would invalidate the enumerator. Modified entries are kept with
            ' the flag reset, and erased entries are dropped.
            For Each h As Autodesk.AutoCAD.DatabaseServices.Handle In m_Cache.Keys
                cw = m_Cache(h)
                If cw.Erased Then
                    toErase.Add(h)
                ElseIf cw.Modified Then
                    toModify.Add(h)
                End If
            Next

            For Each h As Autodesk.AutoCAD.DatabaseServices.Handle In toModify
                cw = m_Cache(h)
                cw.Modified = False
                m_Cache(h) = cw
            Next
            For Each h As Autodesk.AutoCAD.DatabaseServices.Handle In toErase
                m_Cache.Remove(h)
            Next

            If (m_Transaction IsNot Nothing) Then
                ' Every object the transaction still holds open is disposed before Commit, and the
                ' same step comes before Commit or Abort in End and Abort.
                Dim objs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = m_Transaction.GetAllObjects()
                For Each o As Autodesk.AutoCAD.DatabaseServices.DBObject In objs
                    If Not o.IsDisposed Then
                        o.Dispose()
                    End If
                Next

                m_Transaction.Commit()
                m_Transaction.Dispose()
                m_Transaction = Nothing
            End If

            ' A new transaction is opened at once, so Retrieve, Erased and Modified keep working
            ' after the commit.
            m_Transaction = m_Document.TransactionManager.StartTransaction()
        End Sub

        ''' <summary>
        ''' Applies the log, clears the wrapper cache and commits. Afterwards Transaction is
        ''' Nothing, so this object must not be used again; the owner removes it after End returns.
        ''' </summary>
        Public Sub [End]()
            ApplyCache()
            ReleaseCache()

            If (m_Transaction IsNot Nothing) Then
                Dim objs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = m_Transaction.GetAllObjects()
                For Each o As Autodesk.AutoCAD.DatabaseServices.DBObject In objs
                    If Not o.IsDisposed Then
                        o.Dispose()
                    End If
                Next

                m_Transaction.Commit()
                m_Transaction.Dispose()
                m_Transaction = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Clears the wrapper cache and aborts the transaction. Neither m_Log nor m_LogOp is
        ''' touched here.
        ''' </summary>
        Public Sub Abort()
            ReleaseCache()

            If (m_Transaction IsNot Nothing) Then
                Dim objs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = m_Transaction.GetAllObjects()
                For Each o As Autodesk.AutoCAD.DatabaseServices.DBObject In objs
                    If Not o.IsDisposed Then
                        o.Dispose()
                    End If
                Next

                m_Transaction.Abort()
                m_Transaction.Dispose()
                m_Transaction = Nothing
            End If
        End Sub

        ''' <summary>
        ''' A handle with no stored wrapper is never cached, so each later call for it tries the
        ''' extension dictionary again. Entries marked erased are returned only when erasedAlso is
        ''' True.
        ''' </summary>
        Public Function Retrieve(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal erasedAlso As Boolean) As Wrapper
            If Not m_Cache.ContainsKey(h) Then
                RetrieveWrapper(h)
            End If
            If m_Cache.ContainsKey(h) Then
                Dim cw As CachedWrapper = m_Cache(h)
                If (erasedAlso Or (Not cw.Erased)) Then
                    Return (cw.Wrapper)
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' TestHandle with throwError False loads the wrapper if needed. A known wrapper is only
        ''' marked and logged, and ApplyCache erases it later. An unknown handle whose object is
        ''' valid and not yet erased is erased immediately.
        ''' </summary>
        Public Sub Erased(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
            If TestHandle(h, False) Then
                Dim obj As CachedWrapper = m_Cache(h)
                obj.Erased = True
                m_Cache(h) = obj
                Log(h, Operation.Erased)
            Else
                Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Document.Database.GetObjectId(False, h, 0)
                If (id.IsValid And Not id.IsErased) Then
                    Using o As Autodesk.AutoCAD.DatabaseServices.DBObject = Transaction.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
                        o.Erase()
                    End Using
                End If
            End If

        End Sub

        ''' <summary>
        ''' Adds an entry when the handle is new, with Erased False. Otherwise it replaces the
        ''' wrapper and keeps the existing Erased flag. Either way the handle is logged, and Log
        ''' throws if the handle's last logged operation was an erase.
        ''' </summary>
        Public Sub Modified(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal w As Wrapper)
            If m_Cache.ContainsKey(h) Then
                Dim cw As CachedWrapper = m_Cache(h)
                cw.Wrapper = w
                cw.Modified = True
                m_Cache(h) = cw
            Else
                Dim cw As New CachedWrapper
                cw.Erased = False
                cw.Modified = True
                cw.Wrapper = w
                m_Cache.Add(h, cw)
            End If
            Log(h, Operation.Modified)
        End Sub

        ''' <summary>
        ''' Moves the handle to the end of the log with its newest operation. Example: Modified A,
        ''' Erased B, Modified A leaves the log as B then A. An erase may replace a logged modify,
        ''' but a modify after a logged erase throws.
        ''' </summary>
        Private Sub Log(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal op As Operation)
            If m_Log.Contains(h) Then
                If m_LogOp(h) = Operation.Erased And op = Operation.Modified Then
                    Throw New Exception("Erased, cannot modify!")
                End If
                m_Log.Remove(h)
                m_LogOp.Remove(h)
            End If
            m_Log.Add(h)
            m_LogOp.Add(h, op)
        End Sub

#Region "layer methods"

        ''' <summary>
        ''' Resolves the handle in the document database and opens the entity for write before
        ''' applying the layer for the system code.
        ''' </summary>
        Public Sub SetLayer(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal sys As Integer)
            Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Document.Database.GetObjectId(False, h, 0)
            Using ent As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(Transaction.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), Autodesk.AutoCAD.DatabaseServices.Entity)

                SetLayer(ent, sys)

            End Using
        End Sub

        ''' <summary>
        ''' Sets LinetypeScale to 1 and the layer by name, then looks for the non-erased layer
        ''' record whose name matches exactly and case-sensitively and sets that layer id. When no
        ''' record matches, the method returns without setting an id.
        ''' </summary>
        Public Sub SetLayer(ByVal ent As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal sys As Integer)
            Dim layerName As String = GetLayer(sys)

            ent.LinetypeScale = 1
            ent.Layer = layerName
            Dim layerTable As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                CType(Transaction.GetObject(Document.Database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.LayerTable)
            Using layerTable
                For Each layerId As Autodesk.AutoCAD.DatabaseServices.ObjectId In layerTable
                    Dim layerTableRecord As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = _
                        CType(Transaction.GetObject(layerId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)
                    Using layerTableRecord
                        If Not layerTableRecord.IsErased Then
                            If (layerTableRecord.Name.Equals(layerName)) Then
                                'set layer of entire after-break element
                                If Not ent.IsWriteEnabled Then
                                    ent.UpgradeOpen()
                                End If
                                ent.SetLayerId(layerTableRecord.ObjectId, False)
                                Return
                            End If
                        End If
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Throws when the handle has no stored wrapper, even though the layer step itself only
        ''' needs the entity.
        ''' </summary>
        Public Sub UpdateLayer(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
            TestHandle(h, True)
            Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Document.Database.GetObjectId(False, h, 0)
            Using ent As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(Transaction.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), Autodesk.AutoCAD.DatabaseServices.Entity)

                UpdateLayer(ent)

            End Using
        End Sub

        ''' <summary>
        ''' Resolves the entity's current layer name to a non-erased layer record with an exact,
        ''' case-sensitive name match and sets its id. The entity is upgraded to write only when a
        ''' match is found.
        ''' </summary>
        Public Sub UpdateLayer(ByVal ent As Autodesk.AutoCAD.DatabaseServices.Entity)
            Dim layerName As String = ent.Layer

            Dim layerTable As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                CType(Transaction.GetObject(Document.Database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.LayerTable)
            Using layerTable
                For Each layerId As Autodesk.AutoCAD.DatabaseServices.ObjectId In layerTable
                    Dim layerTableRecord As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = _
                        CType(Transaction.GetObject(layerId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)
                    Using layerTableRecord
                        If Not layerTableRecord.IsErased Then
                            If (layerTableRecord.Name.Equals(layerName)) Then
                                'set layer of entire after-break element
                                If Not ent.IsWriteEnabled Then
                                    ent.UpgradeOpen()
                                End If
                                ent.SetLayerId(layerTableRecord.ObjectId, False)
                                Return
                            End If
                        End If
                    End Using
                Next
            End Using
        End Sub

#End Region

        ''' <summary>
        ''' Returns whether a wrapper is cached for h after trying to load it. When throwError is
        ''' True and no wrapper exists, it throws instead.
        ''' </summary>
        Private Function TestHandle(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal throwError As Boolean) As Boolean
            If Not m_Cache.ContainsKey(h) Then
                RetrieveWrapper(h)
            End If
            If Not m_Cache.ContainsKey(h) And throwError Then
                Throw New Exception("nincs ilyen objektum")
            End If
            Return (m_Cache.ContainsKey(h))
        End Function

        ''' <summary>
        ''' Only a handle with a stored wrapper gets an entry. Erased starts as the database's erase
        ''' state for the handle and stays False if the handle cannot be resolved.
        ''' </summary>
        Private Sub RetrieveWrapper(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
            Dim w As Wrapper = Retrieve(h, Database, Transaction)
            If (w IsNot Nothing) Then
                Dim cw As New CachedWrapper
                cw.Erased = False
                Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId
                Try
                    id = Document.Database.GetObjectId(False, h, 0)
                    cw.Erased = id.IsErased
                Catch ex As Exception

                End Try
                cw.Modified = False
                cw.Wrapper = w
                m_Cache.Add(h, cw)
            End If
        End Sub

        ''' <summary>
        ''' Replays the log in insertion order. An erase opens, erases and disposes the object when
        ''' it is still valid and not yet erased. A modify serializes the cached wrapper and then
        ''' re-resolves its layer id. Both log collections are emptied at the end.
        ''' </summary>
        Private Sub ApplyCache()
            For Each h In m_Log
                Dim op As Operation = m_LogOp(h)
                Select Case op
                    Case Operation.Erased
                        Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Document.Database.GetObjectId(False, h, 0)
                        If id.IsValid And Not id.IsErased Then
                            Dim o As Autodesk.AutoCAD.DatabaseServices.DBObject = Transaction.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
                            If o IsNot Nothing Then
                                o.Erase()
                                o.Dispose()
                            End If
                        End If

                    Case Operation.Modified
                        Dim w As Wrapper = m_Cache(h).Wrapper
                        Store(w, Database, Transaction)
                        UpdateLayer(w, Database, Transaction)
                End Select
            Next
            m_LogOp.Clear()
            m_Log.Clear()
        End Sub

        Private Sub ReleaseCache()
            m_Cache.Clear()
        End Sub

        ''' <summary>
        ''' Calling GetExtensionDictionary with create True empties any existing dictionary and
        ''' makes a new one. Each store therefore rewrites every entry, and no entry left over from
        ''' an earlier state survives. The class name is written first, and Retrieve relies on it.
        ''' </summary>
        Private Sub Store(ByVal w As Wrapper, ByVal db As Autodesk.AutoCAD.DatabaseServices.Database, ByVal tran As Autodesk.AutoCAD.DatabaseServices.Transaction)
            If (w Is Nothing) Then
                Throw New Exception("Burkolónak értékkel kell rendelkeznie!")
            End If
            If (db Is Nothing) Then
                Throw New Exception("Az adatbázisnak értékkel kell rendelkeznie!")
            End If
            If (tran Is Nothing) Then
                Throw New Exception("A tranzakciónak értékkel kell rendelkeznie!")
            End If
            Using eDict As DBDictionary = GetExtensionDictionary(db, tran, w.Handle, True)
                eDict.UpgradeOpen()
                eDict.TreatElementsAsHard = True
                StoreXRecord(tran, eDict, _CLASSNAME, w.GetType().FullName)
                InnerStore(eDict, tran, w, "")
                UpdateLayer(w, db, tran)
            End Using
        End Sub

        ''' <summary>
        ''' Returns Nothing when the entity has no extension dictionary, when the dictionary has no
        ''' class name, or when the class cannot be loaded or does not derive from Wrapper.
        ''' Otherwise it builds the wrapper through its Handle constructor and fills its properties.
        ''' </summary>
        Public Function Retrieve(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal db As Autodesk.AutoCAD.DatabaseServices.Database, ByVal tran As Autodesk.AutoCAD.DatabaseServices.Transaction) As Wrapper
            If (db Is Nothing) Then
                Throw New Exception("Az adatbázisnak értékkel kell rendelkeznie!")
            End If
            If (tran Is Nothing) Then
                Throw New Exception("A tranzakciónak értékkel kell rendelkeznie!")
            End If
            Dim eDict As DBDictionary = GetExtensionDictionary(db, tran, h, False)
            If (eDict Is Nothing) Then
                Return Nothing
            End If
            Using eDict
                Dim className As String = TryCast(RetrieveXRecord(tran, eDict, _CLASSNAME), String)
                If String.IsNullOrEmpty(className) Then
                    Return Nothing
                End If
                Dim w As Wrapper
                Try
                    ' Stored class names of these four fixture types are loaded as Equipment, so
                    ' drawings saved with those names rebuild as Equipment wrappers.
                    If className.Equals("WeltaVex.Objects.Sink") Or className.Equals("WeltaVex.Objects.Toilet") Or className.Equals("WeltaVex.Objects.Bath") Or className.Equals("WeltaVex.Objects.Shower") Then
                        className = "WeltaVex.Objects.Equipment"
                    End If
                    ' With throwOnError False, an unknown name leaves t as Nothing. The exception
                    ' that follows on the next line is caught below, and the method returns
                    ' Nothing.
                    Dim t As Type = Type.GetType(className, False)
                    If t.IsSubclassOf(GetType(Wrapper)) Then
                        w = TryCast(Activator.CreateInstance(t, New Object() {h}), Wrapper)
                    Else
                        Return Nothing
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
                InnerRetrieve(eDict, tran, w, "")
                Return w
            End Using
        End Function

        ''' <summary>
        ''' Looks up the layer record for the entity's current layer name, comparing names exactly
        ''' and skipping erased records, and sets that layer id. Store calls it after writing, and
        ''' ApplyCache calls it again after Store.
        ''' </summary>
        Private Sub UpdateLayer(ByVal w As Wrapper, ByVal db As Autodesk.AutoCAD.DatabaseServices.Database, ByVal t As Autodesk.AutoCAD.DatabaseServices.Transaction)
            Dim id As ObjectId = db.GetObjectId(False, w.Handle, 0)
            Using ent As Entity = TryCast(t.GetObject(id, OpenMode.ForRead, False), Entity)
                Dim layerName As String = ent.Layer
                Using layerTable As LayerTable = CType(t.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                    For Each layerId As ObjectId In layerTable
                        Dim layerTableRecord As LayerTableRecord = CType(t.GetObject(layerId, OpenMode.ForRead), LayerTableRecord)
                        If Not layerTableRecord.IsErased AndAlso layerTableRecord.Name.Equals(layerName) Then
                            ent.UpgradeOpen()
                            ent.SetLayerId(layerTableRecord.ObjectId, False)
                            Return
                        End If
                    Next
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns the handle's extension dictionary, opened for read in trans, or Nothing. That
        ''' happens for a zero handle, an unknown handle, a non-entity, an object found erased, or a
        ''' missing dictionary when create is False. With create True, any existing dictionary is
        ''' replaced by an empty one.
        ''' </summary>
        Private Function GetExtensionDictionary(ByVal db As Autodesk.AutoCAD.DatabaseServices.Database, ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal h As Handle, ByVal create As Boolean) As DBDictionary
            If h.Value = 0 Then
                Return Nothing
            End If
            Dim ent As Entity
            Dim id As ObjectId = New ObjectId
            Try
                id = db.GetObjectId(False, h, 0)
            Catch ex As Exception
                Return Nothing
            End Try
            If (Not id.IsValid Or id.IsNull) And Not create Then
                Return Nothing
            End If
            ent = Nothing
            Try
                ' The third argument opens erased objects too, so wrappers of objects that are
                ' already erased can still be loaded during deletion handling.
                ent = TryCast(trans.GetObject(id, OpenMode.ForRead, True), Entity)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If ex.ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus.WasErased Then
                    Return Nothing
                End If
                Throw
            End Try
            If (ent Is Nothing) Then
                Return Nothing
            End If
            Using ent
                ' ReleaseExtensionDictionary only detaches an empty dictionary, so every key is
                ' removed first. Keys are copied to a list because removing them while enumerating
                ' the dictionary would invalidate the enumerator.
                If create And Not ent.ExtensionDictionary.IsNull Then
                    ent.UpgradeOpen()
                    Using oldDict As DBDictionary = TryCast(trans.GetObject(ent.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                        If (oldDict IsNot Nothing) Then
                            oldDict.UpgradeOpen()
                            Dim keys As New List(Of String)
                            For Each entry As DictionaryEntry In oldDict
                                keys.Add(entry.Key.ToString())
                            Next
                            For Each key As String In keys
                                oldDict.Remove(key)
                            Next
                        End If
                    End Using
                    ent.ReleaseExtensionDictionary()
                End If
                If ent.ExtensionDictionary.IsNull Then
                    If Not create Then
                        Return Nothing
                    End If
                    ent.UpgradeOpen()
                    ent.CreateExtensionDictionary()
                ElseIf create Then
                    ent.UpgradeOpen()
                End If
                Try
                    Return TryCast(trans.GetObject(ent.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    If ex.ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus.WasErased Then
                        Return Nothing
                    End If
                    Throw
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Returns DXF group codes: 70 for 16-bit integers, 90 for 32-bit integers, 1 for text, 40
        ''' for reals and 290 for booleans. A Handle is also stored as text with code 1. Any other
        ''' type throws, so each stored property must be one of these types, Nothing, or a Vector3d
        ''' or Point3d split up by StoreXRecord.
        ''' </summary>
        Private Function GetTypeCodeOfType(ByVal o As Object) As Integer
            If (o Is Nothing) Then
                Return -9999
            End If
            If GetType(Short).IsInstanceOfType(o) Then
                Return 70
            End If
            If GetType(Integer).IsInstanceOfType(o) Then
                Return 90
            End If
            If GetType(String).IsInstanceOfType(o) Then
                Return 1
            End If
            If GetType(Double).IsInstanceOfType(o) Then
                Return 40
            End If
            If GetType(Boolean).IsInstanceOfType(o) Then
                Return 290
            End If
            If GetType(Handle).IsInstanceOfType(o) Then
                Return 1
            End If
            Throw New Exception("Type is not allowed!")
        End Function

        ''' <summary>
        ''' Converts a Handle to the decimal string of its Value, for example "42". On retrieval it
        ''' comes back as that String, not as a Handle.
        ''' </summary>
        Private Function GetValueOfType(ByVal o As Object) As Object
            If GetType(Handle).IsInstanceOfType(o) Then
                Dim h As Handle = CType(o, Handle)
                Return h.Value.ToString()
            End If
            Return o
        End Function

        ''' <summary>
        ''' For each property of o, writes the value of a stored WrapperProperty, recurses into
        ''' WrapperObject children, and writes WrapperObjectList and WrapperObjectExtList items
        ''' under the prefix prfx. Nested names concatenate prefixes, so a child property Length of
        ''' property Pipe is stored as "_PROP.Pipe_PROP.Length".
        ''' </summary>
        Private Sub InnerStore(ByVal eDict As DBDictionary, ByVal tran As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal o As Object, ByVal prfx As String)
            Dim props As PropertyInfo() = o.GetType().GetProperties()
            For i As Integer = 0 To props.Length - 1
                Dim propAttr As WrapperPropertyAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperPropertyAttribute)), WrapperPropertyAttribute)
                If (propAttr IsNot Nothing) AndAlso propAttr.Store Then
                    StoreXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name, props(i).GetValue(o, Nothing))
                End If
                Dim objAttr As WrapperObjectAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperObjectAttribute)), WrapperObjectAttribute)
                If (objAttr IsNot Nothing) Then
                    ' Example: the child's runtime class is stored under "_PROP.Pipe_CLASSNAME",
                    ' and its own properties under the prefix "_PROP.Pipe".
                    StoreXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CLASSNAME, props(i).GetValue(o, Nothing).GetType().FullName)
                    InnerStore(eDict, tran, props(i).GetValue(o, Nothing), prfx & _PROPPREFIX & props(i).Name)
                End If
                Dim listAttr As WrapperObjectListAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperObjectListAttribute)), WrapperObjectListAttribute)
                ' The count is read from the property named by listAttr.Count. Items are read
                ' through the integer-indexed property. Example: item 2 of Items gets its class
                ' under "_PROP.Items_CLASSNAME2" and its fields under "_PROP.Items_2".
                If (listAttr IsNot Nothing) Then
                    Dim countProp As PropertyInfo = o.GetType().GetProperty(listAttr.Count)
                    Dim count As Integer = CInt(countProp.GetValue(o, Nothing))
                    StoreXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CNT, count)
                    For j As Integer = 0 To count - 1
                        Dim index As Object() = New Object() {j}
                        StoreXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CLASSNAME & j.ToString(), props(i).GetValue(o, index).GetType().FullName)
                        InnerStore(eDict, tran, props(i).GetValue(o, index), prfx & _PROPPREFIX & props(i).Name & "_" & j.ToString())
                    Next
                End If
                Dim extAttr As WrapperObjectExtListAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperObjectExtListAttribute)), WrapperObjectExtListAttribute)
                ' Items in an extended list are stored under their own StoreIndex rather than
                ' their position, so an index stays stable when other items are removed. Items
                ' that do not implement IWrapperObjectExt are skipped.
                If (extAttr IsNot Nothing) Then
                    Dim maxCountProp As PropertyInfo = o.GetType().GetProperty(extAttr.MaxCount)
                    Dim maxCount As Integer = CInt(maxCountProp.GetValue(o, Nothing))
                    Dim oldMaxCount As Integer = maxCount
                    Dim extCountProp As PropertyInfo = o.GetType().GetProperty(extAttr.Count)
                    Dim extCount As Integer = CInt(extCountProp.GetValue(o, Nothing))
                    For k As Integer = 0 To extCount - 1
                        Dim index As Object() = New Object() {k}
                        Dim item As Object = props(i).GetValue(o, index)
                        Dim extType As Type = item.GetType().GetInterface("IWrapperObjectExt")
                        If (extType Is Nothing) Then
                            Continue For
                        End If
                        Dim storeIndexProp As PropertyInfo = extType.GetProperty("StoreIndex")
                        Dim storeIndex As Integer = CInt(storeIndexProp.GetValue(item, Nothing))
                        ' An item without an index (-1) takes the next free number. Example: with
                        ' MaxCount 3 and items indexed 0, -1 and 2, the middle item gets 3.
                        ' Records are then written at 0, 3 and 2, and _CNT is stored as 4.
                        If storeIndex = -1 Then
                            storeIndex = maxCount
                            storeIndexProp.SetValue(item, storeIndex, Nothing)
                            maxCount += 1
                        End If
                        StoreXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CLASSNAME & storeIndex.ToString(), item.GetType().FullName)
                        InnerStore(eDict, tran, item, prfx & _PROPPREFIX & props(i).Name & "_" & storeIndex.ToString())
                    Next
                    StoreXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CNT, maxCount)
                    ' The raised MaxCount is pushed back into o. If o is not IBackDoorUpdateable,
                    ' the Return leaves the whole method, and the remaining properties of o are
                    ' not stored.
                    If oldMaxCount <> maxCount Then
                        Dim updateable As IBackDoorUpdateable = TryCast(o, IBackDoorUpdateable)
                        If (updateable Is Nothing) Then
                            Return
                        End If
                        updateable.SetValue(extAttr.MaxCount, maxCount)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' A vector or point is stored as a marker entry plus three real entries. Example: a
        ''' Position of (1,2,3) becomes "__POINT" under the name itself, with 1.0, 2.0 and 3.0 under
        ''' name.x, name.y and name.z.
        ''' </summary>
        Private Sub StoreXRecord(ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal eDict As DBDictionary, ByVal entryName As String, ByVal value As Object)
            If (value IsNot Nothing) AndAlso GetType(Vector3d).IsInstanceOfType(value) Then
                Dim v As Vector3d = DirectCast(value, Vector3d)
                InnerStoreXRecord(trans, eDict, entryName, "__VECTOR")
                InnerStoreXRecord(trans, eDict, entryName & ".x", v.X)
                InnerStoreXRecord(trans, eDict, entryName & ".y", v.Y)
                InnerStoreXRecord(trans, eDict, entryName & ".z", v.Z)
            ElseIf (value IsNot Nothing) AndAlso GetType(Point3d).IsInstanceOfType(value) Then
                Dim p As Point3d = DirectCast(value, Point3d)
                InnerStoreXRecord(trans, eDict, entryName, "__POINT")
                InnerStoreXRecord(trans, eDict, entryName & ".x", p.X)
                InnerStoreXRecord(trans, eDict, entryName & ".y", p.Y)
                InnerStoreXRecord(trans, eDict, entryName & ".z", p.Z)
            Else
                InnerStoreXRecord(trans, eDict, entryName, value)
            End If
        End Sub

        ''' <summary>
        ''' Each entry is a new Xrecord holding exactly one TypedValue. SetAt replaces any entry
        ''' that already has the same name. The new record is registered with the transaction, which
        ''' then owns it.
        ''' </summary>
        Private Sub InnerStoreXRecord(ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal eDict As DBDictionary, ByVal entryName As String, ByVal value As Object)
            eDict.UpgradeOpen()
            Dim rb As ResultBuffer
            Dim xrec As New Xrecord
            If (value IsNot Nothing) Then
                rb = New ResultBuffer(New TypedValue() {New TypedValue(GetTypeCodeOfType(value), GetValueOfType(value))})
            Else
                rb = New ResultBuffer(New TypedValue() {New TypedValue(-9999, Nothing)})
            End If
            xrec.Data = rb
            eDict.SetAt(entryName, xrec)
            trans.AddNewlyCreatedDBObject(xrec, True)
        End Sub

        ''' <summary>
        ''' Fills o from the entries under prefix prfx, mirroring InnerStore. Child and list items
        ''' are built through constructors that take (parent, index) and are filled recursively
        ''' before they are attached.
        ''' </summary>
        Private Sub InnerRetrieve(ByVal eDict As DBDictionary, ByVal tran As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal o As Object, ByVal prfx As String)
            If (o Is Nothing) Then
                Return
            End If
            Dim updateable As IBackDoorUpdateable = TryCast(o, IBackDoorUpdateable)
            ' Values are assigned only through IBackDoorUpdateable.SetValue, so an object without
            ' that interface is left exactly as constructed.
            If (updateable Is Nothing) Then
                Return
            End If
            Dim props As PropertyInfo() = o.GetType().GetProperties()
            For i As Integer = 0 To props.Length - 1
                Dim propAttr As WrapperPropertyAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperPropertyAttribute)), WrapperPropertyAttribute)
                If (propAttr IsNot Nothing) AndAlso propAttr.Store Then
                    Dim value As Object = RetrieveXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name)
                    Try
                        ' A value that SetValue rejects, for example a missing entry read as
                        ' Nothing or a handle that comes back as a String, is skipped, and the
                        ' property keeps its constructed value.
                        updateable.SetValue(props(i).Name, value)
                    Catch ex As Exception
                    End Try
                End If
                Dim objAttr As WrapperObjectAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperObjectAttribute)), WrapperObjectAttribute)
                If (objAttr IsNot Nothing) Then
                    Dim className As String = TryCast(RetrieveXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CLASSNAME), String)
                    If Not String.IsNullOrEmpty(className) Then
                        Dim objType As Type = Type.GetType(className, False)
                        Dim child As Object
                        Try
                            Dim ctors As ConstructorInfo() = objType.GetConstructors()
                            Dim pars As ParameterInfo() = ctors(0).GetParameters()
                            ' Any failure to build the child leaves the loop over properties
                            ' entirely, so later properties of o are not restored.
                            child = Activator.CreateInstance(objType, New Object() {o, 0})
                        Catch ex As Exception
                            Exit For
                        End Try
                        InnerRetrieve(eDict, tran, child, prfx & _PROPPREFIX & props(i).Name)
                        updateable.SetValue(props(i).Name, child)
                    End If
                End If
                Dim listAttr As WrapperObjectListAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperObjectListAttribute)), WrapperObjectListAttribute)
                If (listAttr IsNot Nothing) Then
                    ' A missing count entry reads as Nothing, and CInt turns that into 0, so the
                    ' list is cleared and stays empty.
                    Dim count As Integer = CInt(RetrieveXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CNT))
                    Dim listType As Type = o.GetType().GetInterface("IListBackDoorUpdateable")
                    If (listType IsNot Nothing) Then
                        Dim clearMethod As MethodInfo = listType.GetMethod("Clear", New Type() {GetType(String)})
                        Dim addMethod As MethodInfo = listType.GetMethod("AddItem", New Type() {GetType(String), GetType(Object)})
                        ' List operations are found by interface name. If o does not implement
                        ' IListBackDoorUpdateable, the stored items are ignored and the current
                        ' list is kept.
                        clearMethod.Invoke(o, New Object() {props(i).Name})
                        For j As Integer = 0 To count - 1
                            Dim itemClass As String = TryCast(RetrieveXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CLASSNAME & j.ToString()), String)
                            If Not String.IsNullOrEmpty(itemClass) Then
                                Dim itemType As Type = Type.GetType(itemClass, False)
                                Dim item As Object
                                Try
                                    item = Activator.CreateInstance(itemType, New Object() {o, j})
                                Catch ex As Exception
                                    Exit For
                                End Try
                                InnerRetrieve(eDict, tran, item, prfx & _PROPPREFIX & props(i).Name & "_" & j.ToString())
                                addMethod.Invoke(o, New Object() {props(i).Name, item})
                            End If
                        Next
                    End If
                End If
                Dim extAttr As WrapperObjectExtListAttribute = CType(Attribute.GetCustomAttribute(props(i), GetType(WrapperObjectExtListAttribute)), WrapperObjectExtListAttribute)
                If (extAttr IsNot Nothing) Then
                    ' The stored count is MaxCount, not the number of items, so every index from 0
                    ' up to it is probed. Indexes that have no class entry, such as gaps left by
                    ' removed items, are skipped.
                    Dim extCount As Integer = CInt(RetrieveXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CNT))
                    Dim extListType As Type = o.GetType().GetInterface("IListBackDoorUpdateable")
                    If (extListType IsNot Nothing) Then
                        Dim clearMethod As MethodInfo = extListType.GetMethod("Clear", New Type() {GetType(String)})
                        Dim addMethod As MethodInfo = extListType.GetMethod("AddItem", New Type() {GetType(String), GetType(Object)})
                        clearMethod.Invoke(o, New Object() {props(i).Name})
                        For k As Integer = 0 To extCount - 1
                            Dim itemClass As String = TryCast(RetrieveXRecord(tran, eDict, prfx & _PROPPREFIX & props(i).Name & _CLASSNAME & k.ToString()), String)
                            If Not String.IsNullOrEmpty(itemClass) Then
                                Dim itemType As Type = Type.GetType(itemClass, False)
                                Dim item As Object
                                Try
                                    item = Activator.CreateInstance(itemType, New Object() {o, k})
                                Catch ex As Exception
                                    Exit For
                                End Try
                                InnerRetrieve(eDict, tran, item, prfx & _PROPPREFIX & props(i).Name & "_" & k.ToString())
                                addMethod.Invoke(o, New Object() {props(i).Name, item})
                            End If
                        Next
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds a Vector3d or Point3d when the entry holds one of the marker strings written by
        ''' StoreXRecord. Any other value, including Nothing for a missing entry, is returned
        ''' unchanged.
        ''' </summary>
        Private Function RetrieveXRecord(ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal eDict As DBDictionary, ByVal entryName As String) As Object
            Dim value As Object = InnerRetrieveXRecord(trans, eDict, entryName)
            If (value IsNot Nothing) Then
                If value.Equals("__VECTOR") Then
                    Return New Vector3d(New Double() { _
                        CDbl(InnerRetrieveXRecord(trans, eDict, entryName & ".x")), _
                        CDbl(InnerRetrieveXRecord(trans, eDict, entryName & ".y")), _
                        CDbl(InnerRetrieveXRecord(trans, eDict, entryName & ".z"))})
                End If
                If value.Equals("__POINT") Then
                    Return New Point3d(New Double() { _
                        CDbl(InnerRetrieveXRecord(trans, eDict, entryName & ".x")), _
                        CDbl(InnerRetrieveXRecord(trans, eDict, entryName & ".y")), _
                        CDbl(InnerRetrieveXRecord(trans, eDict, entryName & ".z"))})
                End If
                Return value
            End If
            Return value
        End Function

        ''' <summary>
        ''' Returns the first TypedValue of the named Xrecord. It returns Nothing when the entry is
        ''' missing, its id is null, or the object is not an Xrecord.
        ''' </summary>
        Private Function InnerRetrieveXRecord(ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal eDict As DBDictionary, ByVal entryName As String) As Object
            Try
                If Not eDict.Contains(entryName) Then
                    Return Nothing
                End If
                Dim recordId As ObjectId = eDict.GetAt(entryName)
                If recordId.IsNull Then
                    Return Nothing
                End If
                Using xrec As Xrecord = TryCast(trans.GetObject(recordId, OpenMode.ForRead), Xrecord)
                    If (xrec Is Nothing) Then
                        Return Nothing
                    End If
                    For Each tv As TypedValue In xrec.Data
                        Return tv.Value
                    Next
                    Return Nothing
                End Using
            Catch ex As KeyNotFoundException
                Return Nothing
            End Try
        End Function

    End Class

End Class

End Namespace
