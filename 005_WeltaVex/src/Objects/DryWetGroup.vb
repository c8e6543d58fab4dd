' Heating and cooling panel group built on PipeSystem. It stores panel parameters: family, heating
' and cooling flags, cladding material id, diameter, supply and return water temperatures for both
' modes, total and per-area powers, average surface temperatures, font size and panel type. Every
' value arrives through SetValue by name and is exposed through a read-only property. The only
' exception is Cladding, which turns the stored id into a material name through the "wallmaterial"
' table. The move, rotate, mirror and place overrides change nothing, while OnErase passes the
' erase on to every part of the group. GetFieldsByRegisterId picks out the group's DryField parts
' that belong to one register index.
Option Compare Text

Imports WeltaVex.Objects
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports WeltaVex.Database

Namespace Objects
Public Class DryWetGroup
    Inherits PipeSystem
    Implements IBackDoorUpdateable

    'Fizikai - Paraméterek

#Region "Fields"
    Private _family As Integer
    Private _heating As Boolean
    Private _cooling As Boolean
    Private _thermalFactor As Double
    ''' <summary>
    ''' Holds a record id in the "wallmaterial" table, not a name. The Cladding property looks the
    ''' name up each time it is read.
    ''' </summary>
    Private _cladding As Integer
    Private _diameter As String
    ''' <summary>
    ''' The four water temperatures are Integers, so SetValue converts a Double with VB rounding to
    ''' even. For example, 44.5 becomes 44 and 45.5 becomes 46.
    ''' </summary>
    Private _coolSupply As Integer
    Private _coolReturn As Integer
    Private _heatSupply As Integer
    Private _heatReturn As Integer
    Private _fontSize As Integer
    Private _heatingPower As Double
    Private _heatingPowerPArea As Double
    Private _coolingPower As Double
    Private _coolingPowerPArea As Double
    Private _avTempHeating As Double
    Private _avTempCooling As Double
    Private _panelType As Integer

#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal handle As Handle)
        MyBase.New(handle)
    End Sub
#End Region

