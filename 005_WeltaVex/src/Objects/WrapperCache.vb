' Keeps one reference-counted cache object per AutoCAD document, and most members reach that cache
' through TestCache, so the caller must open a scope with StartCache first and close it with
' EndCache. Nested StartCache calls only raise a counter. The outermost EndCache flushes and
' commits through the cache's End and then drops it. CommitCache commits but keeps the cache open,
' and AbortCache discards it at any nesting depth. DatabaseModification and DatabaseDeletion each
' open their own scope, look up the Wrapper for the changed object and pass the event to it. The
' three flags stop deletion handling while the cache is committing, aborting or appending
' entities. The remaining members add records to the block, layer and symbol tables through the
' cache's shared transaction.
Option Compare Text

Imports WeltaVex.Objects
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects

Partial Public NotInheritable Class WrapperCache

    Public Const LINETYPESCALE As Double = 1.0
    Public Const COLD_WATER_SYSTEM As Integer = 0
    Public Const HOT_WATER_SYSTEM As Integer = 1
    Public Const HEATING_SUPPLY_SYSTEM As Integer = 2
    Public Const HEATING_RETURN_SYSTEM As Integer = 3
    Public Const CIRCULATION_SYSTEM As Integer = 4
    Public Const SOIL_SYSTEM As Integer = 5
    ''' <summary>
    ''' Codes are not declared in numeric order: SEWAGE_SYSTEM is 10 while the floor-heating pair
    ''' below it are 6 and 7, and 8 and 11 to 13 come further down. Check the whole list before
    ''' adding a code so that every value stays distinct.
    ''' </summary>
    Public Const SEWAGE_SYSTEM As Integer = 10
    Public Const FLOOR_HEATING_SUPPLY_SYSTEM As Integer = 6
    Public Const FLOOR_HEATING_RETURN_SYSTEM As Integer = 7

    Public Const FLOOR_SYSTEM As Integer = 101
    Public Const ROOM_SYSTEM As Integer = 102

    Public Const ROOF_SYSTEM As Integer = 201

    Public Const RAINDRAINAGE_SYSTEM As Integer = 8
    Public Const HEATINGCOOLING As Integer = 11
    Public Const COOLSUPPLY As Integer = 12
    Public Const COOLRETURN As Integer = 13

    ''' <summary>
    ''' DatabaseDeletion reads these three flags. While any of them is True, erase notifications are
    ''' ignored, because the cache itself is committing, aborting or appending and raises those
    ''' notifications.
    ''' </summary>
    Private m_Committing As Boolean = False
    Private m_Aborting As Boolean = False
    Private m_SuppressOnDelete As Boolean = False
    ''' <summary>
    ''' m_Caches and m_CacheCounters always gain and lose a document key together. The counter is
    ''' the current nesting depth of StartCache calls for that document.
    ''' </summary>
    Private m_Caches As New Dictionary(Of Autodesk.AutoCAD.ApplicationServices.Document, WrapperCacheObject)
    Private m_CacheCounters As New Dictionary(Of Autodesk.AutoCAD.ApplicationServices.Document, Integer)
    ''' <summary>
    ''' For each document, holds the next suffix index to try for each lowercased block name, as
    ''' used by CreateBlockTableRecord. EndCache and AbortCache leave it untouched, so the indexes
    ''' carry over from one cache scope to the next.
    ''' </summary>
    Private m_Keys As New Dictionary(Of Autodesk.AutoCAD.ApplicationServices.Document, Dictionary(Of String, Integer))
    Private Shared m_Instance As WrapperCache = Nothing

    ''' <summary>
    ''' Escapes characters with fixed tokens; underscores pass through unchanged. Example: "a/b-c.d
    ''' e" becomes "a_SL_b_LI_c_PO_d_SP_e". No replacement puts a character back that a later
    ''' replacement would match, so the order of the replacements does not change the result.
    ''' </summary>
    Public Shared Function ConvertToSystemString(ByVal s As String) As String
        s = s.Replace("/", "_SL_")
        s = s.Replace("\", "_BS_")
        s = s.Replace("""", "_QU_")
        s = s.Replace("-", "_LI_")
        s = s.Replace(".", "_PO_")
        s = s.Replace(",", "_CO_")
        s = s.Replace(" ", "_SP_")
        Return (s)
    End Function

    ''' <summary>
    ''' Opens a scope around the lookup and the OnModify call. If no scope was already open, the
    ''' Finally's EndCache is the outermost one, so whatever OnModify logged is written and
    ''' committed here, even when OnModify throws.
    ''' </summary>
    Public Sub DatabaseModification(ByVal id As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        StartCache(doc)
        Try
            Dim w As Wrapper = Retrieve(doc, id)
            If (w IsNot Nothing) Then
                w.OnModify(doc)
            End If
        Finally
            EndCache(doc)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike DatabaseModification, this method opens a scope only when no commit, abort or
    ''' suppressed append is in progress, and it swallows every exception. EndCache runs only if
    ''' this call opened the scope, so a skipped call leaves the counters unchanged.
    ''' </summary>
    Public Sub DatabaseDeletion(ByVal id As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim StartedChainFromHere As Boolean = False
        Try
            If (Not m_Aborting) AndAlso (Not m_Committing) AndAlso (Not m_SuppressOnDelete) Then
                StartCache(doc)
                StartedChainFromHere = True
                ' erasedAlso is True because the object is already erased when this notification
                ' arrives. Without it, the cached entry's Erased flag would hide the wrapper and
                ' OnErase would never run.
                Dim w As Wrapper = Retrieve(doc, id, True)
                If (w IsNot Nothing) Then
                    w.OnErase(doc)
                End If
            End If
        Catch ex As Exception

        Finally
            If StartedChainFromHere Then
                EndCache(doc)
            End If
        End Try
    End Sub

    Public Function isCached(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        Return m_Caches.ContainsKey(doc)
    End Function

    ''' <summary>
    ''' Example: on a fresh document, StartCache creates the cache and a transaction with the
    ''' counter at 1, and a second StartCache raises it to 2. The first EndCache then lowers it to
    ''' 1, and the second EndCache commits and removes the cache.
    ''' </summary>
    Public Sub StartCache(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        If m_Caches.ContainsKey(doc) Then
            m_CacheCounters(doc) = m_CacheCounters(doc) + 1
        Else
            Dim cache As New WrapperCacheObject(doc)
            m_Caches.Add(doc, cache)
            m_CacheCounters.Add(doc, 1)
        End If
    End Sub

    Public Sub EndCache(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        ' The flag is raised before the counter check, so deletions raised inside cache.End's
        ' apply-and-commit reach DatabaseDeletion while it is set and are ignored.
        m_Committing = True
        If m_Caches.ContainsKey(doc) Then
            If m_CacheCounters(doc) = 1 Then
                Dim cache As WrapperCacheObject = m_Caches(doc)
                cache.End()
                ' The cache is removed only after End has returned. If End throws, the document
                ' stays in both dictionaries with the counter still at 1, and the flag stays True.
                m_Caches.Remove(doc)
                m_CacheCounters.Remove(doc)
            Else
                m_CacheCounters(doc) = m_CacheCounters(doc) - 1
            End If
        End If
        m_Committing = False
    End Sub

    ''' <summary>
    ''' Commits only when the counter is 1, and keeps the cache and its fresh transaction open, so
    ''' the caller still needs a matching EndCache. At a deeper nesting level it only lowers the
    ''' counter and commits nothing.
    ''' </summary>
    Public Sub CommitCache(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        m_Committing = True
        If m_Caches.ContainsKey(doc) Then
            If m_CacheCounters(doc) = 1 Then
                Dim cache As WrapperCacheObject = m_Caches(doc)
                cache.CommitAndContinue()
            Else
                m_CacheCounters(doc) = m_CacheCounters(doc) - 1
            End If
        End If
        m_Committing = False
    End Sub

    ''' <summary>
    ''' Discards the cache whatever its nesting depth, so any enclosing EndCache calls then find no
    ''' entry and do nothing. Logged changes are dropped and the transaction is aborted.
    ''' </summary>
    Public Sub AbortCache(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        m_Aborting = True
        If m_Caches.ContainsKey(doc) Then
            Dim cache As WrapperCacheObject = m_Caches(doc)
            ' The cache is taken out of the dictionaries before Abort runs, so callbacks raised
            ' during the abort see no open scope for this document.
            m_Caches.Remove(doc)
            m_CacheCounters.Remove(doc)
            cache.Abort()
        End If
        m_Aborting = False
    End Sub

    ''' <summary>
    ''' Loads the wrapper lazily from the entity's extension dictionary the first time the handle is
    ''' asked for. Returns Nothing when no wrapper is stored, or when the object is marked erased
    ''' and erasedAlso is False.
    ''' </summary>
    Public Function Retrieve(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal h As Handle, Optional ByVal erasedAlso As Boolean = False) As Wrapper
        Dim cache As WrapperCacheObject = TestCache(doc)
        Return cache.Retrieve(h, erasedAlso)
    End Function

    ''' <summary>
    ''' Opens the object for read in the cache's transaction only to read its handle, then does the
    ''' same lookup as the handle overload.
    ''' </summary>
    Public Function Retrieve(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal id As ObjectId, Optional ByVal erasedAlso As Boolean = False) As Wrapper
        Dim cache As WrapperCacheObject = TestCache(doc)
        Using obj As DBObject = cache.Transaction.GetObject(id, OpenMode.ForRead)
            Return cache.Retrieve(obj.Handle, erasedAlso)
        End Using
    End Function

    ''' <summary>
    ''' The erase is only logged when a wrapper exists for the handle and is applied at the next
    ''' commit or end. When no wrapper exists, the entity is erased at once in the open transaction.
    ''' </summary>
    Public Sub Erased(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal h As Handle)
        Dim cache As WrapperCacheObject = TestCache(doc)
        cache.Erased(h)
    End Sub

    ''' <summary>
    ''' Records w as the current state for its handle. Nothing is written to the drawing until the
    ''' cache commits or ends.
    ''' </summary>
    Public Sub Modified(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal w As Wrapper)
        Dim cache As WrapperCacheObject = TestCache(doc)
        cache.Modified(w.Handle, w)
    End Sub

    Public Function GetTransaction(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Transaction
        Dim cache As WrapperCacheObject = TestCache(doc)
        Return cache.Transaction
    End Function

    ''' <summary>
    ''' Passing False to GetObjectId means that no ObjectId is created for a handle the database
    ''' does not know.
    ''' </summary>
    Public Function GetDBObject(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal h As Handle) As DBObject
        Dim objId As ObjectId = doc.Database.GetObjectId(False, h, 0)
        Return GetDBObject(doc, objId)
    End Function

    Public Function GetDBObject(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal id As ObjectId) As DBObject
        Dim cache As WrapperCacheObject = TestCache(doc)
        Return cache.Transaction.GetObject(id, OpenMode.ForRead)
    End Function

    ''' <summary>
    ''' The table is opened for write, and the record is added to it before it is registered with
    ''' the cache transaction, which then owns the new record.
    ''' </summary>
    Public Sub AddToSymbolTable(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal tblId As ObjectId, ByVal r As SymbolTableRecord)
        Dim cache As WrapperCacheObject = TestCache(doc)
        Using tbl As SymbolTable = CType(Instance.GetDBObject(doc, tblId), SymbolTable)
            tbl.UpgradeOpen()
            tbl.Add(r)
        End Using
        cache.Transaction.AddNewlyCreatedDBObject(r, True)
    End Sub

    ''' <summary>
    ''' Appends ent to model space through AddToBlockTableRecord, so erase notifications raised
    ''' during the append are ignored.
    ''' </summary>
    Public Function AddToBlockTable(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ent As Entity) As ObjectId
        Dim cache As WrapperCacheObject = TestCache(doc)
        Using bt As BlockTable = CType(cache.Transaction.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Using btr As BlockTableRecord = CType(cache.Transaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Return AddToBlockTableRecord(doc, btr, ent)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Adds btr under whatever name it already has, without ConvertToSystemString or an index
    ''' suffix.
    ''' </summary>
    Public Sub AddToBlockTable(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal btr As BlockTableRecord)
        Dim cache As WrapperCacheObject = TestCache(doc)
        Using bt As BlockTable = CType(cache.Transaction.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            bt.UpgradeOpen()
            bt.Add(btr)
            cache.Transaction.AddNewlyCreatedDBObject(btr, True)
        End Using
    End Sub

    ''' <summary>
    ''' Builds a unique, escaped block name of the form name_index from the lowercased name, adds
    ''' the record to the block table and returns it, still owned by the cache transaction.
    ''' </summary>
    Public Function CreateBlockTableRecord(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String) As BlockTableRecord
        Dim cache As WrapperCacheObject = TestCache(doc)
        Dim btr As New BlockTableRecord
        If Not m_Keys.ContainsKey(doc) Then
            m_Keys.Add(doc, New Dictionary(Of String, Integer))
        End If
        If Not m_Keys(doc).ContainsKey(name.ToLower()) Then
            m_Keys(doc).Add(name.ToLower(), 0)
        End If
        Dim index As Integer = m_Keys(doc)(name.ToLower())
        Using bt As BlockTable = CType(cache.Transaction.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Starts from the last index stored for this name and counts up past every name
            ' already taken. Example: for "Hot Tap" with "hot_SP_tap_0" present, index 0 is taken,
            ' so the new record becomes "hot_SP_tap_1" and 1 is stored as the next starting point.
            While bt.Has(ConvertToSystemString(name.ToLower() & "_" & index.ToString()))
                index += 1
            End While
            m_Keys(doc)(name.ToLower()) = index
            btr.Name = ConvertToSystemString(name.ToLower() & "_" & index.ToString())
            bt.UpgradeOpen()
            bt.Add(btr)
            cache.Transaction.AddNewlyCreatedDBObject(btr, True)
            Return btr
        End Using
    End Function

    ''' <summary>
    ''' m_SuppressOnDelete makes DatabaseDeletion ignore notifications fired while the entity is
    ''' appended and registered with the transaction.
    ''' </summary>
    Public Function AddToBlockTableRecord(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal btr As BlockTableRecord, ByVal ent As Entity) As ObjectId
        Dim cache As WrapperCacheObject = TestCache(doc)
        m_SuppressOnDelete = True
        Dim entId As ObjectId = btr.AppendEntity(ent)
        cache.Transaction.AddNewlyCreatedDBObject(ent, True)
        m_SuppressOnDelete = False
        Return entId
    End Function

    ''' <summary>
    ''' Inserts a reference to the block definition Id at point p in model space. The returned
    ''' reference belongs to the cache transaction.
    ''' </summary>
    Public Function CreateBlock(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal Id As ObjectId, ByVal p As Autodesk.AutoCAD.Geometry.Point3d) As BlockReference
        Dim cache As WrapperCacheObject = TestCache(doc)
        Dim tr As Transaction = cache.Transaction
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
        Dim blockRef As New BlockReference(p, Id)
        Using bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Using modelSpace As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                modelSpace.AppendEntity(blockRef)
                tr.AddNewlyCreatedDBObject(blockRef, True)
                Return blockRef
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Only escapes the name: no lowercasing and no index suffix. To find a record made by
    ''' CreateBlockTableRecord, pass the full name that method produced. Returns Nothing when there
    ''' is no match.
    ''' </summary>
    Public Function GetBlockTableRecord(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String) As BlockTableRecord
        Dim cache As WrapperCacheObject = TestCache(doc)
        Dim tr As Transaction = cache.Transaction
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
        Using bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            name = ConvertToSystemString(name)
            If bt.Has(name) Then
                Dim btrId As ObjectId = bt(name)
                Return CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
            End If
            Return Nothing
        End Using
    End Function

    ''' <summary>
    ''' Works in a separate, document-less database read from Template\template.dwg under the
    ''' application directory and needs no open cache. Returns False when the file cannot be read or
    ''' does not contain the escaped block name.
    ''' </summary>
    Public Function CloneBlockFromTemplate(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String) As Boolean
        Using templateDb As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
            Try
                templateDb.ReadDwgFile(My.Application.Info.DirectoryPath & "\Template\template.dwg", System.IO.FileShare.Read, False, "")
            Catch ex As Exception
                Return False
            End Try
            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = templateDb.TransactionManager
            Using tr As Transaction = tm.StartTransaction()
                Using bt As BlockTable = TryCast(tm.GetObject(templateDb.BlockTableId, OpenMode.ForRead, False), BlockTable)
                    name = ConvertToSystemString(name)
                    If Not bt.Has(name) Then
                        Return False
                    End If
                    Dim ids As ObjectId() = New ObjectId() {bt(name)}
                    Dim idCollection As New ObjectIdCollection(ids)
                    Dim mapping As New IdMapping
                    ' DuplicateRecordCloning.Replace overwrites a block of the same name that
                    ' already exists in the target drawing.
                    templateDb.WblockCloneObjects(idCollection, doc.Database.BlockTableId, mapping, DuplicateRecordCloning.Replace, False)
                    tr.Commit()
                    Return True
                End Using
            End Using
        End Using
    End Function

    Public Sub SetLayer(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal h As Handle, ByVal sys As Integer)
        Dim cache As WrapperCacheObject = TestCache(doc)
        cache.SetLayer(h, sys)
    End Sub

    Public Function GetLayer(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal sys As Integer) As String
        Dim cache As WrapperCacheObject = TestCache(doc)
        Return cache.GetLayer(sys)
    End Function

    Public Sub SetLayer(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ent As Entity, ByVal sys As Integer)
        Dim cache As WrapperCacheObject = TestCache(doc)
        cache.SetLayer(ent, sys)
    End Sub

    Public Sub UpdateLayer(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ent As Entity)
        Dim cache As WrapperCacheObject = TestCache(doc)
        cache.UpdateLayer(ent)
    End Sub

    ''' <summary>
    ''' Creates the layer only when no non-erased layer with the same case-insensitive name exists.
    ''' The record is added to the layer table before its colour is set, so the transaction holds it
    ''' when the colour changes.
    ''' </summary>
    Public Sub CreateLayer(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String, ByVal col As System.Drawing.Color)
        If Not isLayerExists(doc, name) Then
            Dim ltr As New LayerTableRecord
            ltr.Name = name
            Instance.AddToSymbolTable(doc, doc.Database.LayerTableId, ltr)
            ' Maps to ACI indexes: White 7, Red 1, Blue 5, Green 3, Magenta 6, Cyan 4. Any other
            ' colour also gets 4.
            Select Case col
                Case System.Drawing.Color.White
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7)
                Case System.Drawing.Color.Red
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 1)
                Case System.Drawing.Color.Blue
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 5)
                Case System.Drawing.Color.Green
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 3)
                Case System.Drawing.Color.Magenta
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 6)
                Case System.Drawing.Color.Cyan
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 4)
                Case Else
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 4)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Compares names in upper case and skips erased records, so a name held only by an erased
    ''' layer counts as free. Each record is opened through the cache transaction.
    ''' </summary>
    Private Function isLayerExists(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String) As Boolean
        Using layerTable As LayerTable = CType(Instance.GetDBObject(doc, doc.Database.LayerTableId), LayerTable)
            For Each layerId As ObjectId In layerTable
                Using layerTableRecord As LayerTableRecord = CType(Instance.GetDBObject(doc, layerId), LayerTableRecord)
                    layerTableRecord.UpgradeOpen()
                    If layerTableRecord.Name.ToUpper() = name.ToUpper() AndAlso Not layerTableRecord.IsErased Then
                        Return True
                    End If
                End Using
            Next
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Every member that uses the document's cache calls this guard, so such calls throw unless
    ''' StartCache has opened a scope for the document.
    ''' </summary>
    Private Function TestCache(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As WrapperCacheObject
        If Not m_Caches.ContainsKey(doc) Then
            Throw New Exception("Invalid use of document-cache!")
        End If
        Return m_Caches(doc)
    End Function

    ''' <summary>
    ''' Created on first access. The private constructor makes this property the only source of the
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As WrapperCache
        Get
            If (m_Instance Is Nothing) Then
                m_Instance = New WrapperCache()
            End If
            Return m_Instance
        End Get
    End Property

    Private Sub New()
    End Sub

End Class

End Namespace
