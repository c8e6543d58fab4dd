Imports WeltaVex.WaterCalculation
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects

    ''' <summary>
    ''' Water pipe holding pressure-loss values. These have no setters and change only through
    ''' SetValue.
    ''' </summary>
    Public Class WaterPipe
        Inherits Pipe
        Implements ILabelableExt
        Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "waterpipe"
            End Get
        End Property
#Region " Wrapped Proeprties "
        Protected m_p_s As Double
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásvesztesége")>
        Public ReadOnly Property p_s() As Double Implements ILabelableExt.p_s
            Get
                Return m_p_s
            End Get
        End Property
        ''' <summary>
        ''' Unlike p_s, which holds friction loss alone, this holds local plus friction loss.
        ''' </summary>
        Protected m_p_sum As Double
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Alaki+súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásesése")>
        Public ReadOnly Property p_sum() As Double Implements ILabelableExt.p_sum
            Get
                Return m_p_sum
            End Get
        End Property
        Protected m_p_losstill As Double
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Elhasznált nyomás [Pa]", Description:="Elhasznált nyomás [Pa]")>
        Public ReadOnly Property p_losstill() As Double Implements ILabelableExt.p_losstill
            Get
                Return m_p_losstill
            End Get
        End Property
#End Region
        ''' <summary>
        ''' The base handles its own names first, and other names leave these fields unchanged. The
        ''' Object value is converted to Double, so Nothing is stored as 0.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If name = "p_s" Then
                m_p_s = value
            End If
            If name = "p_sum" Then
                m_p_sum = value
            End If
            If name = "p_losstill" Then
                m_p_losstill = value
            End If
        End Sub

    End Class

End Namespace
