' Stand-in for the host's drawing database and its transactions: Database (objects by handle, the
' block/layer/linetype tables, current layer, erase notification, reading and saving drawing files,
' copying objects, loading linetypes from a .lin file), TransactionManager and Transaction (open
' objects for read or write; Commit keeps the changes, Abort or Dispose without Commit undoes them).
Namespace DatabaseServices

    Public Class ObjectErasedEventArgs
        Inherits EventArgs

        Private ReadOnly m_Object As DBObject, m_Erased As Boolean

        Friend Sub New(o As DBObject, erased As Boolean)
            m_Object = o
            m_Erased = erased
        End Sub

        Public ReadOnly Property DBObject As DBObject
            Get
                Return m_Object
            End Get
        End Property

        Public ReadOnly Property Erased As Boolean
            Get
                Return m_Erased
            End Get
        End Property
    End Class

    Public Delegate Sub ObjectErasedEventHandler(sender As Object, e As ObjectErasedEventArgs)

    Public Class Database
        Inherits Runtime.RXObject

        Friend ReadOnly Objects As New Dictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1
        Friend ReadOnly Transactions As New List(Of Transaction)
        Friend m_BlockTable, m_LayerTable, m_LinetypeTable, m_Clayer As ObjectId
        Friend m_Author As String = "", m_LastSavedBy As String = ""
        Private m_Filename As String = "", m_OriginalFileName As String = ""
        Private ReadOnly m_TransactionManager As TransactionManager

        Public Event ObjectErased As ObjectErasedEventHandler

        ''' <summary>The database new entities take their defaults from when they belong to none (the host sets it to the active document's).</summary>
        Friend Shared WorkingDatabase As Database

        ''' <summary>
        ''' With buildDefaultDrawing the database holds the tables, model and paper space, layer "0"
        ''' and the three basic linetypes; without it, it is empty until ReadDwgFile.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            m_TransactionManager = New TransactionManager(Me)
            If Not buildDefaultDrawing Then Return
            If Not noDocument Then WorkingDatabase = Me
            Dim blocks As New BlockTable(), layers As New LayerTable(), linetypes As New LinetypeTable()
            AddObject(blocks, ObjectId.Null)
            AddObject(layers, ObjectId.Null)
            AddObject(linetypes, ObjectId.Null)
            m_BlockTable = blocks.ObjectId
            m_LayerTable = layers.ObjectId
            m_LinetypeTable = linetypes.ObjectId
            blocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
            blocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})
            For Each name In {"ByBlock", "ByLayer", "Continuous"}
                linetypes.Add(New LinetypeTableRecord With {.Name = name})
            Next
            Dim zero As New LayerTableRecord With {.Name = "0"}
            zero.LinetypeObjectId = linetypes("Continuous")
            layers.Add(zero)
            m_Clayer = zero.ObjectId
            For Each o In Objects.Values
                o.m_Write = False
            Next
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return m_TransactionManager
            End Get
        End Property

        Friend ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Transactions.Count = 0, Nothing, Transactions(Transactions.Count - 1))
            End Get
        End Property

        ''' <summary>Gives the object the next handle and makes it part of this database.</summary>
        Friend Sub AddObject(o As DBObject, ownerId As ObjectId)
            o.m_Db = Me
            o.m_Handle = NextHandle
            NextHandle += 1
            o.m_Owner = ownerId
            o.m_Erased = False
            o.m_Write = True
            Objects.Add(o.m_Handle, o)
            If TopTransaction IsNot Nothing Then TopTransaction.AddNew(o)
        End Sub

        Friend Sub RemoveObject(o As DBObject)
            Objects.Remove(o.m_Handle)
            o.m_Db = Nothing
        End Sub

        Friend Sub Clear()
            For Each o In Objects.Values.ToList()
                RemoveObject(o)
            Next
            m_BlockTable = ObjectId.Null
            m_LayerTable = ObjectId.Null
            m_LinetypeTable = ObjectId.Null
            m_Clayer = ObjectId.Null
        End Sub

        Friend Function IdOf(handle As Long) As ObjectId
            Dim o As DBObject = Nothing
            If Objects.TryGetValue(handle, o) Then Return o.ObjectId
            Return ObjectId.Null
        End Function

        ''' <summary>The id of the object with that handle, or the null id when there is none.</summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            ' createIfNotFound and identifier are ignored, so an unknown handle always gives the
            ' null id here; AutoCAD can create an id for an unknown handle when createIfNotFound
            ' is true.
            Return IdOf(objHandle.Value)
        End Function

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return m_BlockTable
            End Get
        End Property

        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return m_LayerTable
            End Get
        End Property

        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return m_LinetypeTable
            End Get
        End Property

        ''' <summary>The drawing's Continuous linetype.</summary>
        Public ReadOnly Property ContinuousLinetype As ObjectId
            Get
                Return DirectCast(m_LinetypeTable.Obj, LinetypeTable)("Continuous")
            End Get
        End Property

        ''' <summary>Model space (the stand-in has no layouts to switch to).</summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return DirectCast(m_BlockTable.Obj, BlockTable)(BlockTableRecord.ModelSpace)
            End Get
        End Property

        Public Property Clayer As ObjectId
            Get
                Return m_Clayer
            End Get
            Set(value As ObjectId)
                m_Clayer = value
            End Set
        End Property

        ''' <summary>The file last read or saved; empty for a new drawing.</summary>
        Public ReadOnly Property Filename As String
            Get
                Return m_Filename
            End Get
        End Property

        Public ReadOnly Property OriginalFileName As String
            Get
                Return m_OriginalFileName
            End Get
        End Property

        Public ReadOnly Property SummaryInfo As DatabaseSummaryInfo
            Get
                Return New DatabaseSummaryInfo(m_Author, m_LastSavedBy)
            End Get
        End Property

        Friend Sub OnErased(o As DBObject)
            RaiseEvent ObjectErased(Me, New ObjectErasedEventArgs(o, True))
        End Sub

        ''' <summary>Writes the drawing file (see DrawingFile.vb); the user becomes its last saver.</summary>
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            ' The version argument is ignored here, while AutoCAD writes the file in the requested
            ' DWG version.
            If m_Author = "" Then m_Author = Environment.UserName
            m_LastSavedBy = Environment.UserName
            DrawingFile.Save(Me, fileName)
            m_Filename = fileName
            m_OriginalFileName = fileName
        End Sub

        Public Sub ReadDwgFile(fileName As String, fileSharing As IO.FileShare, allowCPConversion As Boolean, password As String)
            ' fileSharing, allowCPConversion and password are ignored here, while AutoCAD uses
            ' them when it opens the file.
            If Not IO.File.Exists(fileName) Then Throw New Runtime.Exception(Runtime.ErrorStatus.FileNotFound, fileName)
            DrawingFile.Load(Me, fileName)
            m_Filename = fileName
            m_OriginalFileName = fileName
        End Sub

        ''' <summary>Copies the objects into owner (a table or a block of another database, or of this one).</summary>
        Public Sub WblockCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, cloning As DuplicateRecordCloning, deferTranslation As Boolean)
            ' deferTranslation is ignored here, so references are always mapped during the copy;
            ' AutoCAD can leave that translation for later when it is true.
            Call New Cloner(Me, id.Database, mapping).CloneAll(identifiers, id, cloning)
        End Sub

        ''' <summary>Copies the objects, with what they own, into owner of this database.</summary>
        Public Sub DeepCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, deferTranslation As Boolean)
            ' deferTranslation is ignored here, as in WblockCloneObjects.
            Call New Cloner(Me, Me, mapping).CloneAll(identifiers, id, DuplicateRecordCloning.Ignore)
        End Sub

        ''' <summary>
        ''' Adds the linetype (or every one, for "*") defined in the .lin file: lines "*NAME,description".
        ''' A relative file name is looked for beside the host program.
        ''' </summary>
        Public Sub LoadLineTypeFile(lineTypeName As String, fileName As String)
            If Not IO.Path.IsPathRooted(fileName) Then fileName = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
            If Not IO.File.Exists(fileName) Then Throw New Runtime.Exception(Runtime.ErrorStatus.FileNotFound, fileName)
            Dim table = DirectCast(m_LinetypeTable.Obj, LinetypeTable)
            Dim found = False
            For Each line In IO.File.ReadAllLines(fileName)
                If Not line.StartsWith("*") Then Continue For
                Dim cut = line.IndexOf(","c)
                Dim name = If(cut < 0, line.Substring(1), line.Substring(1, cut - 1)).Trim()
                If lineTypeName <> "*" AndAlso Not String.Equals(name, lineTypeName, StringComparison.OrdinalIgnoreCase) Then Continue For
                found = True
                ' A linetype that is already in the table is skipped without an error here, while
                ' AutoCAD throws eDuplicateRecordName for it.
                If table.Has(name) Then Continue For
                table.Add(New LinetypeTableRecord With {.Name = name, .AsciiDescription = If(cut < 0, "", line.Substring(cut + 1).Trim())})
            Next
            If Not found Then Throw New Runtime.Exception(Runtime.ErrorStatus.KeyNotFound, lineTypeName)
        End Sub
    End Class

    Public Class TransactionManager
        Inherits Runtime.RXObject

        Private ReadOnly m_Db As Database

        Protected Friend Sub New(database As Database)
            m_Db = database
        End Sub

        Public Overridable Function StartTransaction() As Transaction
            Dim t As New Transaction(m_Db)
            m_Db.Transactions.Add(t)
            Return t
        End Function

        ''' <summary>Opens the object in the newest transaction.</summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If m_Db.TopTransaction Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "No transaction")
            Return m_Db.TopTransaction.GetObject(id, mode, openErased)
        End Function
    End Class

    ''' <summary>
    ''' Keeps the state of each object it opens (or that is added while it runs) so that Abort can put
    ''' it back; an inner transaction that commits hands that over to the one around it.
    ''' </summary>
    Public Class Transaction
        Inherits Runtime.DisposableWrapper

        Private ReadOnly m_Db As Database
        Private ReadOnly m_Objects As New List(Of DBObject)
        Private ReadOnly m_Saved As New Dictionary(Of DBObject, DwgRecord)
        Private ReadOnly m_New As New HashSet(Of DBObject)
        Private m_Ended As Boolean

        Friend Sub New(db As Database)
            m_Db = db
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If id.IsNull Then Throw New Runtime.Exception(Runtime.ErrorStatus.NullObjectId)
            Dim o = id.Obj
            If o.m_Db Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Object not in a database")
            If o.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(Runtime.ErrorStatus.WasErased)
            Remember(o)
            If mode = OpenMode.ForWrite Then o.m_Write = True
            Return o
        End Function

        Friend Sub Remember(o As DBObject)
            If m_Saved.ContainsKey(o) OrElse m_New.Contains(o) Then Return
            m_Saved.Add(o, o.SaveState())
            m_Objects.Add(o)
        End Sub

        Friend Sub AddNew(o As DBObject)
            If m_New.Add(o) AndAlso Not m_Saved.ContainsKey(o) Then m_Objects.Add(o)
        End Sub

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If Not add Then
                If obj.m_Db IsNot Nothing Then obj.m_Db.RemoveObject(obj)
            ElseIf obj.m_Db Is m_Db Then
                AddNew(obj)
            End If
        End Sub

        Public Function GetAllObjects() As DBObjectCollection
            Dim result As New DBObjectCollection()
            For Each o In m_Objects
                result.Add(o)
            Next
            Return result
        End Function

        Public Overridable Sub Commit()
            Finish(True)
        End Sub

        Public Overridable Sub Abort()
            Finish(False)
        End Sub

        Private Sub Finish(keep As Boolean)
            If m_Ended Then Return
            m_Ended = True
            Dim index = m_Db.Transactions.IndexOf(Me)
            Dim outer = If(index > 0, m_Db.Transactions(index - 1), Nothing)
            m_Db.Transactions.Remove(Me)
            If keep AndAlso outer IsNot Nothing Then
                outer.TakeOver(Me)
                Return
            End If
            If Not keep Then
                For Each pair In m_Saved
                    pair.Key.RestoreState(pair.Value)
                Next
                For Each o In m_New
                    If o.m_Db Is m_Db Then m_Db.RemoveObject(o)
                Next
            End If
            If outer Is Nothing Then
                For Each o In m_Objects
                    o.m_Write = False
                Next
            End If
        End Sub

        Private Sub TakeOver(inner As Transaction)
            For Each pair In inner.m_Saved
                If Not m_Saved.ContainsKey(pair.Key) AndAlso Not m_New.Contains(pair.Key) Then
                    m_Saved.Add(pair.Key, pair.Value)
                    m_Objects.Add(pair.Key)
                End If
            Next
            For Each o In inner.m_New
                AddNew(o)
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If Not m_Ended Then Abort()
        End Sub
    End Class

End Namespace
