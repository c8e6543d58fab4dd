' Valve is a coupling that loads its data from the "Valve" table and adds a pressure value stored
' through SetValue. Its block definition is drawn as four crossing edge lines between the two
' connections. The lines are first built as if the element ran along the X axis. Two rotations
' about connection 0 then turn them to match the direction of that connection.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
'***************************************************************************************************************************************
'*** szelep
'****************************************************************************
Public Class Valve
    Inherits Coupling
#Region "Own Data"

    ''' <summary>
    ''' Pressure is filled only through SetValue and is exposed as a read-only property.
    ''' </summary>
    Private m_Pressure As Double

#End Region

#Region "Construction"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The table name and display type name are fixed for every valve instance.
    ''' </summary>
    Public Overrides ReadOnly Property TableName As String
        Get
            Return "Valve"
        End Get
    End Property

    Public Overrides ReadOnly Property NameOfType As String
        Get
            Return "Szelep"
        End Get
    End Property

    <WrapperProperty(Category:="Fizikai", _
                     Name:="Nyomás", _
                     Description:="Elem Nyomása")> _
    Public ReadOnly Property Pressure As Double
        Get
            Return m_Pressure
        End Get
    End Property

#End Region

#Region "Overrides"

    Public Overrides Sub SetValue(ByVal name As String, _
                                  ByVal value As Object)
        ' The base runs first so that coupling fields are restored before the valve's own value;
        ' the name comparison is exact and case sensitive.
        MyBase.SetValue(name, value)
        If String.Equals(name, "Pressure") Then
            m_Pressure = CType(value, Double)
        End If
    End Sub

    ''' <summary>
    ''' The block contents depend on the current connection points, diameters and directions, so the
    ''' connections must be set before this runs.
    ''' </summary>
    Protected Overrides Sub CreateBTRInside(ByVal btr As BlockTableRecord, _
                                            ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

        Dim m0 As Matrix3d
        Dim m1 As Matrix3d
        Dim line00 As Line
        Dim line01 As Line
        Dim line10 As Line
        Dim line11 As Line
        Dim ie101 As Point3d
        Dim ie100 As Point3d
        Dim ie11 As Point3d
        Dim ie10 As Point3d
        Dim ie001 As Point3d
        Dim ie000 As Point3d
        Dim ie01 As Point3d
        Dim ie00 As Point3d
        Dim r0 As Double
        Dim r1 As Double
        Dim vRefOrigin As Vector3d
        Dim vRefRot As Vector3d

        '**forgató és eltoló vektor
        With m_Connections(0).Vector
            ' Keeps only the horizontal part of connection 0's direction, which gives the heading
            ' that m0 turns toward.
            vRefOrigin = New Vector3d( _
                            .X, _
                            .Y, _
                            0)
        End With


        vRefRot = New Vector3d()
        ' Turning the heading by −90° about Z gives the horizontal tilt axis; for a heading of
        ' (1,0,0) the axis is (0,−1,0).
        vRefRot = vRefOrigin.RotateBy(-Math.PI / 2, _
                                      New Vector3d(0, 0, 1))

        '**transzformációs mátrix:***
        m0 = New Matrix3d()
        m1 = New Matrix3d()

        ' Turns about Z through connection 0 by the angle between the projection and the X axis.
        ' The angle is measured counterclockwise about Z, between 0 and 2π. For example, a projection of (0,1,0) gives π/2.
        m0 = Matrix3d.Rotation(New Vector3d(1, 0, 0).GetAngleTo(vRefOrigin, New Vector3d(0, 0, 1)), _
                             New Vector3d(0, 0, 1), _
                                     m_Connections(0).Point)

        ' Tilts by the angle from the projection to the full vector, measured about the tilt axis. For example, (1,0,1)
        ' gives π/4, and a horizontal connection gives 0.
        m1 = Matrix3d.Rotation(vRefOrigin.GetAngleTo(m_Connections(0).Vector, vRefRot), _
                             vRefRot, _
                                     m_Connections(0).Point)

        'sugarak
        r0 = m_Connections(0).DiameterNum / 2
        ' Each radius is half that connection's numeric diameter; for a 50 diameter r is 25.
        r1 = m_Connections(1).DiameterNum / 2

        'kapcsolati pontok
        '***elem éleinek meghatározása***
        '**point0**
        ie101 = New Point3d(m_Connections(0).Point.X, _
                            m_Connections(0).Point.Y, _
                            m_Connections(0).Point.Z + r0)

        ie100 = New Point3d(m_Connections(0).Point.X, _
                            m_Connections(0).Point.Y - r0, _
                            m_Connections(0).Point.Z)

        ie11 = New Point3d(m_Connections(0).Point.X, _
                           m_Connections(0).Point.Y, _
                           m_Connections(0).Point.Z - r0)

        ie10 = New Point3d(m_Connections(0).Point.X, _
                           m_Connections(0).Point.Y + r0, _
                           m_Connections(0).Point.Z)

        ie001 = New Point3d(m_Connections(1).Point.X, _
                            m_Connections(1).Point.Y, _
                            m_Connections(1).Point.Z + r1)

        ie000 = New Point3d(m_Connections(1).Point.X, _
                            m_Connections(1).Point.Y - r1, _
                            m_Connections(1).Point.Z)

        ie01 = New Point3d(m_Connections(1).Point.X, _
                           m_Connections(1).Point.Y, _
                           m_Connections(1).Point.Z - r1)

        ie00 = New Point3d(m_Connections(1).Point.X, _
                           m_Connections(1).Point.Y + r1, _
                           m_Connections(1).Point.Z)

        ' Each line joins opposite sides of the two ends, so the four lines cross between the
        ' connections. With connection 0 at the origin, connection 1 at (100,0,0) and both radii
        ' 25, this line runs from (0,0,25) to (100,0,−25).
        line00 = New Line(ie101, _
                          ie01)
        ' ByBlock colour makes the line take the colour of the inserted block reference.
        line00.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)

        ' The heading turn must come before the tilt, because the tilt axis is defined for the
        ' already-turned heading.
        line00.TransformBy(m0)
        line00.TransformBy(m1)

        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, line00)

        line01 = New Line(ie100, _
                          ie00)
        line01.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)

        line01.TransformBy(m0)
        line01.TransformBy(m1)

        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, line01)

        line10 = New Line(ie11, _
                          ie001)
        line10.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)

        line10.TransformBy(m0)
        line10.TransformBy(m1)

        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, line10)

        line11 = New Line(ie10, _
                          ie000)

        line11.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        line11.TransformBy(m0)
        line11.TransformBy(m1)

        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, line11)

    End Sub

#End Region
End Class
End Namespace
