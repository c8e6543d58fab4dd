' Models an elbow, a fitting with one extra connection at a bend angle, and draws its outline.
' Init loads the base fields, reads the angle field and creates connection 1 from it.
' CreateBTRInside adds to the block table record a fillet arc joining the two legs, plus a
' straight line for any part of a leg longer than the fillet's tangent length.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports WeltaVex.Common.Entities
Imports WeltaVex.Database.Table
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Database
Imports WeltaVex.Database.Document

Namespace Objects
Public Class Elbow
    Inherits Fitting

    Private m_Angle As Double

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "Elbow"
        End Get
    End Property

    Public Overrides ReadOnly Property NameOfType() As String
        Get
            Return "Könyök"
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Átmérő1 [mm]", Description:="1 ssz. kapcsolat átmérője")> _
    Public ReadOnly Property Diameter1() As String
        Get
            Return m_Diameter1
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Hossz1 [mm]", Description:="1 ssz. kapcsolat hossza")> _
    Public ReadOnly Property Length1() As Double
        Get
            Return m_Length1
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás1", Description:="1 ssz. kapcsolat csatlakozása", Domain:="Connectivity")> _
    Public ReadOnly Property Connectivity1() As Integer
        Get
            Return m_Connectivity1
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Szög [°]", Description:="Idom szöge")> _
    Public ReadOnly Property Angle() As Double
        Get
            Return m_Angle
        End Get
    End Property

    Protected Overrides Sub Init(ByVal ds As Index.IndexDataSet)
        MyBase.Init(ds)

        m_Angle = CDbl(ds.Fields.FieldByName("angle").Value)
        ' The connection angle is the supplement of the elbow angle: an Angle of 90 gives 90, and
        ' an Angle of 45 gives 135.
        CreateConnection(ds, 1, 180 - m_Angle)
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)
        If String.Equals(name, "Angle") Then : m_Angle = CDbl(value) : End If
    End Sub

    Protected Overrides Sub CreateBTRInside(ByVal btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        ' t is the tangent length of the fillet, taken from the shorter leg so that the arc fits
        ' on both legs.
        Dim t As Double = Math.Min(Length0, Length1)

        ' The fillet radius is t times the tangent of half of (180 - Angle) degrees. For Angle 90
        ' this is tan 45° = 1, so r equals t and the centre is at (t, t).
        Dim r As Double = t * Math.Tan(Math.PI * (180 - Angle) / 360)
        ' The arc runs from 270 - Angle degrees to 270 degrees. For Angle 90 that is 180° to 270°,
        ' going from (0, t) on leg 1 to (t, 0) on leg 0, where it meets leg 0 tangentially.
        Dim ab As New Arc(New Point3d(t, r, 0), r, ((Math.PI * (270 - Angle) / 180)), 3 * Math.PI / 2)
        ab.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, ab)
        ' Leg 0 lies on the positive x axis, so whatever of it extends beyond the arc is drawn as
        ' a straight segment.
        If Length0 > t Then
            Dim b1 As New Line(New Point3d(t, 0, 0), New Point3d(Length0, 0, 0))
            b1.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, b1)
        End If
        If Length1 > t Then
            ' fi is the direction of leg 1 in radians, 180 - Angle degrees from the x axis; for
            ' Angle 90 it is π/2.
            Dim fi As Double = (Math.PI * (180 - Angle) / 180)
            Dim b As New Line(New Point3d(Length0 * Math.Cos(fi), Length0 * Math.Sin(fi), 0), New Point3d(Length1 * Math.Cos(fi), Length1 * Math.Sin(fi), 0))
            b.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, b)
        End If
    End Sub

End Class
End Namespace
