' Collects points for a closed outline while rubber-banding from the first point, then can turn
' the outline and a text stamp into a named block inserted at that first point. Sampler only
' records the cursor position; the caller commits it with AcceptPoint, which reports when the
' start point is picked again. CreatePoly builds a closed 3D polyline from the collected points,
' and SetStamp builds the text. CreateBlockTableRecord puts both into a new block definition.
' SetStamp must run before it, and CreatePoly must run before it if the outline is wanted.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.ComponentModel
Imports WeltaVex.Objects
Imports WeltaVex.Drawing

Public Class PolygonJig
    Inherits DrawJig

#Region "Fields"
    ''' <summary>
    ''' Accepted vertices in pick order; the cursor point stays separate in _endPoint until it is
    ''' accepted.
    ''' </summary>
    Dim _points As New Point3dCollection
    Dim startPoint As Point3d
    Private _endPoint As Point3d
    Private state As PolyJigState = PolyJigState.StartPoint
    Private m_Text As Autodesk.AutoCAD.DatabaseServices.MText
    Dim m_System As Integer
    Private m_poly As Polyline3d
#End Region
#Region "Ctor"
    Public Sub New(s As Integer)
        m_System = s
    End Sub
#End Region

#Region "Properties"

    Public Property EndPoint() As Point3d
        Get
            Return _endPoint
        End Get
        Set(ByVal value As Point3d)
            _endPoint = value
        End Set
    End Property

    Public ReadOnly Property Points As Point3dCollection
        Get
            Return _points
        End Get
    End Property

    Public ReadOnly Property Poly As Polyline3d
        Get
            Return m_poly
        End Get
    End Property
#End Region

#Region "Accept"


    ''' <summary>
    ''' The first call records the start and switches to NextPoint. After that, a point equal to the
    ''' start returns True to signal closure and is not added again; other points are appended and
    ''' the caller gets False.
    ''' </summary>
    Public Function AcceptPoint() As Boolean
        If state = PolyJigState.StartPoint Then
            Points.Add(_endPoint)
            startPoint = _endPoint
            state = PolyJigState.NextPoint
        Else
            If startPoint.Equals(_endPoint) Then
                Return True
            Else
                Points.Add(_endPoint)
            End If
        End If

    End Function

#End Region

#Region "Overrides"

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        ' This method is called once for every "frame" as the user moves the mouse
        ' We use the JigPromptPointOptions class to ask for a single point, but
        ' with a specific message and a reference point from which to "rubber-band"

        Dim po As New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions()

        With po
            .UserInputControls = (UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates)
            .Message = "Válasszon beillesztési pontot!"
            ' Before the first accept, startPoint is still the origin and serves only as the
            ' rubber-band base.
            .BasePoint = startPoint
            .UseBasePoint = True
        End With

        ' Get the point itself, storing it in our class-level variable
        EndPoint = prompts.AcquirePoint(po).Value
        Return SamplerStatus.OK

    End Function

    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        ' Nothing is previewed until the first point is accepted.
        If state = PolyJigState.StartPoint Then Return True

        Dim draw_Points = New Point3dCollection()
        Dim pt2d As Point3d
        For Each pt2d In _points
            draw_Points.Add(pt2d)
        Next

        ' The live cursor point is added to a copy, so the preview never changes the accepted
        ' points.
        draw_Points.Add(_endPoint)
        Return draw.Geometry.Polyline(draw_Points, Vector3d.ZAxis, IntPtr.Zero)

    End Function

#End Region

#Region "Methods"
    Public Sub SetStamp(text As String, size As Double, Optional height As Double = 0)
        Me.m_Text = New Autodesk.AutoCAD.DatabaseServices.MText()
        ' height lifts the text along Z from the origin.
        Me.m_Text.Location = Point3d.Origin + height * Vector3d.ZAxis
        Me.m_Text.Contents = text
        Me.m_Text.SetDatabaseDefaults()
        Me.m_Text.TextHeight = size
        ' The layer comes from the system number passed to the constructor.
        DrawingManager.Instance.SetLayer(m_Text, m_System)
    End Sub

    Public Function CreateBlockTableRecord(name As String) As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Dim blkTblRec As BlockTableRecord = WrapperCache.Instance.CreateBlockTableRecord(DrawingManager.Instance.Document, name)

        ' ByBlock color lets the inserted reference's color control both the text and the outline.
        m_Text.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, blkTblRec, m_Text)
        If m_poly IsNot Nothing Then
            m_poly.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
            WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, blkTblRec, m_poly)
        End If

        ' The block origin is the first picked point, and the reference is inserted at that same
        ' point.
        blkTblRec.Origin = startPoint

        Return WrapperCache.Instance.CreateBlock(DrawingManager.Instance.Document, blkTblRec.ObjectId, startPoint)
    End Function

    Public Sub CreatePoly()
        ' Closed is True, so the last vertex joins back to the first without the start point being
        ' repeated.
        m_poly = New Polyline3d(Poly3dType.SimplePoly, Points, True)
        DrawingManager.Instance.SetLayer(m_poly, m_System)
    End Sub

#End Region

#Region "Enums"

    Private Enum PolyJigState
        StartPoint
        NextPoint
        Closed
    End Enum

#End Region

End Class
