' Stand-in for the CAD host's display interface (Autodesk.AutoCAD.GraphicsInterface): Drawable (what
' can be shown; database objects are drawables), WorldDraw/ViewportDraw with the Geometry a jig
' draws into, and the Viewport's scale. Without a screen, the geometry records what is drawn.
Namespace GraphicsInterface

    Public Class Drawable
        Inherits Global.Autodesk.AutoCAD.Runtime.RXObject

        ''' <summary>
        ''' The object id of a database object; database objects override it.
        ''' </summary>
        Public Overridable ReadOnly Property Id() As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId
            Get
                Return Nothing
            End Get
        End Property

    End Class

    Public Class Geometry
        Inherits Global.Autodesk.AutoCAD.Runtime.RXObject

        ''' <summary>
        ''' What was drawn, in order: drawables, and Point3d arrays for lines and polylines.
        ''' </summary>
        Friend ReadOnly Drawn As New List(Of Object)

        Public Function Draw(ByVal value As Drawable) As Boolean
            Drawn.Add(value)
            Return True
        End Function

        Public Function WorldLine(ByVal startPoint As Global.Autodesk.AutoCAD.Geometry.Point3d, ByVal endPoint As Global.Autodesk.AutoCAD.Geometry.Point3d) As Boolean
            Drawn.Add(New Global.Autodesk.AutoCAD.Geometry.Point3d() {startPoint, endPoint})
            Return True
        End Function

        Public Function Polyline(ByVal points As Global.Autodesk.AutoCAD.Geometry.Point3dCollection, ByVal normal As Global.Autodesk.AutoCAD.Geometry.Vector3d, ByVal subEntityMarker As IntPtr) As Boolean
            Drawn.Add(points.ToArray())
            Return True
        End Function

        ''' <summary>
        ''' The model transforms in force, the last pushed on top; what is drawn is recorded as given.
        ''' </summary>
        Friend ReadOnly ModelTransforms As New Stack(Of Global.Autodesk.AutoCAD.Geometry.Matrix3d)

        Public Function PushModelTransform(ByVal matrix As Global.Autodesk.AutoCAD.Geometry.Matrix3d) As Boolean
            ModelTransforms.Push(matrix)
            Return True
        End Function

        Public Function PopModelTransform() As Boolean
            ModelTransforms.Pop()
            Return True
        End Function

    End Class

    Public Class WorldGeometry
        Inherits Geometry
    End Class

    Public Class CommonDraw
        Inherits Global.Autodesk.AutoCAD.Runtime.RXObject
    End Class

    Public Class WorldDraw
        Inherits CommonDraw

        Private ReadOnly m_Geometry As New WorldGeometry

        Public ReadOnly Property Geometry() As WorldGeometry
            Get
                Return m_Geometry
            End Get
        End Property

    End Class

    Public Class ViewportDraw
        Inherits CommonDraw

        Private ReadOnly m_Viewport As Viewport

        Public Sub New(ByVal viewport As Viewport)
            m_Viewport = viewport
        End Sub

        Public ReadOnly Property Viewport() As Viewport
            Get
                Return m_Viewport
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A view showing pixelsPerUnit screen pixels per drawing unit, the same everywhere (a
    ''' parallel view).
    ''' </summary>
    Public Class Viewport
        Inherits Global.Autodesk.AutoCAD.Runtime.RXObject

        Private ReadOnly m_PixelsPerUnit As Double

        Public Sub New(ByVal pixelsPerUnit As Double)
            m_PixelsPerUnit = pixelsPerUnit
        End Sub

        Public Function GetNumPixelsInUnitSquare(ByVal point As Global.Autodesk.AutoCAD.Geometry.Point3d) As Global.Autodesk.AutoCAD.Geometry.Point2d
            Return New Global.Autodesk.AutoCAD.Geometry.Point2d(m_PixelsPerUnit, m_PixelsPerUnit)
        End Function

    End Class

End Namespace
