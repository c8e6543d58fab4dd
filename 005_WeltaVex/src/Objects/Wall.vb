' Wrapper classes for walls, edges and pipe-system equipment, each keeping its values in private
' fields. Values arrive as name/value pairs through SetValue: every override passes the pair to
' its base class first, then stores it if the name is one of its own. Equipment.Init builds one
' EquipmentConnection per connection from index-suffixed dataset fields and adds them to the
' inherited connection list in index order. Room-dependent properties turn the stored Room handle
' into a Room through WrapperCache, opening and closing a cache session around each lookup. Wall
' keeps an opening list that callers empty with Clear and refill with AddItem.
Option Compare Text

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows

Imports System.Collections.Generic

Namespace Objects

  ''' <summary>
  ''' A wall edge whose read-only properties are set only through SetValue and whose openings are
  ''' managed through the list-update interface.
  ''' </summary>
  Public Class Wall
    Inherits Edge
    Implements IListBackDoorUpdateable

#Region "Properties"

    Private m_LaminatedU As Double
    <WrapperPropertyAttribute()>
    Public ReadOnly Property LaminatedU() As Double
      Get
        Return m_LaminatedU
      End Get
    End Property

    Private m_LaminatedName As String
    <WrapperPropertyAttribute()>
    Public ReadOnly Property LaminatedName() As String
      Get
        Return m_LaminatedName
      End Get
    End Property

    Private m_Siting As Integer
    <WrapperPropertyAttribute()>
    Public ReadOnly Property Siting() As Integer
      Get
        Return m_Siting
      End Get
    End Property

    Private m_WallType As Integer
    <WrapperPropertyAttribute()>
    Public ReadOnly Property WallType() As Integer
      Get
        Return m_WallType
      End Get
    End Property
    Private m_Inner As Boolean
    <WrapperPropertyAttribute()>
    Public ReadOnly Property Inner() As Boolean
      Get
        Return m_Inner
      End Get
    End Property
    Private m_BesideTemperature As String
    <WrapperPropertyAttribute()>
    Public ReadOnly Property BesideTemperature() As String
      Get
        Return m_BesideTemperature
      End Get
    End Property
    Private m_FloorLevel As Double
    <WrapperPropertyAttribute()>
    Public ReadOnly Property FloorLevel() As Double
      Get
        Return m_FloorLevel
      End Get
    End Property
    Private m_FloorLevel_ As Boolean
    <WrapperPropertyAttribute()>
    Public ReadOnly Property FloorLevel_() As Boolean
      Get
        Return m_FloorLevel_
      End Get
    End Property
    Private m_Inclination As Integer
    <WrapperPropertyAttribute()>
    Public ReadOnly Property Inclination() As Integer
      Get
        Return m_Inclination
      End Get
    End Property

    Private m_Openings As New List(Of Opening)
    Public ReadOnly Property OpeningCount() As Integer
      Get
        Return m_Openings.Count
      End Get
    End Property
    ''' <summary>
    ''' The attribute names OpeningCount as the count for this indexed list, so renaming that
    ''' property means updating this string too.
    ''' </summary>
    <WrapperObjectListAttribute("OpeningCount")> _
    Default Public ReadOnly Property Openings(ByVal idx As Integer) As Opening
      Get
        Return m_Openings(idx)
      End Get
    End Property

#End Region

#Region "Interface"
    Public ReadOnly Property Length() As Double
      Get
        ' An arc whose start and end angles are equal has length 0. Otherwise the length is radius
        ' times the counterclockwise angle span, adding a full turn when the end angle is smaller
        ' than the start angle. For example, radius 2 with angles 0.5 and 2.0 gives 2 × 1.5 = 3.
        If Arc And Not (StartAngle = EndAngle) Then
          Dim span As Double = EndAngle - StartAngle
          ' A negative span means the arc wraps past angle zero, e.g. start 5.0 and end 1.0 give
          ' -4.0 + 2π ≈ 2.283 radians.
          If span < 0 Then span += 2 * Math.PI
          Return Radius * span
        ElseIf Not Arc Then
          ' A straight wall uses the chord distance between its endpoints, whatever the angle
          ' fields hold.
          Return StartPoint.DistanceTo(EndPoint)
        End If
        ' Reached only for an arc whose start and end angles are equal.
        Return 0
      End Get
    End Property
