' Defines drawing-object wrappers for equipment: a sanitary manifold fitting, a result row for
' valve positions, connection equipment (an abstract base plus outer and public variants) and a
' pump. Values arrive by name through the SetValue overrides, which store them in private fields
' or in the connection list and may pass the name on to the base class. Most getters read these
' fields back, or read from the connection list through Me(i). When "System" is set, the value
' goes to the connections, then UpdateSystem asks WrapperCache to move the object to a layer
' chosen from that system number. Option Compare Text does not affect the String.Equals and
' name.Equals calls below, so property names must match exactly, including case.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Drawing
Imports WeltaVex.Database.Table

Namespace Objects

    ''' <summary>
    ''' Adds only its own table name to EQFitting; the constructors, Init and SetValue all just call
    ''' the base class.
    ''' </summary>
    Public Class SanitaryManifold
        Inherits EQFitting

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "SanitaryManifold"
            End Get
        End Property

        Protected Overrides Sub Init(ds As Index.IndexDataSet)
            MyBase.Init(ds)
        End Sub

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
        End Sub

    End Class


    ''' <summary>
    ''' Szelepállások eredményeit tároló objektum
    ''' </summary>
    Public Class ValvePosition
        Inherits Item


        ''' <summary>
        ''' These fields are filled only through SetValue. Until a name arrives, numeric fields stay
        ''' 0 and string fields stay Nothing.
        ''' </summary>
        Private m_ConnectionIndex As Integer
        Private m_ValvePos As Double
        Private m_Resistance As Double
        Private m_Length As Double
        Private m_Diameter As String

        ''' <summary>
        ''' Kept as text, unlike Length, so it holds whatever value arrives without any numeric
        ''' conversion.
        ''' </summary>
        Private m_PLength As String


        Private m_RoomNumber As String
        Private m_RoomName As String
        Private m_Floor As String
        Private m_Flow As Double
        Private m_Power As Double
        Private m_Distance As String
        Private m_Temperatures As String
        Private m_CirclePower As Double
        Private m_Smaller As Integer

        Public Sub New(aOwner As Wrapper, aIndex As Integer)
            MyBase.New(aOwner, aIndex)
        End Sub

        ''' <summary>
        ''' Every property of this class has the same WrapperProperty arguments and no setter, so
        ''' SetValue is the only way to change its value.
        ''' </summary>
        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property ConnectionIndex() As Integer
            Get
                Return m_ConnectionIndex
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property ValvePos() As Double
            Get
                Return m_ValvePos
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Resistance() As Double
            Get
                Return m_Resistance
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Length() As Double
            Get
                Return m_Length
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Diameter() As String
            Get
                Return m_Diameter
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property PLength() As String
            Get
                Return m_PLength
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property RoomNumber() As String
            Get
                Return m_RoomNumber
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property RoomName() As String
            Get
                Return m_RoomName
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Floor() As String
            Get
                Return m_Floor
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Flow() As Double
            Get
                Return m_Flow
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Power() As Double
            Get
                Return m_Power
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Distance() As String
            Get
                Return m_Distance
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Temperatures() As String
            Get
                Return m_Temperatures
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property CirclePower() As Double
            Get
                Return m_CirclePower
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property Smaller() As Integer
            Get
                Return m_Smaller
            End Get
        End Property

        ''' <summary>
        ''' The base class sees every name first. Each If then tests the name on its own, with no
        ''' ElseIf, so a name that matches no field here only reaches the base. CInt rounds half to
        ''' even, so 2.5 gives 2 and 3.5 gives 4. A value that cannot be converted, such as the text
        ''' "abc" for Flow, throws InvalidCastException.
        ''' </summary>
        Public Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
            ' String.Equals is ordinal and case-sensitive, so "connectionindex" does not set this
            ' field.
            If String.Equals(name, "ConnectionIndex") Then m_ConnectionIndex = CInt(value)
            If String.Equals(name, "ValvePos") Then m_ValvePos = CDbl(value)
            If String.Equals(name, "Resistance") Then m_Resistance = CDbl(value)
            If String.Equals(name, "Length") Then m_Length = CDbl(value)
            If String.Equals(name, "Diameter") Then m_Diameter = CStr(value)
            If String.Equals(name, "PLength") Then m_PLength = CStr(value)
            If String.Equals(name, "RoomName") Then m_RoomName = CStr(value)
            If String.Equals(name, "RoomNumber") Then m_RoomNumber = CStr(value)
            If String.Equals(name, "Floor") Then m_Floor = CStr(value)
            If String.Equals(name, "Flow") Then m_Flow = CDbl(value)
            If String.Equals(name, "Power") Then m_Power = CDbl(value)
            If String.Equals(name, "Distance") Then m_Distance = CStr(value)
            If String.Equals(name, "Temperatures") Then m_Temperatures = CStr(value)
            If String.Equals(name, "CirclePower") Then m_CirclePower = CDbl(value)
            If String.Equals(name, "Smaller") Then m_Smaller = CInt(value)

        End Sub
    End Class


    Public Class OuterConnection
        Inherits ConnectionEQ

        ''' <summary>
        ''' Stored exactly as received; no conversion or check is done on this string.
        ''' </summary>
        Private m_OuterHandle As String
        ''' <summary>
        ''' Stays the default Handle until SetValue receives "ObjectHandle".
        ''' </summary>
        Private m_ObjectHandle As Handle


        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "OuterConnection"
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property OuterHandle() As String
            Get
                Return m_OuterHandle
            End Get
        End Property

        <WrapperProperty("", "", "", True, "", True, 4)>
        Public ReadOnly Property ObjectHandle() As Handle
            Get
                Return m_ObjectHandle
            End Get
        End Property

        Public Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
            If name.Equals("OuterHandle") Then m_OuterHandle = CStr(value)
            ' The value is first converted to Long and then wrapped as a handle, so 255 becomes
            ' the handle with value 255. Text that is not a number throws InvalidCastException.
            If name.Equals("ObjectHandle") Then m_ObjectHandle = New Handle(CLng(value))
        End Sub

        ''' <summary>
        ''' The object may be moved and rotated; CanMirror returns False, so mirroring is refused.
        ''' </summary>
        Public Overrides Function CanDisplace(v As Vector3d) As Boolean
            Return True
        End Function

        Public Overrides Function CanMirror(plane As Plane) As Boolean
            Return False
        End Function

        Public Overrides Function CanRotate(axis As Vector3d) As Boolean
            Return True
        End Function

    End Class


    ''' <summary>
    ''' Base class for equipment with a single relevant connection. Every property here reads from
    ''' the first connection, and SetValue writes to m_Connections(0).
    ''' </summary>
    Public MustInherit Class ConnectionEQ
        Inherits Equipment

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        <WrapperProperty(Category:="Fizikai", Name:="Rendszer", Description:="Elem Rendszere", Domain:="system", Store:=False)>
        Public ReadOnly Property System() As Integer
            Get
                ' With no connections this returns 0. Otherwise the first connection is cast to
                ' EquipmentConnection, and the cast throws if it is another type.
                If ConnectionCount > 0 Then Return CType(Me(0), EquipmentConnection).System Else Return 0
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Kapcsolódás", Description:="Az elem csatlakozása", Domain:="connectivity", Store:=False)>
        Public ReadOnly Property Connectivity As Integer
            Get
                ' Like System, this falls back to 0 when the object has no connections.
                If ConnectionCount > 0 Then Return Me(0).ConnectionType Else Return 0
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Átmérő [mm]", Description:="Elem átmérője", Store:=False)>
        Public ReadOnly Property Diameter() As String
            Get
                ' Returns Nothing when there are no connections, unlike the Integer properties,
                ' which fall back to 0.
                If ConnectionCount > 0 Then Return Me(0).Diameter Else Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The ElseIf chain consumes "System", "Connectivity" and "Diameter" here, so those names
        ''' never reach MyBase.SetValue. Pump works differently: it forwards every name. The getters
        ''' check ConnectionCount, but these writes index m_Connections(0) directly, so a connection
        ''' must already exist.
        ''' </summary>
        Public Overrides Sub SetValue(name As String, value As Object)
            If name.Equals("System") Then
                CType(m_Connections(0), EquipmentConnection).SetValue("System", CInt(value))
                ' The layer is updated only while a drawing is open. Otherwise only the
                ' connection's stored system changes.
                If DrawingManager.Instance.IsDrawing() Then
                    UpdateSystem(DrawingManager.Instance.Document)
                End If
            ElseIf name.Equals("Connectivity") Then
                m_Connections(0).ConnectionType = CInt(value)
            ElseIf name.Equals("Diameter") Then
                m_Connections(0).Diameter = CStr(value)
            Else
                MyBase.SetValue(name, value)
            End If
        End Sub

        Public Sub UpdateSystem(doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' Me.System is read back from connection 0 after the write, so the layer follows the
            ' value actually stored.
            WrapperCache.Instance.SetLayer(doc, Me.Handle, Me.System)
        End Sub

    End Class


    Public Class PublicConnection
        Inherits ConnectionEQ

        ''' <summary>
        ''' Set only by SetValue("Pressure"); any other name goes to ConnectionEQ.
        ''' </summary>
        Private m_Pressure As Double

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "PublicConnection"
            End Get
        End Property

        ''' <summary>
        ''' Each read creates a new PublicConnectionPDForm, so two reads return two separate
        ''' instances.
        ''' </summary>
        Public Overrides ReadOnly Property PostDraving() As PostDrawingIntf
            Get
                Return New PublicConnectionPDForm
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Nyomás", Description:="Elem Nyomása")>
        Public ReadOnly Property Pressure As Double
            Get
                Return m_Pressure
            End Get
        End Property

        Public Overrides Sub SetValue(name As String, value As Object)
            ' "Pressure" is handled here and not forwarded to the base class.
            If name.Equals("Pressure") Then
                m_Pressure = CDbl(value)
            Else
                MyBase.SetValue(name, value)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Pump whose properties index connections 0 and 1 separately. Only System is shared, taken
    ''' from connection 0.
    ''' </summary>
    Public Class Pump
        Inherits Equipment

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "Pump"
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Rendszer", Description:="Elem Rendszere", Domain:="system", Store:=False)>
        Public ReadOnly Property System() As Integer
            Get
                If ConnectionCount > 0 Then Return CType(Me(0), EquipmentConnection).System Else Return 0
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Kapcsolódás0", Description:="0 ssz. kapcsolat csatlakozása", Domain:="connectivity", Store:=False)>
        Public ReadOnly Property Connectivity0() As Integer
            Get
                If ConnectionCount > 0 Then Return Me(0).ConnectionType Else Return 0
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Kapcsolódás1", Description:="1 ssz. kapcsolat csatlakozása", Domain:="connectivity", Store:=False)>
        Public ReadOnly Property Connectivity1() As Integer
            Get
                ' Reads the second connection's type, using the same ConnectionCount guard as
                ' Connectivity0.
                If ConnectionCount > 0 Then Return Me(1).ConnectionType Else Return 0
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Átmérő0 [mm]", Description:="0 ssz. kapcsolat átmérője", Store:=False)>
        Public ReadOnly Property Diameter0() As String
            Get
                If ConnectionCount > 0 Then Return Me(0).Diameter Else Return Nothing
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Átmérő1 [mm]", Description:="1 ssz. kapcsolat átmérője", Store:=False)>
        Public ReadOnly Property Diameter1() As String
            Get
                If ConnectionCount > 0 Then Return Me(1).Diameter Else Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' MyBase.SetValue runs first for every name, including the ones handled below.
        ''' </summary>
        Public Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
            If name.Equals("System") Then
                ' The same system number is written to both connections so that they stay
                ' consistent, because the System getter reads only connection 0.
                CType(m_Connections(0), EquipmentConnection).SetValue("System", CInt(value))
                CType(m_Connections(1), EquipmentConnection).SetValue("System", CInt(value))
                ' Called without a document, so it returns without doing anything when no drawing
                ' is open.
                UpdateSystem()
            End If
            If name.Equals("Connectivity0") Then m_Connections(0).ConnectionType = CInt(value)
            If name.Equals("Connectivity1") Then m_Connections(1).ConnectionType = CInt(value)
            If name.Equals("Diameter0") Then m_Connections(0).Diameter = CStr(value)
            If name.Equals("Diameter1") Then m_Connections(1).Diameter = CStr(value)
        End Sub

        ''' <summary>
        ''' A document passed in is used as it is. Only when it is omitted does the method fall back
        ''' to the current drawing, and it returns early if there is none.
        ''' </summary>
        Public Sub UpdateSystem(Optional doc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing)
            If doc Is Nothing Then
                If Not DrawingManager.Instance.IsDrawing() Then Return
                doc = DrawingManager.Instance.Document
            End If
            ' The layer is chosen from Me.System, which is the system stored on connection 0.
            WrapperCache.Instance.SetLayer(doc, Me.Handle, Me.System)
        End Sub

    End Class


End Namespace
