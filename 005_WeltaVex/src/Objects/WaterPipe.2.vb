Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects

Namespace Objects
''' <summary>
''' Water pipe. The pressure values are read-only here and change only through SetValue.
''' </summary>
Public Class WaterPipe
    Inherits Objects.Pipe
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
            ' This name picks the table the type is stored in. Changing it separates the type from
            ' rows stored under the old name.
            Return "waterpipe"
        End Get
    End Property

    ''' <summary>
    ''' Accepts up to 12 integer digits with no leading zero, or a decimal with 1 to 4 fraction
    ''' digits, e.g. "1500" or "0.25".
    ''' </summary>
    <WrapperProperty("([1-9][0-9]{0,11}|[0-9]*\.[0-9]{1,4})", "",
       "Valós szám vagy üres. A megengedett karakterszám: 13.",
       True, "Negatív érték túllépés", True, 4, "", "",
       Category:="Fizikai", Name:="Súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásvesztesége")>
    Public ReadOnly Property p_s As Double
        Get
            Return m_p_s
        End Get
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
    ''' Értékek kezdőbeállítása.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        ' The base handles shared names first. The matches below are exact and case-sensitive, so
        ' "P_S" sets nothing. A value that does not convert to Double throws.
        MyBase.SetValue(name, value)
        If String.Equals(name, "p_s") Then
            m_p_s = CDbl(value)
        End If
        If String.Equals(name, "p_sum") Then
            m_p_sum = CDbl(value)
        End If
        If String.Equals(name, "p_losstill") Then
            m_p_losstill = CDbl(value)
        End If
    End Sub

End Class
End Namespace
