Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects

    Public Class SoilPipe
        Inherits Pipe
        Implements ILabelableExtSoil


        Public Sub New()

        End Sub

        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName As String
            Get
                Return "soilpipe"
            End Get
        End Property

        ''' <summary>
        ''' Gradient is copied only from a SoilPipe source, which includes VacuumPipe. hperd is
        ''' never copied.
        ''' </summary>
        Public Overrides Sub InitializeByPipe(p As Pipe)
            MyBase.InitializeByPipe(p)
            Dim otherPipe = TryCast(p, SoilPipe)
            If otherPipe IsNot Nothing Then
                m_gradient = otherPipe.gradient
            End If
        End Sub

        ''' <summary>
        ''' Read-only here; the only way to change it is SetValue("hperd", ...).
        ''' </summary>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="h/d", Description:="h/d of soil pipe")>
        Public ReadOnly Property hperd As Double
            Get
                Return m_hperd
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Gradient [°/°°]", Description:="Gradient of soil pipe")>
        Public Property gradient As Double
            Get
                Return m_gradient
            End Get
            Set(value As Double)
                m_gradient = value
            End Set
        End Property

        Public Overrides Sub SetValue(name As String, value As Object)
            ' The base runs first, then these exact, case-sensitive name matches. CType throws if
            ' the value cannot convert to Double.
            MyBase.SetValue(name, value)
            If String.Equals(name, "hperd") Then
                m_hperd = CType(value, Double)
            End If
            If String.Equals(name, "gradient") Then
                m_gradient = CType(value, Double)
            End If
        End Sub

    End Class

    Public Class VacuumPipe
        Inherits SoilPipe
        Implements ILabelableExt

        Public Sub New()
        End Sub
        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub

        ''' <summary>
        ''' Overrides SoilPipe's "soilpipe", so vacuum pipes get their own table name.
        ''' </summary>
        Public Overrides ReadOnly Property TableName As String
            Get
                Return "vacuumpipe"
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Friction loss [Pa]", Description:="Pressure lost of water pipe")>
        Public ReadOnly Property p_s As Double Implements IPipe.p_s
            Get
                Return m_p_s
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Fixing mode", Description:="Fixing mode", Domain:="FixHold")>
        Public Property FixingMode As Integer
            Get
                Return m_FixHold
            End Get
            Set(value As Integer)
                m_FixHold = value
            End Set
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Summa pressure loss [Pa]", Description:="Delta pressure of water pipe")>
        Public ReadOnly Property p_sum As Double Implements IPipe.p_sum
            Get
                Return m_p_sum
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Delta pressure till the selected section [Pa]", Description:="Delta pressure till the selected section [Pa]")>
        Public ReadOnly Property p_losstill As Double Implements IPipe.p_losstill
            Get
                Return m_p_losstill
            End Get
        End Property

        ''' <summary>
        ''' The base call copies gradient first; FixingMode is copied only from another VacuumPipe.
        ''' </summary>
        Public Overrides Sub InitializeByPipe(p As Pipe)
            MyBase.InitializeByPipe(p)
            Dim otherPipe = TryCast(p, VacuumPipe)
            If otherPipe IsNot Nothing Then
                m_FixHold = otherPipe.FixingMode
            End If
        End Sub

        Public Overrides Sub SetValue(name As String, value As Object)
            ' While System is 8, any gradient written is replaced by 0.0. name must not be
            ' Nothing, because Equals is called on it.
            If name.Equals("gradient") AndAlso Me.System = 8 Then
                MyBase.SetValue(name, 0.0)
            Else
                MyBase.SetValue(name, value)
                ' Switching system to 8 clears an existing gradient. The recursive call goes back
                ' through this override.
                If String.Equals(name, "system") Then
                    Dim sys As Integer = CType(value, Integer)
                    If sys = 8 Then
                        Me.SetValue("gradient", 0.0)
                    End If
                End If
            End If

            ' These checks run after either branch, so the pressure values are stored whatever the
            ' system is.
            If String.Equals(name, "p_s") Then
                m_p_s = CType(value, Double)
            End If
            If String.Equals(name, "p_sum") Then
                m_p_sum = CType(value, Double)
            End If
            If String.Equals(name, "p_losstill") Then
                m_p_losstill = CType(value, Double)
            End If
            If String.Equals(name, "FixingMode") Then
                m_FixHold = CType(value, Integer)
            End If
        End Sub

    End Class

    Public Class WaterPipe
        Inherits Pipe
        Implements ILabelableExt

        ''' <summary>
        ''' WaterPipe derives straight from Pipe, so it has no gradient or h/d. It takes only the
        ''' pressure values below.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName As String
            Get
                Return "waterpipe"
            End Get
        End Property

        ''' <summary>
        ''' The three pressure properties are read-only and change only through SetValue.
        ''' </summary>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Friction loss [Pa]", Description:="Pressure lost of water pipe")>
        Public ReadOnly Property p_s As Double Implements IPipe.p_s
            Get
                Return m_p_s
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Summa pressure loss [Pa]", Description:="Delta pressure of water pipe")>
        Public ReadOnly Property p_sum As Double Implements IPipe.p_sum
            Get
                Return m_p_sum
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Delta pressure till the selected section [Pa]", Description:="Delta pressure till the selected section [Pa]")>
        Public ReadOnly Property p_losstill As Double Implements IPipe.p_losstill
            Get
                Return m_p_losstill
            End Get
        End Property

        Public Overrides Sub SetValue(name As String, value As Object)
            ' Unlike VacuumPipe, names are passed to the base unchanged before the pressure fields
            ' are set.
            MyBase.SetValue(name, value)
            If String.Equals(name, "p_s") Then
                m_p_s = CType(value, Double)
            End If
            If String.Equals(name, "p_sum") Then
                m_p_sum = CType(value, Double)
            End If
            If String.Equals(name, "p_losstill") Then
                m_p_losstill = CType(value, Double)
            End If
        End Sub

    End Class

End Namespace
