' Abstract base for field elements that link to a room through a stored handle and carry a heating
' and a cooling power. The room number and name are not stored: each read resolves the handle
' through WrapperCache inside a StartCache/EndCache pair, and gives an empty string when the
' handle does not resolve to a Room. SetValue restores the handle and the powers by name. Correct
' drops a link whose room has vanished, and OnErase asks the linked room to remove this element
' through EraseCooler. The rotate, mirror and displace overrides apply the matching matrix to the
' entity held in the entity field.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports WeltaVex.Objects

Partial Public MustInherit Class DryWetField
    Inherits Objects.Wrapper
    Implements Objects.IBackDoorUpdateable


#Region "Field Definitions"
    ''' <summary>
    ''' Handle of the linked room. A zero Value means no room: Correct and OnErase test Value as a
    ''' Boolean, so 0 is False and any other value is True.
    ''' </summary>
    Protected _room As Handle
    ''' <summary>
    ''' May hold NaN. The CoolingPower and HeatingPower getters report NaN as 0.
    ''' </summary>
    Protected _coolingPower As Double
    Protected _heatingPower As Double
    Protected entity As Autodesk.AutoCAD.DatabaseServices.Entity
#End Region

#Region "Consturor"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal handle As Handle)
        MyBase.New(handle)
    End Sub
#End Region

#Region "Properties"

    <WrapperProperty( _
        Store:=False, Visible:=False)> _
    Default Public ReadOnly Property RoomNumber(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As String
        Get
            ' Every StartCache is matched by an EndCache. The Finally block makes sure EndCache
            ' runs even when Retrieve throws.
            Objects.WrapperCache.Instance.StartCache(doc)
            Try
                ' TryCast gives Nothing when the handle resolves to something other than a Room,
                ' so that case also yields an empty room number.
                Dim r As Objects.Room = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, Room, False), Objects.Room)
                If Not r Is Nothing Then
                    RoomNumber = r.RoomNumber
                Else
                    RoomNumber = ""
                End If
            Finally
                Objects.WrapperCache.Instance.EndCache(doc)
            End Try
        End Get
    End Property

    <WrapperProperty( _
        Category:="Helyiség", _
        Name:="Helyiség szám", _
        Description:="Helyiség szám", _
        Store:=False)> _
    Public ReadOnly Property CurrentDrawingRoomNumber() As String
        Get
            ' Resolves against whichever document DrawingManager currently reports, not a document
            ' chosen by the caller.
            CurrentDrawingRoomNumber = RoomNumber(Drawing.DrawingManager.Instance.Document)
        End Get
    End Property


    <WrapperProperty( _
        Category:="Fizikai", _
         Name:="Hűtési teljesítmény", _
         Description:="Hűtési teljesítmény", _
         Store:=True)> _
    Public ReadOnly Property CoolingPower() As Double
        Get
            ' NaN is the only value replaced. For example, a stored NaN reads as 0, while a stored
            ' 1250.5 reads back unchanged.
            If Double.IsNaN(_coolingPower) Then
                CoolingPower = 0
            Else
                CoolingPower = _coolingPower
            End If
        End Get
    End Property

    <WrapperProperty( _
        Category:="Fizikai", _
         Name:="Fűtési teljesítmény:", _
         Description:="Fűtési teljesítmény:", _
         Store:=True)> _
    Public ReadOnly Property HeatingPower() As Double
        Get
            If Double.IsNaN(_heatingPower) Then
                HeatingPower = 0
            Else
                HeatingPower = _heatingPower
            End If
        End Get
    End Property


    <WrapperProperty( _
        Visible:=False)> _
    Public ReadOnly Property Room() As Handle
        Get
            Room = _room
        End Get
    End Property

    <WrapperProperty( _
        Category:="Helyiség", _
        Name:="Helyiség név", _
        Description:="Helyiség név", _
        Store:=False)> _
    Public ReadOnly Property CurrentDrawingRoomName() As String
        Get
            CurrentDrawingRoomName = RoomName(Drawing.DrawingManager.Instance.Document)
        End Get
    End Property

    ''' <summary>
    ''' Works like RoomNumber: resolves the handle in the given document's cache and returns an
    ''' empty string when no Room is found.
    ''' </summary>
    Public ReadOnly Property RoomName(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As String
        Get
            Objects.WrapperCache.Instance.StartCache(doc)
            Dim r As Objects.Room = Objects.WrapperCache.Instance.Retrieve(doc, Room, False)
            If Not r Is Nothing Then
                RoomName = r.RoomName
            Else
                RoomName = ""
            End If
            Objects.WrapperCache.Instance.EndCache(doc)
        End Get
    End Property

#End Region

#Region "Manipulate Object"

    Protected Overrides Sub Rotate(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal angle As Double, ByVal axis As Autodesk.AutoCAD.Geometry.Vector3d, ByVal center As Autodesk.AutoCAD.Geometry.Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        entity.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(angle, axis, center))
    End Sub

    Protected Overrides Sub Mirror(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal plane As Autodesk.AutoCAD.Geometry.Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        entity.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Mirroring(plane))
    End Sub

    Protected Overrides Sub Displace(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal v As Autodesk.AutoCAD.Geometry.Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        entity.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(v))
    End Sub


    Overrides Sub ApplyPlaceAndRotation(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

    End Sub
#End Region

#Region "Member functions"

    ''' <summary>
    ''' Only records the room's handle. Nothing is registered on the Room side here. Correct calls
    ''' this with the room it has just resolved.
    ''' </summary>
    Public Overridable Sub AddToRoom(ByVal r As Objects.Room)
        _room = r.Handle
    End Sub

    ''' <summary>
    ''' The room link and the powers as stored and as the wall-heating form sets them.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        ' The base class stores the value first, then the local fields are set. String.Equals is
        ' ordinal, so unlike the = operator under Option Compare Text, these names must match case
        ' exactly.
        MyBase.SetValue(name, value)
        ' CLng converts the incoming value. Correct passes 0 here, which gives Handle(0) and so
        ' clears the room link.
        If name.Equals("Room") Then _room = New Handle(CLng(value))
        If name.Equals("HeatingPower") Then _heatingPower = CDbl(value)
        If name.Equals("CoolingPower") Then _coolingPower = CDbl(value)
    End Sub
#End Region

#Region "Correct"
    Public Overrides Sub Correct(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        MyBase.Correct(doc)
        ' Only a nonzero handle is checked. When the room still resolves, the link is re-stored.
        ' When it does not, the link is reset to 0 and the change is reported through Modified.
        If Room.Value Then
            Dim r As Objects.Room = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, Room, False), Objects.Room)

            ' 8-as híba kezelése.

            If Not r Is Nothing Then
                AddToRoom(r)
            Else

                SetValue("Room", 0)
                Modified(doc)

            End If
        End If
    End Sub
#End Region

    Public Overrides Sub [Erase](ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        MyBase.Erase(doc)


    End Sub

#Region "OnErase"
    Public Overrides Sub OnErase(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        MyBase.OnErase(doc)

        ' Same zero test as in Correct. An unlinked field skips the cache entirely. A linked one
        ' asks its room to remove this element while the cache is open.
        If _room.Value Then
            Objects.WrapperCache.Instance.StartCache(doc)
            Dim r As Objects.Room
            r = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, _room, False), Objects.Room)
            If Not r Is Nothing Then
                r.EraseCooler(Me, doc)
            End If
            Objects.WrapperCache.Instance.EndCache(doc)
        End If
    End Sub
#End Region

End Class
