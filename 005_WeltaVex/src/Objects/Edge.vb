' Describes one edge of an owner outline, held as an indexed Item: a straight segment from
' StartPoint to EndPoint, or, when Arc is set, an arc given by Center, Radius and the start and
' end angles. Values enter only through SetValue and are exposed through read-only properties. The
' arc values keep whatever SetValue last gave them, which is zero or the origin by default, even
' when Arc is False.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
Public Class Edge
    Inherits Item
#Region "Field Definitions"
    Private m_Arc As Boolean
    Private m_StartPoint As Point3d
    Private m_EndPoint As Point3d
    Private m_StartAngle As Double
    Private m_EndAngle As Double
    Private m_Center As Point3d
    Private m_Radius As Double
#End Region

#Region "Constructor"
    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Int32)
        MyBase.New(aOwner, aIndex)
    End Sub
#End Region

#Region "Property Definitions"
    <WrapperProperty()> _
    Public ReadOnly Property Arc() As Boolean
        Get
            Arc = m_Arc
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property StartPoint() As Point3d
        Get
            StartPoint = m_StartPoint
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property EndPoint() As Point3d
        Get
            EndPoint = m_EndPoint
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property StartAngle() As Double
        Get
            StartAngle = m_StartAngle
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property EndAngle() As Double
        Get
            EndAngle = m_EndAngle
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property Center() As Point3d
        Get
            Center = m_Center
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property Radius() As Double
        Get
            Radius = m_Radius
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The base class gets the value first. Names are matched with ordinal, case-sensitive Equals.
    ''' A point value must be a boxed Point3d, and any other type throws InvalidCastException when
    ''' it is assigned.
    ''' </summary>
    Public Overrides Sub SetValue(name As String, value As Object)
        MyBase.SetValue(name, value)
        If name.Equals("Arc") Then m_Arc = value
        If name.Equals("StartPoint") Then m_StartPoint = value
        If name.Equals("EndPoint") Then m_EndPoint = value
        If name.Equals("StartAngle") Then m_StartAngle = value
        If name.Equals("EndAngle") Then m_EndAngle = value
        If name.Equals("Center") Then m_Center = value
        If name.Equals("Radius") Then m_Radius = value
    End Sub

End Class
End Namespace
