' Base for block-based elements that are not pipes, such as cleanouts, openings or heaters, each
' described by a database record and drawn as a block reference. Initialize must run first. It
' reads the record whose typeid matches from the table named after the runtime class, and stores
' the type id that later serves as the block name. CreateObject finds, clones or builds the block
' definition, inserts a reference, moves the connections from block coordinates to the insertion
' point, and records position, normal and rotation. The Displace, Rotate and Mirror overrides keep
' the stored connection geometry aligned with later edits, and SetValue restores the fields.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Database
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Drawing

Namespace Objects
'***************************************************************************************************************************************
'***
'*** Nem vezeték idomokat, tartozék, szolgáltatáshoz kapcsolódó elemek és más blokkok kezelésére szolgáló osztály.
'*** Pl. tisztítónyilás, ablak, ajtó nyílás, léghevítő stb.
'***
Public MustInherit Class NonPipe
    Inherits PipeSystem

#Region "Own Class Data"

    ''' <summary>
    ''' Holds the type id, which is also the default block table record name in CreateObject and
    ''' CreateBTR.
    ''' </summary>
    Protected m_TypeId As String
    ''' <summary>
    ''' Position, normal and rotation are a snapshot taken from the block reference in
    ''' ApplyPlaceAndRotation or restored through SetValue; the transform overrides below do not
    ''' update them.
    ''' </summary>
    Private m_Position As Point3d
    Private m_Rotation As Double
    Private m_Normal As Vector3d

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The block is looked up by m_TypeId, so Initialize must have set it; an empty id makes every
    ''' lookup and the fallback CreateBTR use an empty name.
    ''' </summary>
    Public Sub CreateObject(ByVal p As Point3d, _
                            ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, _
                            Optional ByVal layer As String = "0")

        Dim btr As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(doc, _
                                                                    m_TypeId)

        'ha az új adatbázis futás után
        If btr Is Nothing OrElse btr.IsErased Then
            ' The second lookup is needed because the clone call returns nothing, and the record
            ' can only be read back by name.
            WrapperCache.Instance.CloneBlockFromTemplate(doc, _
                                             m_TypeId)
            btr = WrapperCache.Instance.GetBlockTableRecord(doc, m_TypeId)
        End If

        'ha nincs btr, akkor létre kell hozni
        If btr Is Nothing Then
            ' An empty name makes CreateBTR fall back to m_TypeId; CreateBTR throws if the record
            ' exists, but it is reached here only after the lookup returned Nothing.
            CreateBTR(doc, "")
            btr = WrapperCache.Instance.GetBlockTableRecord(doc, m_TypeId)
        End If

        'ha még mindig nincs, akkor gond van
        If btr Is Nothing Then
            Throw New System.Exception("Blokktábla rekord nem elérhető!")
        End If

        ' The record and the new reference are disposed when their Using blocks end, so neither
        ' may be kept after this method returns.
        Using btr
            Using blockRef As BlockReference = WrapperCache.Instance.CreateBlock(doc, btr.ObjectId, p)
                blockRef.Layer = layer
                ' The subclass hook runs before the connections are moved, so it still sees them
                ' in block-local coordinates.
                BlockCreating(blockRef, doc)
                ' The handle links this wrapper to the inserted reference for later edits.
                m_Handle = blockRef.Handle

                ' Connections are defined relative to the block base point at the origin, so each
                ' is shifted by the vector from the origin to p; with p = (1000,500,0), a
                ' connection at (0,0,0) ends at (1000,500,0).
                For Each c As PipeSystemConnection In m_Connections
                    'koordináták korrigálása a beillésztésnél
                    c.Point = c.Point.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(p)))
                    c.Vector = c.Vector.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(p)))
                Next

                ' This runs after the shift, so the recorded position matches the moved
                ' connections.
                ApplyPlaceAndRotation(blockRef, doc)
            End Using
        End Using

        ' This is called after both Using blocks have ended, so the hook receives only the
        ' document, not the disposed reference.
        ObjectCreated(doc)
    End Sub

    ''' <summary>
    ''' Follows the same steps as CreateObject, but the block name comes from the caller instead of
    ''' m_TypeId, and a missing definition is created under that name.
    ''' </summary>
    Public Sub CreateCustomObject(ByVal p As Point3d, _
                                  ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                  ByVal blockName As String, _
                                  Optional ByVal layer As String = "0")

        Dim btr As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(doc, blockName)

        If btr Is Nothing OrElse btr.IsErased Then 'ha az új adatbázisban futunk, akkor ez fordulhat elő
            WrapperCache.Instance.CloneBlockFromTemplate(doc, blockName)
            btr = WrapperCache.Instance.GetBlockTableRecord(doc, blockName)
        End If

        'ha nincs btr, akkor létre kell hozni
        If btr Is Nothing Then
            CreateBTR(doc, blockName)
            btr = WrapperCache.Instance.GetBlockTableRecord(doc, blockName)
        End If

        'ha még mindig nincs, akkor gond van
        If btr Is Nothing Then
            Throw New System.Exception("Blokktábla rekord nem elérhető!")
        End If

        Using btr
            Using blockRef As BlockReference = WrapperCache.Instance.CreateBlock(doc, btr.ObjectId, p)
                blockRef.Layer = layer
                BlockCreating(blockRef, doc)
                m_Handle = blockRef.Handle

                For Each c As PipeSystemConnection In m_Connections
                    'koordináták korrigálása a beillésztésnél
                    c.Point = c.Point.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(p)))
                    c.Vector = c.Vector.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(p)))
                Next

                ApplyPlaceAndRotation(blockRef, doc)
            End Using
        End Using

        ObjectCreated(doc)
    End Sub

    ''' <summary>
    ''' Places the object in the drawing manager's current document on layer "0" after its check.
    ''' </summary>
    Public Sub CreateObject(ByVal p As Point3d)
        DrawingManager.Instance.CheckDrawing()
        CreateObject(p, _
                     DrawingManager.Instance.Document)
    End Sub

    ''' <summary>
    ''' A record matching typeId must exist, or this throws. If several records match, only the
    ''' first is passed to Init.
    ''' </summary>
    Public Sub Initialize(ByVal typeId As String)
        Dim ds As IndexDataSet
        Dim filtered As Boolean
        Dim tsz As WeltaVex.Database.Table
        Dim i As WeltaVex.Database.Table.Index

        m_TypeId = typeId
        ' The table name is the lowercase runtime class name, so a Y instance reads table "y" even
        ' though this code sits in the base class.
        tsz = DatabaseManager.Instance(Me.GetType().Name.ToLower())
        i = tsz("typeid")

        ' The typeid index is created on first use with typeid as its only field, so later calls
        ' reuse it.
        If i Is Nothing Then
            i = tsz.AddIndex("typeid")
            i.AddField("typeid")
        End If

        i.SetFilter(typeId)
        filtered = i.FilterDataSet.RecordCount > 0

        If Not filtered Then
            Throw New System.Exception(String.Format("A {0:G} típusazonosítójú elem nem található az adatbázisban!", typeId))
        End If

        ds = i.FilterDataSet
        ' Positions the filtered set on its first record before Init reads fields from the current
        ' row.
        ds.First()

        Init(ds)
    End Sub

