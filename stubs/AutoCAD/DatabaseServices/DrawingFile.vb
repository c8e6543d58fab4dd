' Stand-in for the host's drawing files and object copying: a whole database is kept as a plain
' text file of the stand-in's own format (read by Database.ReadDwgFile, written by Database.SaveAs),
' and objects are copied between or within databases (WblockCloneObjects, DeepCloneObjects).
'
' The drawing file format (UTF-8 text, one item per line; the first line is "WVDWG 1"):
'   HANDSEED <hex>              next free handle
'   CLAYER <hex>                handle of the current layer
'   AUTHOR <text>               summary info
'   LASTSAVEDBY <text>
'   OBJECT <Type> <hex> <hex>   starts an object: its class (Line, BlockTableRecord, Xrecord...),
'                               its handle and its owner's handle (0 = none)
'   <field> <value>             a property of that object, in the order the object writes them
'   END                         ends the object
' Values: numbers in invariant form; points and vectors "x y z"; flags 1/0; references to other
' objects as their hex handle (0 = none); colours "<ColorMethod> <index> <red> <green> <blue>";
' typed values (Xrecord "value" lines) "<type code> <kind> <text>" with kind S string, D double,
' H short, I integer, L long, B boolean, N nothing. A field written several times (a block's
' "entity" lines, a table's "record" lines, a dictionary's "entry"/"entryname" pairs, a
' polyline's "vertex" lines "x y bulge startwidth endwidth") is a list. In texts a backslash is
' written "\\", a line feed "\n" and a carriage return "\r". Only the objects still in the drawing
' are written: not erased, and owned (through their owners) by one of the tables.
' The objects every drawing has: a BlockTable (holding *Model_Space and *Paper_Space), a
' LayerTable (holding layer "0") and a LinetypeTable (ByBlock, ByLayer, Continuous).
Namespace DatabaseServices

    ''' <summary>
    ''' The state of one object: its identity (type, handle, owner, erased) and its fields. In memory
    ''' the values are kept as they are (for undo and copying); read from a file they are texts.
    ''' </summary>
    Friend NotInheritable Class DwgRecord
        Friend ReadOnly TypeName As String
        Friend ReadOnly Handle As Long
        Friend ReadOnly Owner As Object
        Friend ReadOnly Erased As Boolean
        Friend ReadOnly Keys As New List(Of String)
        Friend ReadOnly Values As New List(Of Object)
        ''' <summary>Turns a reference kept in memory into the one to use (copies map to their clones).</summary>
        Friend MapId As Func(Of ObjectId, ObjectId)
        ''' <summary>Turns a handle read from a file into an object of the database being read.</summary>
        Friend HandleToId As Func(Of Long, ObjectId)

        Friend Sub New(typeName As String, handle As Long, owner As Object, erased As Boolean)
            Me.TypeName = typeName
            Me.Handle = handle
            Me.Owner = owner
            Me.Erased = erased
        End Sub

        Friend Sub Put(key As String, value As Object)
            Keys.Add(key)
            Values.Add(value)
        End Sub

        Friend Function All(key As String) As List(Of Object)
            Dim result As New List(Of Object)
            For i = 0 To Keys.Count - 1
                If Keys(i) = key Then result.Add(Values(i))
            Next
            Return result
        End Function

        Private Function First(key As String) As Object
            Dim i = Keys.IndexOf(key)
            Return If(i < 0, Nothing, Values(i))
        End Function

        Friend Function Text(key As String) As String
            Dim v = First(key)
            Return If(v Is Nothing, Nothing, CStr(v))
        End Function

        Friend Function Number(key As String) As Double
            Dim v = First(key)
            If v Is Nothing Then Return 0
            If TypeOf v Is String Then Return Double.Parse(CStr(v), Globalization.CultureInfo.InvariantCulture)
            Return CDbl(v)
        End Function

        Friend Function Flag(key As String) As Boolean
            Dim v = First(key)
            If TypeOf v Is String Then Return CStr(v) = "1"
            Return v IsNot Nothing AndAlso CBool(v)
        End Function

        Friend Function Point(key As String) As Geometry.Point3d
            Return New Geometry.Point3d(Nums(First(key)))
        End Function

        Friend Function Vector(key As String) As Geometry.Vector3d
            Return New Geometry.Vector3d(Nums(First(key)))
        End Function

        Friend Function Id(key As String) As ObjectId
            Return IdFrom(First(key))
        End Function

        Friend Function Ids(key As String) As List(Of ObjectId)
            Return All(key).Select(Function(v) IdFrom(v)).ToList()
        End Function

        Friend Function IdFrom(v As Object) As ObjectId
            If TypeOf v Is ObjectId Then
                Dim id = DirectCast(v, ObjectId)
                Return If(MapId Is Nothing OrElse id.IsNull, id, MapId(id))
            End If
            If v Is Nothing OrElse HandleToId Is Nothing Then Return ObjectId.Null
            Dim h = Convert.ToInt64(CStr(v), 16)
            Return If(h = 0, ObjectId.Null, HandleToId(h))
        End Function

        Friend Function Color(key As String) As Colors.Color
            Dim v = First(key)
            If v Is Nothing OrElse TypeOf v Is Colors.Color Then Return DirectCast(v, Colors.Color)
            Dim n = Nums(v)
            If CInt(n(0)) = Colors.ColorMethod.ByColor Then Return Colors.Color.FromRgb(CByte(n(2)), CByte(n(3)), CByte(n(4)))
            Return Colors.Color.FromColorIndex(CType(CInt(n(0)), Colors.ColorMethod), CShort(n(1)))
        End Function

        ''' <summary>The numbers of a point, vector or number list, kept or written.</summary>
        Friend Shared Function Nums(v As Object) As Double()
            If v Is Nothing Then Return New Double() {0, 0, 0}
            If TypeOf v Is Double() Then Return DirectCast(v, Double())
            If TypeOf v Is Geometry.Point3d Then
                Dim p = DirectCast(v, Geometry.Point3d)
                Return New Double() {p.X, p.Y, p.Z}
            End If
            If TypeOf v Is Geometry.Vector3d Then
                Dim p = DirectCast(v, Geometry.Vector3d)
                Return New Double() {p.X, p.Y, p.Z}
            End If
            Return CStr(v).Split(" "c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
        End Function

        Friend Shared Function Typed(v As Object) As TypedValue
            If TypeOf v Is TypedValue Then Return DirectCast(v, TypedValue)
            Dim parts = CStr(v).Split(New Char() {" "c}, 3)
            Dim code = Integer.Parse(parts(0), Globalization.CultureInfo.InvariantCulture)
            Dim s = If(parts.Length > 2, parts(2), "")
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Select Case parts(1)
                Case "D" : Return New TypedValue(code, Double.Parse(s, inv))
                Case "H" : Return New TypedValue(code, Short.Parse(s, inv))
                Case "I" : Return New TypedValue(code, Integer.Parse(s, inv))
                Case "L" : Return New TypedValue(code, Long.Parse(s, inv))
                Case "B" : Return New TypedValue(code, s = "1")
                Case "N" : Return New TypedValue(code, Nothing)
                Case Else : Return New TypedValue(code, s)
            End Select
        End Function

        ''' <summary>A value as the file writes it (before escaping).</summary>
        Friend Shared Function Format(v As Object) As String
            Dim inv = Globalization.CultureInfo.InvariantCulture
            If v Is Nothing Then Return ""
            If TypeOf v Is Double Then Return DirectCast(v, Double).ToString("R", inv)
            If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), "1", "0")
            If TypeOf v Is ObjectId Then
                Dim id = DirectCast(v, ObjectId)
                If Not id.IsValid OrElse id.IsErased Then Return "0"
                Return id.Handle.ToString()
            End If
            If TypeOf v Is Double() OrElse TypeOf v Is Geometry.Point3d OrElse TypeOf v Is Geometry.Vector3d Then
                Return String.Join(" ", Nums(v).Select(Function(d) d.ToString("R", inv)))
            End If
            If TypeOf v Is Colors.Color Then
                Dim c = DirectCast(v, Colors.Color)
                Return String.Join(" ", CInt(c.ColorMethod), c.ColorIndex, c.Red, c.Green, c.Blue)
            End If
            If TypeOf v Is TypedValue Then
                Dim tv = DirectCast(v, TypedValue)
                Dim x = tv.Value
                Dim kind = If(x Is Nothing, "N", If(TypeOf x Is Double, "D", If(TypeOf x Is Short, "H", If(TypeOf x Is Integer, "I",
                           If(TypeOf x Is Long, "L", If(TypeOf x Is Boolean, "B", "S"))))))
                Return tv.TypeCode.ToString(inv) & " " & kind & " " & If(kind = "N", "", Format(x))
            End If
            Return Convert.ToString(v, inv)
        End Function
    End Class

    ''' <summary>Writes and reads whole databases in the format described at the top of this file.</summary>
    Friend NotInheritable Class DrawingFile

        Private Const Magic As String = "WVDWG 1"

        Friend Shared Sub Save(db As Database, fileName As String)
            Using w As New IO.StreamWriter(fileName, False, New Text.UTF8Encoding(False))
                w.WriteLine(Magic)
                w.WriteLine("HANDSEED " & db.NextHandle.ToString("X"))
                w.WriteLine("CLAYER " & DwgRecord.Format(db.m_Clayer))
                w.WriteLine("AUTHOR " & Escape(db.m_Author))
                w.WriteLine("LASTSAVEDBY " & Escape(db.m_LastSavedBy))
                Dim kept As New Dictionary(Of DBObject, Boolean)
                For Each o In db.Objects.Values.Where(Function(x) InDrawing(x, db, kept)).OrderBy(Function(x) x.m_Handle).ToList()
                    Dim r = o.SaveState()
                    w.WriteLine("OBJECT " & r.TypeName & " " & r.Handle.ToString("X") & " " & DwgRecord.Format(r.Owner))
                    For i = 0 To r.Keys.Count - 1
                        w.WriteLine(r.Keys(i) & " " & Escape(DwgRecord.Format(r.Values(i))))
                    Next
                    w.WriteLine("END")
                Next
            End Using
        End Sub

        Private Shared Function InDrawing(o As DBObject, db As Database, kept As Dictionary(Of DBObject, Boolean)) As Boolean
            Dim result As Boolean
            If kept.TryGetValue(o, result) Then Return result
            kept(o) = False
            Dim owner = o.m_Owner.Obj
            If owner Is Nothing Then
                result = Not o.IsErased AndAlso TypeOf o Is SymbolTable
            Else
                result = Not o.IsErased AndAlso owner.m_Db Is db AndAlso owner.Owns(o) AndAlso InDrawing(owner, db, kept)
            End If
            kept(o) = result
            Return result
        End Function

        ''' <summary>Replaces the content of db with the drawing in the file.</summary>
        Friend Shared Sub Load(db As Database, fileName As String)
            Dim lines = IO.File.ReadAllLines(fileName, Text.Encoding.UTF8)
            If lines.Length = 0 OrElse lines(0) <> Magic Then
                Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Not a drawing file: " & fileName)
            End If
            Dim header As New Dictionary(Of String, String)
            Dim records As New List(Of DwgRecord)
            Dim current As DwgRecord = Nothing
            For Each line In lines.Skip(1)
                If line = "" Then Continue For
                If line = "END" Then
                    current = Nothing
                    Continue For
                End If
                Dim cut = line.IndexOf(" "c)
                Dim key = If(cut < 0, line, line.Substring(0, cut))
                Dim value = If(cut < 0, "", Unescape(line.Substring(cut + 1)))
                If current IsNot Nothing Then
                    current.Put(key, value)
                ElseIf key = "OBJECT" Then
                    Dim parts = value.Split(" "c)
                    current = New DwgRecord(parts(0), Convert.ToInt64(parts(1), 16), parts(2), False)
                    records.Add(current)
                Else
                    header(key) = value
                End If
            Next

            db.Clear()
            Dim made As New List(Of DBObject)
            For Each r In records
                Dim t = GetType(DBObject).Assembly.GetType(GetType(DBObject).Namespace & "." & r.TypeName, True)
                Dim o = DirectCast(Activator.CreateInstance(t, True), DBObject)
                o.m_Db = db
                o.m_Handle = r.Handle
                o.m_Write = False
                db.Objects.Add(r.Handle, o)
                made.Add(o)
            Next
            For i = 0 To records.Count - 1
                records(i).HandleToId = AddressOf db.IdOf
                made(i).RestoreState(records(i))
                If TypeOf made(i) Is BlockTable Then db.m_BlockTable = made(i).ObjectId
                If TypeOf made(i) Is LayerTable Then db.m_LayerTable = made(i).ObjectId
                If TypeOf made(i) Is LinetypeTable Then db.m_LinetypeTable = made(i).ObjectId
            Next
            Dim seed As String = Nothing
            db.NextHandle = If(records.Count = 0, 1, records.Max(Function(r) r.Handle) + 1)
            If header.TryGetValue("HANDSEED", seed) Then db.NextHandle = Math.Max(db.NextHandle, Convert.ToInt64(seed, 16))
            If header.ContainsKey("CLAYER") Then db.m_Clayer = db.IdOf(Convert.ToInt64(header("CLAYER"), 16))
            If header.ContainsKey("AUTHOR") Then db.m_Author = header("AUTHOR")
            If header.ContainsKey("LASTSAVEDBY") Then db.m_LastSavedBy = header("LASTSAVEDBY")
        End Sub

        Private Shared Function Escape(s As String) As String
            Return s.Replace("\", "\\").Replace(vbLf, "\n").Replace(vbCr, "\r")
        End Function

        Private Shared Function Unescape(s As String) As String
            If s.IndexOf("\"c) < 0 Then Return s
            Dim b As New Text.StringBuilder()
            Dim i = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    b.Append(If(s(i) = "n"c, vbLf, If(s(i) = "r"c, vbCr, s(i).ToString())))
                Else
                    b.Append(s(i))
                End If
                i += 1
            End While
            Return b.ToString()
        End Function
    End Class

    ''' <summary>
    ''' Copies objects with what they own (extension dictionaries, a block's entities). Within one
    ''' database other references stay; into another database a referenced layer, linetype or block
    ''' is the one of the same name there, or else is copied too.
    ''' </summary>
    Friend NotInheritable Class Cloner
        Private ReadOnly m_Source As Database, m_Target As Database, m_Map As IdMapping

        Friend Sub New(source As Database, target As Database, map As IdMapping)
            m_Source = source
            m_Target = target
            m_Map = map
        End Sub

        Friend Sub CloneAll(ids As ObjectIdCollection, ownerId As ObjectId, cloning As DuplicateRecordCloning)
            Dim owner = ownerId.Obj
            For Each id In ids
                If m_Map.Contains(id) Then Continue For
                Dim src = id.Obj
                Dim table = TryCast(owner, SymbolTable)
                If table IsNot Nothing AndAlso table.Has(DirectCast(src, SymbolTableRecord).Name) Then
                    Dim existing = table(DirectCast(src, SymbolTableRecord).Name).Obj
                    m_Map.Add(New IdPair(id, existing.ObjectId))
                    If cloning = DuplicateRecordCloning.Replace Then Replace(src, existing)
                    Continue For
                End If
                Dim copy = CloneObject(src, ownerId)
                If table IsNot Nothing Then table.Insert(copy)
                If TypeOf owner Is BlockTableRecord Then DirectCast(owner, BlockTableRecord).Insert(copy)
            Next
        End Sub

        ''' <summary>The existing record takes the source's content; its old entities are erased.</summary>
        Private Sub Replace(src As DBObject, existing As DBObject)
            Dim btr = TryCast(existing, BlockTableRecord)
            If btr IsNot Nothing Then
                For Each e In btr.Entities().ToList()
                    e.Remember()
                    e.m_Erased = True
                Next
            End If
            existing.Remember()
            Dim r = src.SaveState()
            r.MapId = Function(id) Resolve(src, existing, id)
            existing.ReadFields(r)
        End Sub

        Private Function CloneObject(src As DBObject, ownerId As ObjectId) As DBObject
            Dim copy = DirectCast(Activator.CreateInstance(src.GetType(), True), DBObject)
            m_Target.AddObject(copy, ownerId)
            m_Map.Add(New IdPair(src.ObjectId, copy.ObjectId))
            Dim r = src.SaveState()
            r.MapId = Function(id) Resolve(src, copy, id)
            copy.ReadFields(r)
            Dim ent = TryCast(src, Entity)
            If ent IsNot Nothing AndAlso m_Target IsNot m_Source Then Resolve(src, copy, ent.LayerId)
            Return copy
        End Function

        Private Function Resolve(src As DBObject, copy As DBObject, id As ObjectId) As ObjectId
            Dim o = id.Obj
            If o Is Nothing OrElse o.m_Db IsNot m_Source OrElse o.IsErased Then Return If(o Is Nothing OrElse o.m_Db Is m_Target, id, ObjectId.Null)
            If m_Map.Contains(id) Then Return m_Map(id).Value
            If o.m_Owner.Obj Is src Then Return CloneObject(o, copy.ObjectId).ObjectId
            If m_Target Is m_Source Then Return id
            Dim rec = TryCast(o, SymbolTableRecord)
            If rec Is Nothing Then Return ObjectId.Null
            Dim table As SymbolTable
            If TypeOf rec Is BlockTableRecord Then
                table = DirectCast(m_Target.m_BlockTable.Obj, SymbolTable)
            ElseIf TypeOf rec Is LayerTableRecord Then
                table = DirectCast(m_Target.m_LayerTable.Obj, SymbolTable)
            Else
                table = DirectCast(m_Target.m_LinetypeTable.Obj, SymbolTable)
            End If
            If table.Has(rec.Name) Then Return table(rec.Name)
            Dim made = CloneObject(o, table.ObjectId)
            table.Insert(made)
            Return made.ObjectId
        End Function
    End Class

End Namespace
