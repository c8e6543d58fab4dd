Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects

    ''' <summary>
    ''' A pipe line of a plan (HCAD_PLANPIPE, the vertical pipe plan): a pipe of a family, diameter
    ''' and system, with its riser (strang) number, drawn as a line.
    ''' </summary>
    Public Class PlanPipe
        Inherits Pipe

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

    End Class

    ''' <summary>
    ''' The block of an equipment on a plan; it keeps the type id of the equipment it shows.
    ''' </summary>
    Public Class PlanNonPipe
        Inherits Wrapper

        Private m_TypeId As String

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Sub Initialize(ByVal eq As Equipment)
            m_TypeId = eq.TypeId
        End Sub

        <WrapperProperty(Category:="Kereskedelmi adatok", Name:="Típuskód", Description:="Elem típuskódja")> _
        Public ReadOnly Property TypeId As String
            Get
                Return m_TypeId
            End Get
        End Property

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If String.Equals(name, "TypeId") Then m_TypeId = CStr(value)
        End Sub

        ' The block carries no connection data, so moving it changes nothing else.
        Protected Overrides Sub Rotate(ByVal e As Entity, ByVal angle As Double, ByVal axis As Vector3d, ByVal center As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Protected Overrides Sub Mirror(ByVal e As Entity, ByVal plane As Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Protected Overrides Sub Displace(ByVal e As Entity, ByVal v As Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Public Overrides Sub ApplyPlaceAndRotation(ByVal e As Entity, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

    End Class

End Namespace