#Region "Properties"
#Region "Fizikai"
    <WrapperProperty( _
        Category:="Fizikai", _
    Name:="Típuscsalád", _
    Description:="Elem Családja", _
    Store:=True)> _
    Public ReadOnly Property Family() As Integer
        Get
            Family = _family
        End Get
    End Property

    <WrapperProperty( _
        Category:="Fizikai", _
      Name:="Fűtés", _
      Description:="Fűtés", _
      Store:=True)> _
    Public ReadOnly Property Heating() As Boolean
        Get
            Heating = _heating
        End Get
    End Property

    <WrapperProperty( _
        Category:="Fizikai", _
      Name:="Hűtés", _
      Description:="Hűtés", _
      Store:=True)> _
    Public ReadOnly Property Cooling() As Boolean
        Get
            Cooling = _cooling
        End Get
    End Property

    <WrapperProperty( _
     Category:="Fizikai", _
     Name:="Burkolat hővezetési tényező", _
     Description:="Burkolat hővezetési tényező", _
     Store:=True)> _
    Public ReadOnly Property ThermalFactor() As Double
        Get
            ThermalFactor = _thermalFactor
        End Get
    End Property

    <WrapperProperty( _
     Category:="Fizikai", _
     Name:="Burkolat típusa", _
     Description:="Burkolat típusa", _
     Store:=True)> _
    Public ReadOnly Property Cladding() As String
        Get
            Dim Tbl As Database.Table
            ' When the table is not available, the getter falls through and returns Nothing.
            Tbl = Database.DatabaseManager.Instance.Item("wallmaterial")
            If Not Tbl Is Nothing Then
                ' The "id" index is filtered to the stored cladding id, so only matching material
                ' records remain in FilterDataSet.
                Dim id As Database.Table.Index = Tbl.GetIndex("id", "id")
                id.SetFilter(_cladding)
                If id.FilterDataSet.RecordCount > 0 Then
                    id.FilterDataSet.First()
                    ' The Return inside the loop ends the getter on its first pass, so only the
                    ' first matching record's name is used. That name is the value FieldByNameLang
                    ' gives for the "name" field.
                    While Not id.FilterDataSet.Eof
                        Return id.FilterDataSet.Fields.FieldByNameLang("name").Value
                    End While
                Else
                    Return Nothing
                End If
            End If
            Return Nothing
        End Get
    End Property

    <WrapperProperty( _
       Category:="Geometria", _
       Name:="Átmérő [mm]", _
       Description:="Elem átmérője", _
       Store:=True)> _
    Public ReadOnly Property Diameter() As String
        Get
            Diameter = _diameter
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
       Name:="Előremenő víz hőmérséklete (hűtés)", _
       Description:="Előremenő víz hőmérséklete (hűtés)", _
       Store:=True)> _
    Public ReadOnly Property CoolSupply() As Integer
        Get
            CoolSupply = _coolSupply
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
     Name:="Visszatérő víz hőmérséklete (hűtés)", _
     Description:="Visszatérő víz hőmérséklete (hűtés)", _
     Store:=True)> _
    Public ReadOnly Property CoolReturn() As Integer
        Get
            CoolReturn = _coolReturn
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
       Name:="Előremenő víz hőmérséklete (fűtés)", _
       Description:="Előremenő víz hőmérséklete (fűtés)", _
       Store:=True)> _
    Public ReadOnly Property HeatSupply() As Integer
        Get
            HeatSupply = _heatSupply
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
     Name:="Visszatérő víz hőmérséklete (fűtés)", _
     Description:="Visszatérő víz hőmérséklete (fűtés)", _
     Store:=True)> _
    Public ReadOnly Property HeatReturn() As Integer
        Get
            HeatReturn = _heatReturn
        End Get
    End Property

    <WrapperProperty( _
      Category:="Egyéb", _
      Name:="Betű mérete:", _
      Description:="Betű mérete:", _
      Store:=True)> _
    Public ReadOnly Property FontSize() As Integer
        Get
            FontSize = _fontSize
        End Get
    End Property

    <WrapperProperty( _
      Category:="Fizikai", _
      Name:="Fűtési teljesítmény:", _
      Description:="Fűtési teljesítmény:", _
      Store:=True)> _
    Public ReadOnly Property HeatingPower() As Double
        Get
            HeatingPower = _heatingPower
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
       Name:="Fűtési teljesítmény/terület", _
       Description:="Fűtési teljesítmény/terület", _
       Store:=True)> _
    Public ReadOnly Property HeatingPowerPArea() As Double
        Get
            HeatingPowerPArea = _heatingPowerPArea
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
       Name:="Hűtési teljesítmény", _
       Description:="Hűtési teljesítmény", _
       Store:=True)> _
    Public ReadOnly Property CoolingPower() As Double
        Get
            CoolingPower = _coolingPower
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
       Name:="Hűtési teljesítmény / terület", _
       Description:="Hűtési teljesítmény / terület", _
       Store:=True)> _
    Public ReadOnly Property CoolingPowerPArea() As Double
        Get
            CoolingPowerPArea = _coolingPowerPArea
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
      Name:="Átlagos fűtési felületi hőmérséklet", _
      Description:="Átlagos fűtési felületi hőmérséklet", _
      Store:=True)> _
    Public ReadOnly Property AvTempHeating() As Double
        Get
            AvTempHeating = _avTempHeating
        End Get
    End Property

    <WrapperProperty( _
       Category:="Fizikai", _
      Name:="Átlagos hűtési felületi hőmérséklet", _
      Description:="Átlagos hűtési felületi hőmérséklet", _
      Store:=True)> _
    Public ReadOnly Property AvTempCooling() As Double
        Get
            AvTempCooling = _avTempCooling
        End Get
    End Property

    ''' <summary>
    ''' 1 is a wall panel and 2 a Slab16 slab panel; the material list counts the pipes and
    ''' registers of the group by it.
    ''' </summary>
    <WrapperProperty( _
       Category:="Fizikai", _
      Name:="Panel típusa", _
      Description:="Panel típusa", _
      Store:=True)> _
    Public ReadOnly Property PanelType() As Integer
        Get
            PanelType = _panelType
        End Get
    End Property
#End Region
#End Region

