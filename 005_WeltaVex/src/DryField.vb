' Holds the stored data of a dry panel field as read-only properties, filled through SetValue
' apart from the type id that the second constructor takes. SetValue first hands each name/value
' pair to the base class, then copies it into the private field whose property name matches
' exactly. The WrapperProperty attributes give each property a display name, category and
' description and mark it as stored. SizeNumber has no such attribute. One constructor binds the
' object to a drawing handle through the base class; the other records only a type id.
Imports System

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public MustInherit Class DryField
  Inherits WeltaVex.DryWetField

  ''' <summary>
  ''' Dry panel kinds for the pipe length; NotSet counts the length from the spacing alone.
  ''' </summary>
  Public Enum PanelTypeEnum
    NotSet = 0
  End Enum

#Region " Private variables "
  Private _area As Double
  ''' <summary>
  ''' Held as Integer, so the Integer conversion in SetValue rounds an incoming pipe length to a
  ''' whole number; PipeLength widens it back to Double.
  ''' </summary>
  Private _pipeLength As Integer
  Private _typeId As String
  Private _name As String
  Private _diameter As String
  Private _registerId As Integer
  Private _sizenumber As String
#End Region

#Region " Public Properties "
  <WeltaVex.Objects.WrapperProperty( _
    Name:="Terület", _
    Category:="Fizikai", _
    Description:="Terület", _
    Store:=True)> _
  Public ReadOnly Property Area() As Double
    Get
      Return _area
    End Get
  End Property

  <WeltaVex.Objects.WrapperProperty( _
    Name:="Átmérő [mm]", _
    Category:="Fizikai", _
    Description:="Elem átmérője", _
    Store:=True)> _
  Public ReadOnly Property Diameter() As String
    Get
      Return _diameter
    End Get
  End Property

  <WeltaVex.Objects.WrapperProperty( _
    Name:="Cső hossza", _
    Category:="Fizikai", _
    Description:="Cső hossza", _
    Store:=True)> _
  Public ReadOnly Property PipeLength() As Double
    Get
      Return _pipeLength
    End Get
  End Property

  <WeltaVex.Objects.WrapperProperty( _
    Name:="Típuskód", _
    Category:="Fizikai", _
    Description:="Elem típuskódja", _
    Store:=True)> _
  Public ReadOnly Property TypeId() As String
    Get
      Return _typeId
    End Get
  End Property

  <WeltaVex.Objects.WrapperProperty( _
    Name:="Név", _
    Category:="Egyéb", _
    Description:="Megnevezés", _
    Store:=True)> _
  Public ReadOnly Property Name() As String
    Get
      Return _name
    End Get
  End Property

  <WeltaVex.Objects.WrapperProperty( _
    Name:="Regiszterek", _
    Category:="Egyéb", _
    Description:="Regiszterek", _
    Store:=True, _
    Visible:=False)> _
  Public ReadOnly Property RegisterIndex() As Integer
    Get
      Return _registerId
    End Get
  End Property

  Public ReadOnly Property SizeNumber() As String
    Get
      Return _sizenumber
    End Get
  End Property
#End Region

  Public Sub New(ByVal handle As Handle)
    MyBase.New(handle)
  End Sub

  ''' <summary>
  ''' No handle is passed on, so the base class is built through its parameterless constructor and
  ''' only the type id is set here.
  ''' </summary>
  Public Sub New(ByVal typeId As String)
    _typeId = typeId
  End Sub

  ''' <summary>
  ''' Names are matched case-sensitively with String.Equals, and a name with no match changes
  ''' nothing here. A value that cannot convert to the field's type throws from CType after the base
  ''' class has already received it.
  ''' </summary>
  Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
    MyBase.SetValue(name, value)
    If name.Equals("Area") Then _area = CType(value, Double)
    If name.Equals("Diameter") Then _diameter = CType(value, String)
    If name.Equals("TypeId") Then _typeId = CType(value, String)
    If name.Equals("Name") Then _name = CType(value, String)
    If name.Equals("PipeLength") Then _pipeLength = CType(value, Integer)
    If name.Equals("RegisterIndex") Then _registerId = CType(value, Integer)
    If name.Equals("SizeNumber") Then _sizenumber = CType(value, String)
  End Sub

End Class
