Imports Autodesk.AutoCAD.DatabaseServices
Namespace Objects

    ''' <summary>
    ''' Vacuum pipeline
    ''' </summary>
    Public Class VacuumPipe
        Inherits SoilPipe
        Implements ILabelableExt
        Public Sub New()
            MyBase.New
        End Sub ' invoce Pipe constructor
        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub ' invoce Pipe constructor

        Public Overrides ReadOnly Property TableName As String
            Get
                Return "vacuumpipe"
            End Get
        End Property

#Region "Properties"
        ''' <summary>
        ''' Declared again here because this class derives from SoilPipe, not WaterPipe. These are
        ''' separate fields from WaterPipe's, under the same names.
        ''' </summary>
        Protected m_p_s As Double ' from table dependency, _s -friction losses
        ''' <summary>
        ''' Get friction losses [Pa]
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásvesztesége")>
        Public ReadOnly Property p_s As Double Implements ILabelableExt.p_s
            Get
                Return Me.m_p_s ' read from pipe
            End Get
        End Property

        ''' <summary>
        ''' Stored as a plain Integer with no range check here.
        ''' </summary>
        Protected m_FixHold As Integer ' from table dependency
        ''' <summary>
        ''' Get or Set fixing mode
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Rögzítési mód", Description:="Rögzítési mód", Domain:="FixHold")>
        Public Property FixingMode As Integer
            Get
                Return Me.m_FixHold
            End Get
            Set(ByVal value As Integer)
                Me.m_FixHold = value
            End Set
        End Property

        Protected m_p_sum As Double ' from table dependency
        ''' <summary>
        ''' Get delta pressure [Pa]
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Alaki+súrlódási nyomásveszteség [Pa]", Description:="Vízcső nyomásesése")>
        Public ReadOnly Property p_sum As Double Implements ILabelableExt.p_sum
            Get
                Return Me.m_p_sum
            End Get
        End Property

        Protected m_p_losstill As Double ' from table dependency
        ''' <summary>
        ''' Get delta pressure [Pa]
        ''' </summary>
        ''' <returns></returns>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Elhasznált nyomás [Pa]", Description:="Elhasznált nyomás [Pa]")>
        Public ReadOnly Property p_losstill As Double Implements ILabelableExt.p_losstill
            Get
                Return Me.m_p_losstill
            End Get
        End Property

        ''' <summary>
        ''' SoilPipe copies the base values and the gradient first. FixingMode is copied only from
        ''' another VacuumPipe. The loss values are not copied.
        ''' </summary>
        Public Overrides Sub InitializeByPipe(p As Pipe)
            MyBase.InitializeByPipe(p)
            Dim vp As VacuumPipe = TryCast(p, VacuumPipe)
            If vp IsNot Nothing Then
                Me.m_FixHold = vp.FixingMode
            End If
        End Sub

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            ' With system RainDrain the gradient is forced to 0 whatever value is passed, and the rest
            ' of this method is skipped. name must not be Nothing, since Equals is called on it.
            If name.Equals("gradient") AndAlso Me.System = PipeSys.RainDrain Then
                MyBase.SetValue(name, 0R)
                Exit Sub
            End If
            MyBase.SetValue(name, value)

            ' Switching to RainDrain clears any gradient already set. Switching to another system later
            ' does not restore it.
            If String.Equals(name, "System") Then
                If CInt(value) = PipeSys.RainDrain Then
                    ' Passes 0 on either path, so the gradient ends at 0 whichever branch this
                    ' call takes.
                    Me.SetValue("gradient", 0R)        'turn on prohibition
                End If
            End If

            If String.Equals(name, "p_s") Then
                Me.m_p_s = CType(value, Double)
            End If
            If String.Equals(name, "p_sum") Then
                Me.m_p_sum = CType(value, Double)
            End If
            If String.Equals(name, "p_losstill") Then
                Me.m_p_losstill = CType(value, Double)
            End If
            ' Matches the property name "FixingMode", not the field name FixHold. The value must
            ' convert to Integer.
            If String.Equals(name, "FixingMode") Then
                Me.m_FixHold = CType(value, Integer)
            End If
        End Sub
#End Region ' Properties
    End Class ' VacuumPipe
End Namespace