#Region "Manipulate Object"

    ''' <summary>
    ''' Moving, rotating, mirroring or placing the group changes none of its stored state here.
    ''' </summary>
    Protected Overrides Sub Displace(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal v As Autodesk.AutoCAD.Geometry.Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

    End Sub

    Public Overrides Sub ApplyPlaceAndRotation(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
    End Sub

    Protected Overrides Sub Rotate(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal angle As Double, ByVal axis As Autodesk.AutoCAD.Geometry.Vector3d, ByVal center As Autodesk.AutoCAD.Geometry.Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

    End Sub

    Protected Overrides Sub Mirror(ByVal e As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal plane As Autodesk.AutoCAD.Geometry.Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

    End Sub
#End Region

#Region "Erase"
    Public Overrides Sub [Erase](ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        MyBase.Erase(doc)
    End Sub
#End Region

#Region "OnErase"
    ''' <summary>
    ''' The base erase runs first. Then each part that Base.Document returns for this group gets its
    ''' own OnErase call with the same document. For a DryWetField part, that detaches it from its
    ''' room.
    ''' </summary>
    Public Overrides Sub OnErase(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        MyBase.OnErase(doc)
        Using aDoc As New Base.Document(doc)
            Dim parts() As Objects.Wrapper
            parts = aDoc.GetParts(Me)

            For Each p As Objects.Wrapper In parts
                p.OnErase(doc)
            Next


        End Using
    End Sub
#End Region

#Region "Field Connection"
    ''' <summary>
    ''' The LINQ query is deferred, so ToArray must run inside the Using block. Otherwise the parts
    ''' would be enumerated after the Base.Document is disposed. Parts that are not DryField are
    ''' dropped by TryCast. The result is an empty array when no field has the given RegisterIndex.
    ''' </summary>
    Public Function GetFieldsByRegisterId(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal id As Int32) As DryField()
        Using d As New Base.Document(doc)
            Return _
                (From x As Wrapper In d.GetParts(Me.m_Handle) _
                 Let field As DryField = TryCast(x, DryField) _
                 Where field IsNot Nothing _
                 Where field.RegisterIndex = id _
                 Select field).ToArray
        End Using
    End Function

    ''' <summary>
    ''' For example, if three DryField parts have RegisterIndex 2, then calling this with id 2
    ''' returns 3.
    ''' </summary>
    Public Function GetFieldsByRegisterIdCount(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal id As Int32) As Int32
        Return GetFieldsByRegisterId(doc, id).Length
    End Function


#End Region

    ''' <summary>
    ''' Each name is checked on its own with no early exit, and the value is converted implicitly to
    ''' the field's type. A value that cannot convert, such as a non-numeric string for an Integer,
    ''' throws InvalidCastException after the base class has already stored it.
    ''' </summary>
    Public Overrides Sub SetValue(name As String, value As Object)
        MyBase.SetValue(name, value)
        If name.Equals("FontSize") Then _fontSize = value
        If name.Equals("HeatReturn") Then _heatReturn = value
        If name.Equals("HeatSupply") Then _heatSupply = value
        If name.Equals("CoolReturn") Then _coolReturn = value
        If name.Equals("CoolSupply") Then _coolSupply = value
        If name.Equals("Diameter") Then _diameter = value
        ' Expects the numeric material id. The Cladding property reads back the material name, not
        ' this number.
        If name.Equals("Cladding") Then _cladding = value
        If name.Equals("Family") Then _family = value
        If name.Equals("ThermalFactor") Then _thermalFactor = value
        If name.Equals("Cooling") Then _cooling = value
        If name.Equals("Heating") Then _heating = value
        If name.Equals("HeatingPower") Then _heatingPower = value
        If name.Equals("HeatingPowerPArea") Then _heatingPowerPArea = value
        If name.Equals("CoolingPower") Then _coolingPower = value
        If name.Equals("CoolingPowerPArea") Then _coolingPowerPArea = value
        If name.Equals("AvTempHeating") Then _avTempHeating = value
        If name.Equals("AvTempCooling") Then _avTempCooling = value
        ' The property documentation says 1 is a wall panel and 2 a Slab16 slab panel. SetValue
        ' itself accepts any Integer.
        If name.Equals("PanelType") Then _panelType = value
    End Sub

End Class
End Namespace
