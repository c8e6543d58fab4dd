Imports WeltaVex.WaterCalculation
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects

    ''' <summary>
    ''' Drainage pipe that adds a gradient and an h/d fill ratio to the base pipe values. VacuumPipe
    ''' derives from it.
    ''' </summary>
    Public Class SoilPipe
        Inherits Pipe
        Implements ILabelableExtSoil
        Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "soilpipe"
            End Get
        End Property

        ''' <summary>
        ''' Copies the gradient only when the source is a SoilPipe or a subclass such as VacuumPipe.
        ''' h/d is not copied and keeps this pipe's own value.
        ''' </summary>
        Public Overrides Sub InitializeByPipe(ByVal p As Pipe)
            MyBase.InitializeByPipe(p)
            Dim spipe As SoilPipe = TryCast(p, SoilPipe)
            If Not spipe Is Nothing Then
                Me.m_gradient = spipe.gradient
            End If
        End Sub
#Region " Wrapped Properties "
        ''' <summary>
        ''' Has no public setter, so it changes only through SetValue("hperd", ...).
        ''' </summary>
        Protected m_hperd As Double
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="h/d", Description:="Szennyvíz cső h/d")>
        Public ReadOnly Property hperd() As Double Implements ILabelableExtSoil.hperd
            Get
                Return m_hperd
            End Get
        End Property
        Protected m_gradient As Double
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Lejtés [°/°°]", Description:="Szennyvízcső lejtése")>
        Public Property gradient() As Double Implements ILabelableExtSoil.gradient
            Get
                Return m_gradient
            End Get
            Set(ByVal value As Double)
                m_gradient = value
            End Set
        End Property
        ''' <summary>
        ''' The base handles its own names first. Names other than "hperd" and "gradient" change
        ''' nothing here. The Object value is converted to Double on assignment, so Nothing is
        ''' stored as 0 and a non-numeric string throws.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If name = "hperd" Then
                m_hperd = value
            End If
            If name = "gradient" Then
                m_gradient = value
            End If
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Vacuum pipe that adds the ILabelableExt pressure values and a fixing mode to the SoilPipe
    ''' values.
    ''' </summary>
    Public Class VacuumPipe
        Inherits SoilPipe
        Implements ILabelableExt
        Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "vacuumpipe"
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
        Protected m_FixHold As Integer
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Rögzítési mód", Description:="Rögzítési mód", Domain:="FixHold")>
        Public Property FixingMode() As Integer
            Get
                Return m_FixHold
            End Get
            Set(ByVal value As Integer)
                m_FixHold = value
            End Set
        End Property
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
        ''' FixingMode is copied only from another VacuumPipe. The pressure values are never copied.
        ''' </summary>
        Public Overrides Sub InitializeByPipe(ByVal p As Pipe)
            MyBase.InitializeByPipe(p)
            Dim wpipe As VacuumPipe = TryCast(p, VacuumPipe)
            If Not wpipe Is Nothing Then
                Me.m_FixHold = wpipe.FixingMode
            End If
        End Sub
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            ' Rain drains keep a zero gradient, so a gradient sent while the system is RainDrain
            ' is stored as 0.0 instead.
            If name.Equals("gradient") AndAlso Me.System = WaterCalculation.PipeSys.RainDrain Then MyBase.SetValue(name, 0.0) : Exit Sub

            MyBase.SetValue(name, value)
            ' Switching the system to RainDrain also clears an existing gradient. The call goes
            ' back through this override, so the stored gradient ends at 0.0 either way.
            If name = "system" Then
                Dim s As Integer = value
                If s = PipeSys.RainDrain Then
                    Me.SetValue("gradient", 0.0)
                End If
            End If

            If name = "p_s" Then
                m_p_s = value
            End If
            If name = "p_sum" Then
                m_p_sum = value
            End If
            If name = "p_losstill" Then
                m_p_losstill = value
            End If
            If name = "FixingMode" Then
                m_FixHold = value
            End If
        End Sub
    End Class

End Namespace
