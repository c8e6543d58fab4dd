' Panel group that adds an ordered list of Circuit objects and a stored area to DryWetGroup. The
' list is rebuilt through the list back-door interface: Clear("Circuits") empties it, then each
' AddItem("Circuits", …) appends one entry. The indexed Circuits property, tied to CircuitCount by
' its WrapperObjectList attribute, returns Nothing outside the list range. The three description
' arrays map each circuit to text in list order.
Option Compare Text

Imports WeltaVex.Objects
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports WeltaVex.Base
Imports WeltaVex.Database

Namespace Objects
Public Class WetGroup
    Inherits DryWetGroup
    Implements IListBackDoorUpdateable, IBackDoorUpdateable

#Region "Fields"
    ''' <summary>
    ''' List order is load order. The same index is used by Circuits, RemoveCircuit and
    ''' ModifyCircuit.
    ''' </summary>
    Private _circuits As New List(Of Circuit)
    Private _area As Double
#End Region

#Region "Constructor"
    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub
#End Region

#Region "Properties"
#Region "Fizikai"
    Public ReadOnly Property CircuitCount() As Integer
        Get
            CircuitCount = _circuits.Count
        End Get
    End Property


    <WrapperProperty( _
    Category:="Fizikai", _
   Name:="Terület", _
   Description:="Terület")> _
    Public ReadOnly Property CalcArea() As Double
        Get
            CalcArea = _area
        End Get
    End Property

    <WrapperProperty( _
    Category:="Fizikai", _
   Name:="Körök", _
   Description:="Körök", _
   Store:=False)> _
    Public ReadOnly Property CircuitsDetails() As String()
        Get
            ' Gives one string per circuit, in the same order as the list.
            CircuitsDetails = _circuits.Select(Function(x) x.GetDescription).ToArray
        End Get
    End Property

    <WrapperProperty( _
    Category:="Fizikai", _
   Name:="Körök", _
   Description:="Körök", _
   Store:=False)> _
    Public ReadOnly Property CircuitsDetails2() As String()
        Get
            CircuitsDetails2 = _circuits.Select(Function(x) x.GetDescription2).ToArray
        End Get
    End Property

    Public ReadOnly Property CircuitsDetailsShort() As String()
        Get
            CircuitsDetailsShort = _circuits.Select(Function(x) x.GetDescriptionShort).ToArray
        End Get
    End Property
#End Region

#End Region

#Region "Get / Set"
    <WrapperObjectList("CircuitCount")> _
    Default Public ReadOnly Property Circuits(ByVal idx As Integer) As Circuit
        Get
            ' For example, with 3 circuits, idx 0 to 2 returns a circuit, while idx -1 or 3
            ' returns Nothing instead of throwing.
            If -1 < idx And idx < _circuits.Count Then
                Circuits = _circuits.Item(idx)
            Else
                Circuits = Nothing
            End If
        End Get
    End Property

#End Region

#Region "Addm Mod, Remv"
    Public Sub AddCircuit(ByVal circuit As Circuit)
        _circuits.Add(circuit)
    End Sub

    ''' <summary>
    ''' Unlike the Circuits getter, RemoveAt and the indexer in ModifyCircuit throw
    ''' ArgumentOutOfRangeException for an index outside 0 to Count-1.
    ''' </summary>
    Public Sub RemoveCircuit(ByVal idx As Integer)
        _circuits.RemoveAt(idx)
    End Sub


    Public Sub ModifyCircuit(ByVal idx As Integer, ByVal circuit As Circuit)
        _circuits.Item(idx) = circuit
    End Sub
#End Region

#Region "Backdoor"
    Protected Overridable Overloads Sub AddItem(ByVal name As String, ByVal item As Object)
        MyBase.AddItem(name, item)
        If name = "Circuits" Then
            ' TryCast gives Nothing for an item that is not a Circuit, and that Nothing is still
            ' appended, so each call adds exactly one entry.
            _circuits.Add(TryCast(item, Circuit))
        End If
    End Sub

    Private Sub IListBackDoorUpdateable_AddItem(ByVal name As String, ByVal item As Object) Implements IListBackDoorUpdateable.AddItem
        ' MyClass binds to this class's AddItem even if a subclass overrides it.
        MyClass.AddItem(name, item)
    End Sub

#End Region

    Public Overrides Sub SetValue(name As String, value As Object)
        MyBase.SetValue(name, value)
        ' The area is only stored here. CalcArea returns this value as given and does not measure
        ' any geometry.
        If name.Equals("CalcArea") Then _area = value
    End Sub

    Private Sub IListBackDoorUpdateable_Clear(ByVal name As String) Implements Objects.IListBackDoorUpdateable.Clear
        ' Must run before the AddItem calls for "Circuits". Otherwise a reload would append to the
        ' old list.
        MyBase.Clear(name)
        If name = "Circuits" Then
            _circuits.Clear()
        End If
    End Sub

End Class
End Namespace
