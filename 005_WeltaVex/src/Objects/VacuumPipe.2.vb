Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects

Namespace Objects
''' <summary>
''' Inherits gradient and h/d from SoilPipe and adds pressure values and a fixing mode.
''' </summary>
Public Class VacuumPipe
    Inherits Objects.SoilPipe
    Implements ILabelableExt

    Public Sub New()
    End Sub

    Public Sub New(h As Handle)
        MyBase.New(h)
    End Sub

    ''' <summary>
    ''' Az objektum táblák neveit e fv adja vissza. Ez a perzisztencia miatt kell
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "vacuumpipe"
        End Get
    End Property
    <WrapperProperty("([1-9][0-9]{0,11}|[0-9]*\.[0-9]{1,4})", "",
          "Valós szám vagy üres. A megengedett karakterszám: 13.",
          True, "Negatív érték túllépés", True, 4, "", "",
          Category:="Fizikai", Name:="Súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásvesztesége")>
    Public ReadOnly Property p_s As Double
        Get
            Return m_p_s
        End Get
    End Property

    <WrapperProperty("", "",
       "",
       True, "", True, 4, "", "",
       Category:="Fizikai", Name:="Rögzítési mód", Description:="Rögzítési mód", Domain:="FixHold")>
    Public Property FixingMode As Integer
        Get
            Return m_FixHold
        End Get
        Set(value As Integer)
            m_FixHold = value
        End Set
    End Property

    <WrapperProperty("([1-9][0-9]{0,11}|[0-9]*\.[0-9]{1,4})", "",
         "Valós szám vagy üres. A megengedett karakterszám: 13.",
         True, "Negatív érték túllépés", True, 4, "", "",
         Category:="Fizikai", Name:="Alaki+súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásesése")>
    Public ReadOnly Property p_sum As Double
        Get
            Return m_p_sum
        End Get
    End Property

    <WrapperProperty("([1-9][0-9]{0,11}|[0-9]*\.[0-9]{1,4})", "",
    "Valós szám vagy üres. A megengedett karakterszám: 13.",
    True, "Negatív érték túllépés", True, 4, "", "",
    Category:="Fizikai", Name:="Elhasznált nyomás [Pa]", Description:="Elhasznált nyomás [Pa]")>
    Public ReadOnly Property p_losstill As Double
        Get
            Return m_p_losstill
        End Get
    End Property

    ''' <summary>
    ''' The base runs first and copies the gradient. The fixing mode is copied only from another
    ''' VacuumPipe.
    ''' </summary>
    Public Overrides Sub InitializeByPipe(p As Pipe)
        MyBase.InitializeByPipe(p)
        Dim wp = TryCast(p, VacuumPipe)
        If wp IsNot Nothing Then
            m_FixHold = wp.FixingMode
        End If
    End Sub
    ''' <summary>
    ''' Értékek kezdőbeállítása.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        ' Under ballpressure every gradient write through SetValue stores 0.0. The gradient
        ' property setter does not pass through here.
        If name.Equals("gradient") AndAlso Me.System = EPipeSystem.ballpressure Then
            MyBase.SetValue(name, 0.0)
            Return
        End If
        MyBase.SetValue(name, value)
        ' Switching to ballpressure clears the gradient. The recursive call stores 0.0 whether or
        ' not the guard above catches it.
        If String.Equals(name, "system") Then
            If CInt(value) = EPipeSystem.ballpressure Then
                SetValue("gradient", 0.0)
            End If
        End If
        If String.Equals(name, "p_s") Then
            m_p_s = CDbl(value)
        End If
        If String.Equals(name, "p_sum") Then
            m_p_sum = CDbl(value)
        End If
        If String.Equals(name, "p_losstill") Then
            m_p_losstill = CDbl(value)
        End If
        ' CInt rounds a fractional value and throws on a value that does not convert.
        If String.Equals(name, "FixingMode") Then
            m_FixHold = CInt(value)
        End If
    End Sub

End Class
End Namespace
