' Base class that ties an in-memory object to one AutoCAD drawing entity, found through its
' handle, and keeps the two in step when the element is rotated, mirrored or moved. Each public
' transform follows the same path: it checks the matching Can* guard, fetches the entity from
' WrapperCache, opens it for write and applies the AutoCAD matrix. It then calls the subclass hook
' for the object's own data, calls ApplyPlaceAndRotation, and finally reports the change to the
' cache. The overloads without a document use DrawingManager's current document. The class also
' holds a number and four comments, which can be set by name through SetValue, and two wrappers
' count as equal when their handle values match.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Drawing

Namespace Objects
  Public MustInherit Class Wrapper
    Implements IBackDoorUpdateable

#Region "Data"
    ''' <summary>
    ''' Read and written only through the Owner property; no other member of this class uses it.
    ''' </summary>
    Private _owner As WeltaVex.Base.Document

    ''' <summary>
    ''' Protected so subclasses can assign it directly; every entity lookup in this class and Equals
    ''' depend on it.
    ''' </summary>
    Protected m_Handle As Handle
    ''' <summary>
    ''' Exposed read-only through Number, so it changes only through SetNumber or
    ''' SetValue("Number").
    ''' </summary>
    Private m_Number As Integer
    Private m_Comment1 As String
    Private m_Comment2 As String
    Private m_Comment3 As String
    Private m_Comment4 As String
#End Region

#Region "Housekeeping Functions"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Binds the wrapper to an existing element; the parameterless constructor leaves the handle at
    ''' its default until SetValue("Handle") assigns one.
    ''' </summary>
    Friend Sub New(ByVal h As Handle)
      MyBase.New()
      m_Handle = h
    End Sub
    
    Public Sub SetNumber(value As Integer)
      m_Number = value
    End Sub
    
    Public Overridable ReadOnly Property NameOfType As String
      Get
        ' Returns the namespace-qualified name of the runtime subclass, not of Wrapper itself.
        Return Me.GetType.ToString
      End Get
    End Property

    Public Overridable ReadOnly Property TableName As String
      Get
        Return ""
      End Get
    End Property

    Public Overridable ReadOnly Property PostDraving As WeltaVex.Drawing.PostDrawingIntf
      Get
        Return Nothing
      End Get
    End Property

    Public Shared Sub CorrectAll(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      ' Minden elemen végigiterálunk
      Using bt As BlockTable = TryCast(WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId), BlockTable)
        Using btr As BlockTableRecord = TryCast(WrapperCache.Instance.GetDBObject(doc, bt(BlockTableRecord.ModelSpace)), BlockTableRecord)
          For Each obid As ObjectId In btr
            ' Retrieve returns Nothing for model-space objects that have no wrapper, and those are
            ' skipped, so only wrapped elements are corrected.
            Dim w As Wrapper = WrapperCache.Instance.Retrieve(doc, obid, False)
            If w IsNot Nothing Then w.Correct(doc)
          Next
        End Using
      End Using
    End Sub

    ''' <summary>
    ''' Empty by default so CorrectAll can call it on every wrapper without a type check.
    ''' </summary>
    Public Overridable Sub Correct(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      ' Alapértelmezésben nem csinál semmit
    End Sub

    Public Overridable Function CanRotate(ByVal axis As Vector3d) As Boolean
      Return True
    End Function

    Public Sub Rotate(ByVal angle As Double, ByVal axis As Vector3d, ByVal center As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      If Not CanRotate(axis) Then Throw New Exception("Az objektumok nem forgathatók!")
      Using e As Entity = TryCast(WrapperCache.Instance.GetDBObject(doc, Me.Handle), Entity)
        ' If the handle no longer resolves to an Entity, the method returns quietly: it throws no
        ' exception and does not call Modified.
        If e Is Nothing Then Exit Sub
        ' Write access is required before TransformBy can change the entity.
        e.UpgradeOpen()
        e.TransformBy(Matrix3d.Rotation(angle, axis, center))
        ' The entity is already rotated when the hook runs, and the hook receives the same
        ' arguments. Modified is called last so the cache sees the fully updated state.
        Rotate(e, angle, axis, center, doc)
        ApplyPlaceAndRotation(e, doc)
        Modified(doc)
      End Using
    End Sub

    Public Sub Rotate(ByVal angle As Double, ByVal axis As Vector3d, ByVal center As Point3d)
      ' Így szélesebb körben minden AutoCAD parancs kompatibilis
      DrawingManager.Instance.CheckDrawing()
      ' CheckDrawing runs before the current document is read, so the document-taking overload
      ' gets the active drawing.
      Rotate(angle, axis, center, DrawingManager.Instance.Document)
    End Sub

    Public Overridable Function CanMirror(ByVal plane As Plane) As Boolean
      Return True
    End Function

    Public Sub Mirror(ByVal plane As Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      ' Follows the same check, open-for-write, transform, hook, place and notify order as Rotate.
      If Not CanMirror(plane) Then Throw New Exception("Az objektumok nem tükröthetők!")
      Using e As Entity = TryCast(WrapperCache.Instance.GetDBObject(doc, Me.Handle), Entity)
        If e Is Nothing Then Exit Sub
        e.UpgradeOpen()
        e.TransformBy(Matrix3d.Mirroring(plane))
        Mirror(e, plane, doc)
        ApplyPlaceAndRotation(e, doc)
        Modified(doc)
      End Using
    End Sub

    Public Sub Mirror(ByVal plane As Plane)
      ' Így szélesebb körben minden AutoCAD parancs kompatibilis
      DrawingManager.Instance.CheckDrawing()
      Mirror(plane, DrawingManager.Instance.Document)
    End Sub

    ''' <summary>
    ''' Overridable, so subclasses can add work around the cache removal.
    ''' </summary>
    Public Overridable Sub [Erase](ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      ' Kiveszi az elemet az adatbázisból, de a dokumentáció miatt ezt külső egységben kell megtenni
      WrapperCache.Instance.Erased(doc, Me.Handle)
    End Sub

    ''' <summary>
    ''' Not overridable, so it removes the wrapper from the cache even when a subclass overrides
    ''' Erase.
    ''' </summary>
    Public Sub EraseOnly(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      ' Csak törli a cache-ből
      WrapperCache.Instance.Erased(doc, Me.Handle)
    End Sub
    
    Public Sub Modified(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      WrapperCache.Instance.Modified(doc, Me)
    End Sub

    Public Sub innerModified()
      ' Inside an open drawing session it only records the change; the surrounding session commits
      ' it.
      If DrawingManager.Instance.IsDrawing Then
        WrapperCache.Instance.Modified(DrawingManager.Instance.Document, Me)
      Else
        ' Opens its own session. Because EndDrawing is inside the Try, a failure there also leads
        ' to CancelDrawing, and any exception is swallowed without reaching the caller.
        DrawingManager.Instance.StartDrawing()
        Try
          WrapperCache.Instance.Modified(DrawingManager.Instance.Document, Me)
          ' Egyedi kiegészítések
          If TypeOf Me Is RoofDrain Then
            ' For a RoofDrain, the label layer is ensured, all existing labels on it are removed,
            ' and one label is rebuilt for each RoofDrain found.
            WrapperCache.Instance.CreateLayer(DrawingManager.Instance.Document, "_PL_LABEL_RDMAIN", System.Drawing.Color.Red)
            ' Ha módosul, törölni kell az összes címkét
            AcadHelper.RemoveEntities(DrawingManager.Instance.Document, "_PL_LABEL_RDMAIN")
            ' Only entities on layer "0" are scanned, so a RoofDrain on any other layer gets no
            ' label.
            Dim oids As ObjectIdCollection = AcadHelper.GetEntities(DrawingManager.Instance.Document, "0")
            For Each id As ObjectId In oids
              Dim oid As ObjectId = id
              Dim o As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, oid, False)
              If TypeOf o Is RoofDrain Then
                Dim rd As RoofDrain = CType(o, RoofDrain)
                Dim txt As String = String.Empty
                txt = txt & rd.RoofDrainName
                ' The label text is the drain's RoofDrainName, placed at its Position with a size
                ' argument of 125.
                AcadHelper.AddText(rd.Position, txt, 125, PipeSys.RainDrain, DrawingManager.Instance.Document, "_PL_LABEL_RDMAIN")
              End If
            Next 'id

          End If
          DrawingManager.Instance.EndDrawing()
        Catch
          DrawingManager.Instance.CancelDrawing()
        End Try
      End If
    End Sub

    Public Overridable Function CanDisplace(ByVal v As Vector3d) As Boolean
      Return True
    End Function

    ''' <summary>
    ''' Identity by default. A subclass can override it to constrain a move, for example by
    ''' returning v with its Z set to zero.
    ''' </summary>
    Protected Overridable Function ModifyDisplacement(ByVal v As Vector3d) As Vector3d
      Return v
    End Function

    Public Sub Displace(ByVal v As Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ThrowError As Boolean)
      ' VB's And does not short-circuit, so CanDisplace is evaluated even when ThrowError is
      ' False; with False, a move that CanDisplace refuses still goes ahead.
      If ThrowError And Not CanDisplace(v) Then Throw New Exception("Az objektumok nem mozgathatók!")
      Using e As Entity = TryCast(WrapperCache.Instance.GetDBObject(doc, Me.Handle), Entity)
        If e Is Nothing Then Exit Sub
        ' The guard above saw the original vector, but both the entity and the Displace hook
        ' receive the adjusted one.
        v = ModifyDisplacement(v)
        e.UpgradeOpen()
        e.TransformBy(Matrix3d.Displacement(v))
        Displace(e, v, doc)
        ApplyPlaceAndRotation(e, doc)
        Modified(doc)
      End Using
    End Sub

    Public Sub Displace(ByVal v As Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      Displace(v, doc, True)
    End Sub

    Public Sub Displace(ByVal v As Vector3d)
      ' Így szélesebb körben minden AutoCAD parancs kompatibilis
      DrawingManager.Instance.CheckDrawing()
      Displace(v, DrawingManager.Instance.Document)
    End Sub

    ''' <summary>
    ''' The three hooks are called only after the entity has been opened for write and already
    ''' transformed by the same rotation, mirroring or displacement.
    ''' </summary>
    Protected MustOverride Sub Rotate(ByVal e As Entity, ByVal angle As Double, _
       ByVal axis As Vector3d, ByVal center As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
    Protected MustOverride Sub Mirror(ByVal e As Entity, _
       ByVal plane As Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
    Protected MustOverride Sub Displace(ByVal e As Entity, ByVal v As Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
    ''' <summary>
    ''' Public, and called after every hook in Rotate, Mirror and Displace.
    ''' </summary>
    Public MustOverride Sub ApplyPlaceAndRotation(ByVal e As Entity, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

#End Region

#Region "Properties"
    Public ReadOnly Property Handle() As Handle
      Get
        Return m_Handle
      End Get
    End Property

    ''' <summary>
    ''' The attribute supplies the category, display name and description for the property; the
    ''' Comment properties below carry the same kind of metadata.
    ''' </summary>
    <WrapperProperty(Category:="Egyéb", Name:="Sorszám", Description:="Elem sorszáma")> _
    Public ReadOnly Property Number() As Integer
      Get
        Return m_Number
      End Get
    End Property
    <WrapperProperty(Category:="Megjegyzések", Name:="Megjegyzés1", Description:="Megjegyzés 1")> _
    Public Property Comment1() As String
      Get
        Return m_Comment1
      End Get
      Set(ByVal value As String)
        m_Comment1 = value
      End Set
    End Property
    <WrapperProperty(Category:="Megjegyzések", Name:="Megjegyzés2", Description:="Megjegyzés 2")> _
    Public Property Comment2() As String
      Get
        Return m_Comment2
      End Get
      Set(ByVal value As String)
        m_Comment2 = value
      End Set
    End Property
    <WrapperProperty(Category:="Megjegyzések", Name:="Megjegyzés3", Description:="Megjegyzés 3")> _
    Public Property Comment3() As String
      Get
        Return m_Comment3
      End Get
      Set(ByVal value As String)
        m_Comment3 = value
      End Set
    End Property
    <WrapperProperty(Category:="Megjegyzések", Name:="Megjegyzés4", Description:="Megjegyzés 4")> _
    Public Property Comment4() As String
      Get
        Return m_Comment4
      End Get
      Set(ByVal value As String)
        m_Comment4 = value
      End Set
    End Property

    Property Owner As Base.Document
      Get
        Return _owner
      End Get
      Set(ByVal value As Base.Document)
        _owner = value
      End Set
    End Property

    Public Overridable Sub OnErase(doc As Autodesk.AutoCAD.ApplicationServices.Document)
    End Sub

    Public Overridable Sub OnModify(doc As Autodesk.AutoCAD.ApplicationServices.Document)
    End Sub
#End Region

#Region "SetValue"
    Public Overridable Sub SetValue(name As String, value As Object) Implements IBackDoorUpdateable.SetValue
      ' name.Equals and String.Equals compare ordinally, so these names are case-sensitive despite
      ' Option Compare Text; an unrecognised name changes nothing.
      If name.Equals("Number") Then
        ' CInt throws if the value cannot be converted, leaving the number unchanged.
        m_Number = CInt(value)
      End If
      If String.Equals(name, "Comment1") Then
        m_Comment1 = CStr(value)
      End If
      If String.Equals(name, "Comment2") Then
        m_Comment2 = CStr(value)
      End If
      If String.Equals(name, "Comment3") Then
        m_Comment3 = CStr(value)
      End If
      If String.Equals(name, "Comment4") Then
        m_Comment4 = CStr(value)
      End If
      ' A wrapper that follows its element into a block definition (Base.Document.CreateBlock, a Handle) or to its clone (WrappersJig, the handle's value).
      If String.Equals(name, "Handle") Then
        ' A Handle is stored as is; any other value goes through CLng, so the Integer 42 becomes
        ' New Handle(42), while a non-numeric value throws.
        m_Handle = If(TypeOf value Is Handle, CType(value, Handle), New Handle(CLng(value)))
      End If
    End Sub
#End Region

#Region "Equals"
    Public Overrides Function Equals(obj As Object) As Boolean
      ' The reference check catches identical instances first; a Nothing or non-Wrapper argument
      ' then returns False.
      If Object.ReferenceEquals(Me, obj) Then Return True
      Dim w As Wrapper = TryCast(obj, Wrapper)
      If w Is Nothing Then Return False
      ' Only the handle value is compared, so wrappers of different subclasses that carry the same
      ' handle are equal.
      Return Me.Handle.Value = w.Handle.Value
    End Function
#End Region


  End Class
End Namespace
