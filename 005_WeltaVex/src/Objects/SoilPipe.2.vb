Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects

Namespace Objects
''' <summary>
''' Gravity sewage pipe. h/d is read-only, set only through SetValue, while the gradient can be
''' edited.
''' </summary>
Public Class SoilPipe
    Inherits Objects.Pipe
    Implements ILabelableExtSoil

    Public Sub New()
    End Sub

    Public Sub New(h As Handle)
        MyBase.New(h)
    End Sub

    ''' <summary>
    ''' The gradient is copied only from another SoilPipe, which includes a VacuumPipe. Any other
    ''' source leaves the current gradient unchanged.
    ''' </summary>
    Public Overrides Sub InitializeByPipe(p As Pipe)
        MyBase.InitializeByPipe(p)
        Dim wp = TryCast(p, SoilPipe)
        If wp IsNot Nothing Then
            m_gradient = wp.gradient
        End If
    End Sub

    ''' <summary>
    ''' Az objektum táblák neveit e fv adja vissza. Ez a perzisztencia miatt kell
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "soilpipe"
        End Get
    End Property

    <WrapperProperty("", "",
        "",
        True, "", True, 4, "", "",
        Category:="Fizikai", Name:="h/d", Description:="Szennyvíz cső h/d")>
    Public ReadOnly Property hperd As Double
        Get
            Return m_hperd
        End Get
    End Property

    <WrapperProperty("", "",
    "",
    True, "", True, 4, "", "",
    Category:="Fizikai", Name:="Lejtés [°/°°]", Description:="Szennyvízcső lejtése")>
    Public Property gradient As Double
        Get
            Return m_gradient
        End Get
        Set(value As Double)
            m_gradient = value
        End Set
    End Property


    ''' <summary>
    ''' Értékek kezdőbeállítása
    ''' </summary>    
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)
        ' Names must match exactly, including case.
        If String.Equals(name, "hperd") Then
            m_hperd = CDbl(value)
        End If
        If String.Equals(name, "gradient") Then
            m_gradient = CDbl(value)
        End If
    End Sub


End Class
End Namespace
