' Extends the base pipe with two numeric values, h/d and gradient, and exposes both through the
' soil labelling interface. Values arrive by name through SetValue, which lets the base class
' handle the name first and then stores hperd or gradient on an exact match. InitializeByPipe
' copies the base state and, when the source is also a SoilPipe, its gradient.
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects
Namespace Objects

    ''' <summary>
    ''' Soil pipeline
    ''' </summary>
    Public Class SoilPipe
        Inherits Pipe
        Implements ILabelableExtSoil
        Public Sub New()
            MyBase.New
        End Sub ' invoce Pipe constructor
        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub ' invoce Pipe constructor

        Public Overrides ReadOnly Property TableName As String
            Get
                Return "soilpipe"
            End Get
        End Property

        Public Overrides Sub InitializeByPipe(p As Pipe)
            MyBase.InitializeByPipe(p)
            ' TryCast also succeeds for a VacuumPipe source, since it inherits SoilPipe. For any
            ' other Pipe, sp is Nothing and the current gradient is kept.
            Dim sp As SoilPipe = TryCast(p, SoilPipe)
            If sp IsNot Nothing Then
                Me.m_gradient = sp.gradient
            End If
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Read-only from outside; within this file it is written only through SetValue("hperd",
        ''' ...).
        ''' </summary>
        Protected m_hperd As Double ' from table dependency, height and diameter
        ''' <summary>
        ''' Get hperd of profile
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="h/d", Description:="Szennyvíz cső h/d")>
        Public ReadOnly Property hperd() As Double Implements ILabelableExtSoil.hperd
            Get
                Return Me.m_hperd
            End Get
        End Property

        Protected m_gradient As Double
        ''' <summary>
        ''' Get or set the gradient
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Lejtés [°/°°]", Description:="Szennyvízcső lejtése")>
        Public Property gradient() As Double Implements ILabelableExtSoil.gradient
            Get
                Return Me.m_gradient
            End Get
            Set(ByVal value As Double)
                Me.m_gradient = value
            End Set
        End Property

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            ' String.Equals is ordinal and case-sensitive, so "HperD" matches neither branch here.
            ' A Nothing name yields False rather than throwing.
            If String.Equals(name, "hperd") Then
                ' A value that cannot convert to Double throws InvalidCastException after the base
                ' call has already run.
                Me.m_hperd = CType(value, Double)
            End If
            If String.Equals(name, "gradient") Then
                Me.m_gradient = CType(value, Double)
            End If
        End Sub

#End Region ' Properties
    End Class ' SoilPipe
End Namespace