#End Region

#Region "Wrapper"

    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
      MyBase.New(aOwner, aIndex)
    End Sub

    ''' <summary>
    ''' The base class stores its own fields first. Names are matched with String.Equals, which
    ''' compares ordinally and is case-sensitive even under Option Compare Text. Unknown names are
    ''' ignored here, and a value that CType cannot convert raises InvalidCastException.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("LaminatedU") Then
        m_LaminatedU = CType(value, Double)
      End If
      If name.Equals("LaminatedName") Then
        m_LaminatedName = CType(value, String)
      End If
      If name.Equals("Siting") Then
        m_Siting = CType(value, Integer)
      End If
      If name.Equals("WallType") Then
        m_WallType = CType(value, Integer)
      End If
      If name.Equals("Inner") Then
        m_Inner = CType(value, Boolean)
      End If
      If name.Equals("BesideTemperature") Then
        m_BesideTemperature = CType(value, String)
      End If
      If name.Equals("FloorLevel") Then
        m_FloorLevel = CType(value, Double)
      End If
      If name.Equals("FloorLevel_") Then
        m_FloorLevel_ = CType(value, Boolean)
      End If
      If name.Equals("Inclination") Then
        m_Inclination = CType(value, Integer)
      End If
    End Sub
#End Region

    Public Sub AddItem(ByVal name As String, ByVal item As Object) Implements IListBackDoorUpdateable.AddItem
      ' An item that is not an Opening is added as Nothing and still counts in OpeningCount. The
      ' name argument is ignored, since the wall has only one list.
      m_Openings.Add(TryCast(item, Opening))
    End Sub

    Public Sub Clear(ByVal name As String) Implements IListBackDoorUpdateable.Clear
      ' Used with AddItem to rebuild the opening list from scratch.
      m_Openings.Clear()
    End Sub
  End Class

  ''' <summary>
  ''' An edge with no values of its own. SetValue only forwards to Edge, and the list-update methods
  ''' discard whatever they are given.
  ''' </summary>
  Public Class WEdge
    Inherits Edge
    Implements IListBackDoorUpdateable

    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
      MyBase.New(aOwner, aIndex)
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
    End Sub

    Public Sub AddItem(ByVal name As String, ByVal item As Object) Implements IListBackDoorUpdateable.AddItem

    End Sub

    Public Sub Clear(ByVal name As String) Implements IListBackDoorUpdateable.Clear

    End Sub
  End Class

  ''' <summary>
  ''' A fitting that adds a material code and a system code to EQFitting's values and is stored
  ''' under its own table name.
  ''' </summary>
  Public Class CPress
    Inherits EQFitting

    Private m_Material As Integer
    <WrapperPropertyAttribute(Category:="Egyéb", Name:="Anyag", Description:="Idom anyaga", Domain:="Material")>
    Public ReadOnly Property Material() As Integer
      Get
        Return m_Material
      End Get
    End Property
    Private m_System As Integer
    <WrapperPropertyAttribute(Category:="Egyéb", Name:="Rendszer", Description:="Elem Rendszere", Domain:="System")>
    Public ReadOnly Property System() As Integer
      Get
        Return m_System
      End Get
    End Property

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal h As Handle)
      MyBase.New(h)
    End Sub

    Public Overrides ReadOnly Property TableName() As String
      Get
        Return "CPress"
      End Get
    End Property
    Public Overrides Sub SetValue(name As String, value As Object)
      MyBase.SetValue(name, value)
      ' The shared String.Equals overload is also ordinal and case-sensitive, so it behaves like
      ' the instance call below.
      If String.Equals(name, "Material") Then
        m_Material = CType(value, Integer)
      End If
      If name.Equals("System") Then
        m_System = CType(value, Integer)
      End If
    End Sub
  End Class
  ''' <summary>
  ''' A connection-equivalent object that keeps an equivalence value and supplies its own
  ''' post-drawing form.
  ''' </summary>
  Public Class EndPoint
    Inherits ConnectionEQ

    ''' <summary>
    ''' Written only by SetValue. No member here reads it.
    ''' </summary>
    Private m_Equivalence As Double

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal h As Handle)
      MyBase.New(h)
    End Sub
    Public Overrides ReadOnly Property TableName() As String
      Get
        Return "EndPoint"
      End Get
    End Property

    Public Overrides Sub SetValue(name As String, value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("Equivalence") Then
        m_Equivalence = CType(value, Double)
      End If
    End Sub
    ''' <summary>
    ''' Returns a new form instance on each access, so callers do not share state between calls.
    ''' </summary>
    Public Overrides ReadOnly Property PostDraving() As Drawing.PostDrawingIntf
      Get
        Return New EndPointPDForm()
      End Get
    End Property
  End Class
  ''' <summary>
  ''' Equipment with a resistance factor and a fitting-type code, loaded from the catalogue dataset
  ''' or set later through SetValue.
  ''' </summary>
  Public Class EQFitting
    Inherits Equipment

    Private m_KFactor As Double
    <WrapperPropertyAttribute(Category:="Fizikai", Name:="Zeta", Description:="Idom Zeta értéke")>
    Public ReadOnly Property KFactor() As Double
      Get
        Return m_KFactor
      End Get
    End Property
    Private m_EQFittingType As Integer
    <WrapperPropertyAttribute(Category:="Fizikai", Visible:=False)>
    Public ReadOnly Property EQFittingType() As Integer
      Get
        Return m_EQFittingType
      End Get
    End Property

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal h As Handle)
      MyBase.New(h)
    End Sub

    Public Overrides ReadOnly Property TableName() As String
      Get
        Return "EQFitting"
      End Get
    End Property
    ''' <summary>
    ''' Equipment loading runs first. The two fields here are optional: when the dataset has no such
    ''' field, the value keeps its current content (0 for a new object).
    ''' </summary>
    Protected Overrides Sub Init(ds As WeltaVex.Database.Table.Index.IndexDataSet)
      MyBase.Init(ds)
      Dim f As Database.Field = ds.Fields.FieldByName("kfactor")
      If Not (f Is Nothing) Then
        m_KFactor = CType(f.Value, Double)
      End If
      f = ds.Fields.FieldByName("eqfittingtype")
      If Not (f Is Nothing) Then
        m_EQFittingType = CType(f.Value, Integer)
      End If
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("KFactor") Then
        m_KFactor = CType(value, Double)
      End If
      If name.Equals("EQFittingType") Then
        m_EQFittingType = CType(value, Integer)
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Equipment carries flow-equivalent factors, a Room handle and a list of connections built from
  ''' catalogue data.
  ''' </summary>
  Public Class Equipment
    Inherits NonPipe

    Private m_ConnectionCount As Integer
    Private m_NFactor As Double
    <WrapperPropertyAttribute(Category:="Fizikai", Name:="Vizes csapoló egyenérték", Description:="Vizes csapoló egyenérték")>
    Public ReadOnly Property NFactorW() As Double
      Get
        Return m_NFactorW
      End Get
    End Property
    <WrapperPropertyAttribute(Category:="Fizikai", Name:="Csapoló egyenérték", Description:="Berendezés csapoló egyenértéke")>
    Public ReadOnly Property NFactor() As Double
      Get
        Return m_NFactor
      End Get
    End Property

    Private m_NFactorW As Double
    Private m_Room As Handle

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal h As Handle)
      MyBase.New(h)
    End Sub

    Protected Overrides Sub Init(ByVal ds As WeltaVex.Database.Table.Index.IndexDataSet)
      ' Family and connection count are read without null checks, so the dataset must contain both
      ' fields.
      m_Family = ds.Fields.FieldByName("family").Value
      m_ConnectionCount = ds.Fields.FieldByName("connectioncount").Value
      ' Any failure, such as a missing field or a value that won't convert, leaves the factor at 0
      ' instead of stopping the load.
      Try
        m_NFactor = ds.Fields.FieldByName("nfactor").Value
      Catch ex As Exception
        m_NFactor = 0
      End Try
      Try
        m_NFactorW = ds.Fields.FieldByName("nfactorwater").Value
      Catch ex As Exception
        m_NFactorW = 0
      End Try
      ' Each connection reads fields named with its index as suffix, e.g. a count of 3 reads
      ' diameter0, diameter1 and diameter2. The connection created at index i is therefore the
      ' i-th entry added to the list.
      For i As Integer = 0 To m_ConnectionCount - 1
        Dim ec As New EquipmentConnection(Me, i)
        Dim df As Database.Field = ds.Fields.FieldByName("diameter" & i)

        Dim d As Object = df.Value
        If Not (d Is Nothing) Then ec.Diameter = d.ToString
        Dim cf As Database.Field = ds.Fields.FieldByName("connectivity" & i)
        Dim c As Object = cf.Value
        ' A missing connectivity value is stored as -1.
        If Not (c Is Nothing) Then
          ec.ConnectionType = CType(c, Integer)
        Else
          ec.ConnectionType = -1
        End If
        Dim sys As Object = ds.Fields.FieldByName("sys" & i).Value
        If Not (sys Is Nothing) Then
          ec.SetValue("System", CType(sys, Integer))
        Else
          ec.SetValue("System", -1)
        End If
        ' When a multi-system list exists, the single system is set to -1 after the sys value has
        ' been applied. The accepted list then takes its place, so these two steps must stay in
        ' this order.
        Dim msysf As Database.Field = ds.Fields.FieldByName("msys" & i)
        If Not (msysf Is Nothing) AndAlso Not (msysf.Value Is Nothing) Then
          ec.SetValue("System", -1)
          ec.SetValue("AcceptedSystems", CType(msysf.Value, String))
        Else
          ec.SetValue("AcceptedSystems", "")
        End If
        Dim mdf As Database.Field = ds.Fields.FieldByName("md" & i)
        If Not (mdf Is Nothing) AndAlso Not (mdf.Value Is Nothing) Then
          ec.SetValue("AcceptedSizes", CType(mdf.Value, String))
        End If
        ' These flags, pressure values and the coordinates below are converted without null
        ' checks, so their fields must hold values for every index.
        ec.SetValue("IsEndPoint", CType(ds.Fields.FieldByName("isendpoint" & i).Value, Boolean))
        ec.SetValue("IsPublicConnection", CType(ds.Fields.FieldByName("ispublicconnection" & i).Value, Boolean))
        ec.SetValue("Pressure", CType(ds.Fields.FieldByName("pressure" & i).Value, Double))
        ec.SetValue("PressureBaseConnection", CType(ds.Fields.FieldByName("pressurebaseconnection" & i).Value, Integer))

        ec.Point = New Geometry.Point3d(CType(ds.Fields.FieldByName("x" & i).Value, Double), CType(ds.Fields.FieldByName("y" & i).Value, Double), CType(ds.Fields.FieldByName("z" & i).Value, Double))

        ec.Vector = New Geometry.Vector3d(CType(ds.Fields.FieldByName("vx" & i).Value, Double), CType(ds.Fields.FieldByName("vy" & i).Value, Double), CType(ds.Fields.FieldByName("vz" & i).Value, Double))


        m_Connections.Add(CType(ec, PipeSystemConnection))
      Next
    End Sub

    Protected Overrides Sub AddItem(ByVal name As String, ByVal item As Object)
      ' A non-EquipmentConnection item becomes Nothing through TryCast and is still added to the
      ' list.
      m_Connections.Add(CType(TryCast(item, EquipmentConnection), PipeSystemConnection))
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("Room") Then
        ' The value is converted with CLng into a Handle. A value of 0 means no room, as tested in
        ' Correct.
        m_Room = New Handle(CLng(value))
      End If
      If name.Equals("NFactor") Then
        m_NFactor = CType(value, Double)
      End If
      If name.Equals("NFactorW") Then
        m_NFactorW = CType(value, Double)
      End If
    End Sub

    Public Overrides ReadOnly Property TableName() As String
      Get
        Return "Equipment"
      End Get
    End Property
    <WrapperPropertyAttribute(Category:="Helyiség", Name:="Helyiség szám", Description:="Helyiség szám", Store:=False)>
    Public ReadOnly Property RoomNumber() As String
      Get
        ' The Finally block ensures EndCache runs for every StartCache, even if the lookup throws.
        ' An unset handle or one that doesn't resolve to a Room gives an empty string.
        WrapperCache.Instance.StartCache(Drawing.DrawingManager.Instance.Document)
        Try
          Dim r As Room = TryCast(WrapperCache.Instance.Retrieve(Drawing.DrawingManager.Instance.Document, Me.Room, False), Room)
          If Not (r Is Nothing) Then
            Return r.RoomNumber
          End If
          Return ""
        Finally
          WrapperCache.Instance.EndCache(Drawing.DrawingManager.Instance.Document)
        End Try
      End Get
    End Property
    <WrapperPropertyAttribute(Category:="Helyiség", Name:="Helyiség név", Description:="Helyiség név", Store:=False)>
    Public ReadOnly Property RoomName() As String
      Get
        WrapperCache.Instance.StartCache(Drawing.DrawingManager.Instance.Document)
        Try
          Dim r As Room = TryCast(WrapperCache.Instance.Retrieve(Drawing.DrawingManager.Instance.Document, Me.Room, False), Room)
          If Not (r Is Nothing) Then
            Return r.RoomName
          End If
          Return ""
        Finally
          WrapperCache.Instance.EndCache(Drawing.DrawingManager.Instance.Document)
        End Try
      End Get
    End Property
    <WrapperPropertyAttribute(Visible:=False)>
    Public ReadOnly Property Room() As Handle
      Get
        Return m_Room
      End Get
    End Property
    ''' <summary>
    ''' Falls back to 20 when the handle doesn't resolve to a Room.
    ''' </summary>
    <WrapperPropertyAttribute(Visible:=False, Store:=False)>
    Public ReadOnly Property RoomTemperature() As Double
      Get
        WrapperCache.Instance.StartCache(Drawing.DrawingManager.Instance.Document)
        Try
          Dim r As Room = TryCast(WrapperCache.Instance.Retrieve(Drawing.DrawingManager.Instance.Document, Me.Room, False), Room)
          If Not (r Is Nothing) Then
            Return r.Temperature
          End If
          Return 20
        Finally
          WrapperCache.Instance.EndCache(Drawing.DrawingManager.Instance.Document)
        End Try
      End Get
    End Property

    ''' <summary>
    ''' EquipmentConnection.GetPlanPoint uses this value to filter the catalogue for non-radiator
    ''' equipment.
    ''' </summary>
    Public ReadOnly Property MainTypeId() As String
      Get
        Return Me.TypeId
      End Get
    End Property

    ''' <summary>
    ''' When a linked room still exists, the AddToRoom hook runs. When it doesn't, the link is reset
    ''' to 0 and the object is marked modified so the cleared link is kept.
    ''' </summary>
    Public Overrides Sub Correct(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      MyBase.Correct(doc)
      If Not (Me.Room.Value = 0) Then
        Dim r As Room = TryCast(WrapperCache.Instance.Retrieve(doc, Me.Room, False), Room)
        If Not (r Is Nothing) Then
          AddToRoom(r, doc)
        Else
          Me.SetValue("Room", 0)
          Modified(doc)
        End If
      End If
    End Sub

    Public Overrides Sub [Erase](ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      MyBase.Erase(doc)
    End Sub

    ''' <summary>
    ''' Does nothing here. Derived classes override it to react to being placed in a room.
    ''' </summary>
    Protected Overridable Sub AddToRoom(ByVal r As Room, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

    End Sub
  End Class

  ''' <summary>
  ''' A connection point of an Equipment, holding system, end-point, public-connection and pressure
  ''' values set by the owner's Init or through SetValue.
  ''' </summary>
  Public Class EquipmentConnection
    Inherits PipeSystemConnection

    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
      MyBase.New(aOwner, aIndex)
    End Sub

    ''' <summary>
    ''' The Owner must be an Equipment. Otherwise TryCast gives Nothing and reading TableName fails.
    ''' The catalogue table has the owner's lowercased table name and is filtered on typeid, using
    ''' the fixed key "R1" for radiators and the owner's MainTypeId for anything else.
    ''' </summary>
    Public Function GetPlanPoint() As Geometry.Point3d
      Dim p As Equipment = TryCast(Owner, Equipment)
      Dim idx As WeltaVex.Database.Table.Index
      Dim t As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance(p.TableName.ToLower)
      idx = t.GetIndex("typeid", "typeid")
      If p.TableName.ToLower = "radiator" Then
        idx.SetFilter("R1")
      Else
        idx.SetFilter(p.MainTypeId)
      End If
      Dim planX As Double
      ' Connection index 2 reads planx2 and plany2, and a missing value counts as 0. Values pass
      ' through Integer, so fractional offsets are rounded before becoming Double, and Z is always
      ' 0.
      If Not (idx.FilterDataSet.Fields.FieldByName("planx" & Me.Index.ToString).Value Is Nothing) Then
        planX = CType(idx.FilterDataSet.Fields.FieldByName("planx" & Me.Index.ToString).Value, Integer)
      Else
        planX = 0
      End If
      Dim planY As Double
      If Not (idx.FilterDataSet.Fields.FieldByName("plany" & Me.Index.ToString).Value Is Nothing) Then
        planY = CType(idx.FilterDataSet.Fields.FieldByName("plany" & Me.Index.ToString).Value, Integer)
      Else
        planY = 0
      End If
      GetPlanPoint = New Geometry.Point3d(planX, planY, 0)
    End Function

    Public Overrides Function GetDescription() As String
      ' Appends this connection's system, looked up in the "system" domain, to the base
      ' description.
      Return MyBase.GetDescription & ", " & FormSupport.GetValueOfDomain("system", Me.System, "", "")
    End Function

    Private m_System As Integer
    <WrapperPropertyAttribute()>
    Public ReadOnly Property System() As Integer
      Get
        Return m_System
      End Get
    End Property
    Private m_IsEndPoint As Boolean
    <WrapperPropertyAttribute()>
    Public ReadOnly Property IsEndPoint() As Boolean
      Get
        Return m_IsEndPoint
      End Get
    End Property
    Private m_IsPublicConnection As Boolean
    <WrapperPropertyAttribute()>
    Public ReadOnly Property IsPublicConnection() As Boolean
      Get
        Return m_IsPublicConnection
      End Get
    End Property
    Private m_Pressure As Double
    <WrapperPropertyAttribute()>
    Public ReadOnly Property Pressure() As Double
      Get
        Return m_Pressure
      End Get
    End Property
    Private m_PressureBaseConnection As Integer
    <WrapperPropertyAttribute()>
    Public ReadOnly Property PressureBaseConnection() As Integer
      Get
        Return m_PressureBaseConnection
      End Get
    End Property

    ''' <summary>
    ''' Passes the pair to PipeSystemConnection first, then keeps only the five names below. Other
    ''' names, such as AcceptedSystems, are left to the base class.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("System") Then
        m_System = CType(value, Integer)
      End If
      If name.Equals("IsEndPoint") Then
        m_IsEndPoint = CType(value, Boolean)
      End If
      If name.Equals("IsPublicConnection") Then
        m_IsPublicConnection = CType(value, Boolean)
      End If
      If name.Equals("Pressure") Then
        m_Pressure = CType(value, Double)
      End If
      If name.Equals("PressureBaseConnection") Then
        m_PressureBaseConnection = CType(value, Integer)
      End If
    End Sub
  End Class
End Namespace