#End Region

#Region "Mibe OVERRIDES"

    ''' <summary>
    ''' Connections are kept in drawing coordinates, so moving the entity shifts every stored point
    ''' by the same vector v; the entity and document are not used.
    ''' </summary>
    Protected Overrides Sub Displace(ByVal e As Entity, _
                                     ByVal v As Vector3d, _
                                     ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

        For Each c As PipeSystemConnection In m_Connections
            c.Point = c.Point.TransformBy(Matrix3d.Displacement(v))
        Next

    End Sub

    ''' <summary>
    ''' Points and direction vectors both turn by the same matrix about the axis through center, so
    ''' the connection directions follow the element.
    ''' </summary>
    Protected Overrides Sub Rotate(ByVal e As Entity, _
                                   ByVal angle As Double, _
                                   ByVal axis As Vector3d, _
                                   ByVal center As Point3d, _
                                   ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        For Each c As PipeSystemConnection In m_Connections
            c.Point = c.Point.TransformBy(Matrix3d.Rotation(angle, axis, center))
            c.Vector = c.Vector.TransformBy(Matrix3d.Rotation(angle, axis, center))
        Next
    End Sub

    ''' <summary>
    ''' Points and vectors are reflected through the same plane, so a mirrored element keeps its
    ''' connection directions consistent with its geometry.
    ''' </summary>
    Protected Overrides Sub Mirror(ByVal e As Entity, _
                                   ByVal plane As Plane, _
                                   ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        For Each c As PipeSystemConnection In m_Connections
            c.Point = c.Point.TransformBy(Matrix3d.Mirroring(plane))
            c.Vector = c.Vector.TransformBy(Matrix3d.Mirroring(plane))
        Next
    End Sub

    ''' <summary>
    ''' Only block references update the snapshot; any other entity leaves the previous position,
    ''' normal and rotation in place.
    ''' </summary>
    Public Overrides Sub ApplyPlaceAndRotation(ByVal e As Entity, _
                                               ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim blockRef As BlockReference

        blockRef = TryCast(e, BlockReference)

        If blockRef IsNot Nothing Then
            m_Position = blockRef.Position
            m_Normal = blockRef.Normal
            m_Rotation = blockRef.Rotation
        End If

    End Sub

#End Region

#Region "Properties"

    <WrapperProperty(Category:="Kereskedelmi adatok", _
                     Name:="Típuskód", _
                     Description:="Elem típuskódja")> _
    Public ReadOnly Property TypeId As String
        Get
            Return m_TypeId
        End Get
    End Property

    <WrapperProperty(Category:="Kereskedelmi adatok", _
                     Name:="Típusnév", _
                     Description:="Elem típusneve", _
                     Store:=False, _
                     Domain:="NameLang")> _
    Public ReadOnly Property TypeName As String
        Get
            ' Computed on each read through the overridable GetTypeName, which by default returns
            ' the type id.
            Return GetTypeName()
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", _
                     Name:="Pozíció", _
                     Description:="Elem poziciója")> _
    Public ReadOnly Property Position As Point3d
        Get
            Return m_Position
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", _
                     Name:="Normális", _
                     Description:="Elem normál vektora")> _
    Public ReadOnly Property Normal As Vector3d
        Get
            Return m_Normal
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", _
                     Name:="Forgatás", _
                     Description:="Normál vektor körüli elforgatás")> _
    Public ReadOnly Property Rotation As Double
        Get
            Return m_Rotation
        End Get
    End Property

#End Region

#Region "Construction"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Binds the wrapper to an existing drawing object identified by its handle.
    ''' </summary>
    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub
#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' The hook is empty by default; subclasses override it to act after insertion, once the
    ''' reference has been disposed.
    ''' </summary>
    Protected Overridable Sub ObjectCreated(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
    End Sub

    Protected Overridable Function GetTypeName() As String
        Return m_TypeId
    End Function

    Protected Overridable Sub BlockCreating(ByVal blockRef As BlockReference, _
                                            ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
    End Sub

    ''' <summary>
    ''' Subclasses that read more fields call this first, as Y does, so the family is always filled.
    ''' </summary>
    Protected Overridable Sub Init(ByVal ds As IndexDataSet)
        m_Family = ds.Fields.FieldByName("family").Value
    End Sub

    ''' <summary>
    ''' The new record is added to the block table before CreateBlockTableRecord fills it. Asking
    ''' for a name that already exists throws instead of overwriting.
    ''' </summary>
    Protected Sub CreateBTR(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, _
                            Optional ByVal tableName As String = "")

        Dim btr As BlockTableRecord

        If tableName.Equals("") Then
            tableName = m_TypeId
        End If

        btr = WrapperCache.Instance.GetBlockTableRecord(doc, tableName)

        If btr IsNot Nothing Then
            Throw New System.Exception("BlokkTáblaRekord már létezik!")
        End If

        btr = New BlockTableRecord()
        btr.Name = WrapperCache.ConvertToSystemString(tableName)

        WrapperCache.Instance.AddToBlockTable(doc, btr)
        CreateBlockTableRecord(btr, doc)
    End Sub

    ''' <summary>
    ''' The default content is one reference to the __BLOCK_NOT_FOUND block at the origin. If that
    ''' block is missing even from the template, the new definition stays empty. Subclasses override
    ''' this to draw real geometry.
    ''' </summary>
    Protected Overridable Sub CreateBlockTableRecord(ByVal btr As BlockTableRecord, _
                                                     ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

        Dim btr1 As BlockTableRecord
        Dim extents As Point3d
        Dim blockRef As BlockReference

        DrawingManager.Instance.IsDrawing()

        ' A Nothing result triggers a single clone from the template and a second attempt.
        btr1 = WrapperCache.Instance.CreateBlockTableRecord(doc, "__BLOCK_NOT_FOUND")

        If btr1 Is Nothing Then
            'ha nincs ilyen blokk, akkor be kell szúrni az acad-ből
            WrapperCache.Instance.CloneBlockFromTemplate(doc, "__BLOCK_NOT_FOUND")
            btr1 = WrapperCache.Instance.CreateBlockTableRecord(doc, "__BLOCK_NOT_FOUND")
        End If

        If btr1 IsNot Nothing Then 'bizonyos esetekben lehet, hogy nincs ilyen elem a rajzban
            extents = New Point3d(0, 0, 0)
            blockRef = New BlockReference(extents, btr1.ObjectId)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, blockRef)
            ' The reference and the placeholder record are disposed after being added, so they are
            ' not used again here.
            blockRef.Dispose()
            btr1.Dispose()
        End If

    End Sub

#End Region

#Region "Imp"

    ''' <summary>
    ''' String.Equals compares ordinally, ignoring Option Compare Text, so the names must match
    ''' exactly in case. The base class handles its own names first.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)
        If String.Equals(name, "TypeId") Then m_TypeId = value
        If String.Equals(name, "Position") Then m_Position = value
        If String.Equals(name, "Rotation") Then m_Rotation = CDbl(value)
        If String.Equals(name, "Normal") Then m_Normal = value
    End Sub

#End Region

End Class
End Namespace
