' Extends the base pipe with three pressure values: friction loss, combined form and friction
' loss, and pressure used up. They are read-only from outside and exposed through the labelling
' interface. They are filled only by name through SetValue, which passes every call to the base
' class first and then stores the value when the name matches a field's key exactly.
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
    ''' <summary>
    ''' Water pipeline
    ''' </summary>
    Public Class WaterPipe
        Inherits Pipe
        Implements ILabelableExt
        Public Sub New()
            MyBase.New
        End Sub ' invoce Pipe constructor
        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub ' invoce Pipe constructor

        Public Overrides ReadOnly Property TableName As String
            Get
                Return "waterpipe"
            End Get
        End Property

#Region "Properties"
        ''' <summary>
        ''' Zero until SetValue("p_s", ...) is called, since no constructor or initializer here sets
        ''' it.
        ''' </summary>
        Protected m_p_s As Double ' from table dependency, _s -friction losses
        ''' <summary>
        ''' Get friction losses
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásvesztesége")>
        Public ReadOnly Property p_s() As Double Implements ILabelableExt.p_s
            Get
                Return Me.m_p_s
            End Get
        End Property

        Protected m_p_sum As Double ' from table dependency
        ''' <summary>
        ''' Get delta pressure
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Alaki+súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásesése")>
        Public ReadOnly Property p_sum As Double Implements ILabelableExt.p_sum
            Get
                Return Me.m_p_sum
            End Get
        End Property


        ''' <summary>
        ''' Unlike VacuumPipe, this class does not override InitializeByPipe, so none of the three
        ''' pressures are copied from a source pipe.
        ''' </summary>
        Protected m_p_losstill As Double ' from table dependency
        ''' <summary>
        ''' Get delta pressure till the selected section
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Elhasznált nyomás [Pa]", Description:="Elhasznált nyomás [Pa]")>
        Public ReadOnly Property p_losstill As Double Implements ILabelableExt.p_losstill
            Get
                Return Me.m_p_losstill
            End Get
        End Property
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            ' Every name, including the three handled below, still reaches the base class first,
            ' so the base sees each call.
            MyBase.SetValue(name, value)
            ' The comparisons are ordinal and case-sensitive, so "P_s" stores nothing here.
            If String.Equals(name, "p_s") Then
                ' CType accepts a boxed number or a numeric string. Anything else throws
                ' InvalidCastException after the base call has already applied the name.
                Me.m_p_s = CType(value, Double)
            End If
            If String.Equals(name, "p_sum") Then
                Me.m_p_sum = CType(value, Double)
            End If
            If String.Equals(name, "p_losstill") Then
                Me.m_p_losstill = CType(value, Double)
            End If
        End Sub
#End Region ' Properties
    End Class ' WaterPipe
End Namespace
