Imports WeltaVex.Drawing
Imports WeltaVex.Database
Imports System.Runtime.InteropServices
Imports WeltaVex.Objects.Calculations

Namespace Objects
Partial Public Class FloorHeatingManifold
    Inherits EQFitting

#Region " Constructors "
    ''' <summary>
    ''' Creates a manifold with no valves and the field defaults below.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Passes the AutoCAD handle straight to the EQFitting constructor; the fields here still start
    ''' at their defaults.
    ''' </summary>
    Public Sub New(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
        MyBase.New(h)
    End Sub
#End Region

#Region " Private members "
    ''' <summary>
    ''' These three fields hold -1 until SetValue supplies a value.
    ''' </summary>
    Private m_FHMixing As Integer = -1
    Private m_FHMBox As Integer = -1
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so ValveCount, ValvePositions, the indexer and
    ''' HeatingPower all work when there are no valves. The list order is the index order the
    ''' indexer uses.
    ''' </summary>
    Private m_Valves As New List(Of ValvePosition)
    Private m_SumPower As Double = -1
    ''' <summary>
    ''' Neither pressure drop has an initializer, so both read 0 until a value is assigned.
    ''' </summary>
    Private m_PressureDrop1 As Double
    Private m_PressureDrop2 As Double
    Private m_Pressure As Double = 0.0
    Private m_Flow As Double = 0.0
    Private m_CoolingJust As Boolean = False
#End Region

#Region " Public properties "
    ''' <summary>
    ''' Fixed name this type reports to its EQFitting base, independent of any instance data.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "FloorHeatingManifold"
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Keverőegység", _
        Description:="Keverőegység", _
        Domain:="FloorHeatingMixing")> Public ReadOnly Property FHMixing() As Integer
        Get
            Return Me.m_FHMixing
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Doboz", _
        Description:="Doboz", _
        Domain:="ManifoldBox")> Public ReadOnly Property FHMBox() As Integer
        Get
            Return Me.m_FHMBox
        End Get
    End Property

    ''' <summary>
    ''' Not stored. The array is rebuilt from m_Valves on every read, so its length always equals
    ''' ValveCount.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, _
       Category:="Kapcsolatok", _
       Name:="Szelep pozíció", _
       Store:=False)> Public ReadOnly Property ValvePositions() As Double()
        Get
            ' Copies ValvePos in list order, so two valves at positions 3 and 5 give {3, 5}. With
            ' no valves the result is an empty array, not Nothing.
            Dim ret As New List(Of Double)

            For Each vp As ValvePosition In Me.m_Valves
                ret.Add(vp.ValvePos)
            Next

            Return ret.ToArray()
        End Get
    End Property

    Public ReadOnly Property ValveCount() As Integer
        Get
            Return Me.m_Valves.Count
        End Get
    End Property

    ''' <summary>
    ''' The attribute names ValveCount, the same count this indexer uses as its upper bound.
    ''' </summary>
    <WrapperObjectList("ValveCount")>
    Default Public ReadOnly Property ValvePosition(ByVal idx As Integer) As ValvePosition
        Get
            ' Out-of-range indexes return Nothing instead of throwing.
            If -1 < idx And idx < Me.m_Valves.Count Then
                ' With three valves, idx 0 to 2 return a valve, while -1 or 3 fall through to
                ' Nothing.
                Return Me.m_Valves(idx)
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' SumPower is the stored field, which starts at -1. It is not derived from the valves, unlike
    ''' HeatingPower, so the two can differ.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Visible:=False)> Public ReadOnly Property SumPower() As Double
        Get
            Return Me.m_SumPower
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so callers that change it change this manifold's valves.
    ''' </summary>
    Public ReadOnly Property Valves() As List(Of ValvePosition)
        Get
            ' Valves added here show up at once in ValveCount, ValvePositions, the indexer and
            ' HeatingPower, since all of them read this list.
            Return m_Valves
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Visible:=False)> Public ReadOnly Property PressureDrop1() As Double
        Get
            Return Me.m_PressureDrop1
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Visible:=False)> Public ReadOnly Property PressureDrop2() As Double
        Get
            Return Me.m_PressureDrop2
        End Get
    End Property

    ''' <summary>
    ''' False unless it is set elsewhere, because the field starts as False.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, _
       Visible:=False)> Public ReadOnly Property CoolingJust() As Boolean
        Get
            Return Me.m_CoolingJust
        End Get
    End Property


    ''' <summary>
    ''' Stored value that starts at 0.0, with no calculation in this getter.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, _
      Visible:=False)> Public ReadOnly Property Pressure() As Double
        Get
            Return Me.m_Pressure
        End Get
    End Property

    ''' <summary>
    ''' Stored value that starts at 0.0, like Pressure. It is independent of the valve list.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, _
      Visible:=False)> Public ReadOnly Property Flow() As Double
        Get
            Return Me.m_Flow
        End Get
    End Property

    ''' <summary>
    ''' Sum of CirclePower over all valves, for example 1200 + 800 = 2000. It is 0 when there are no
    ''' valves. It is recomputed on each read and not stored.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, _
        Visible:=False, Store:=False)> Public ReadOnly Property HeatingPower() As Double
        Get
            Dim hp As Double = 0
            For Each vp As ValvePosition In Me.m_Valves
                hp += vp.CirclePower
            Next
            Return hp
        End Get
    End Property

#End Region

End Class
End Namespace
