Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Drawing

Namespace Objects

    ''' <summary>
    ''' A symbol placed on the drawing as a block whose definition is named by TypeId (copied from
    ''' the template when the drawing lacks it), for example a fixed pipe holder.
    ''' </summary>
    Public MustInherit Class Sign
        Inherits Wrapper

        Private m_TypeId As String
        Private m_Name As String
        Private m_Generated As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        ''' <summary>
        ''' Creates a T, lets the user place it and stores it; a cancelled placement leaves nothing
        ''' in the drawing.
        ''' </summary>
        Public Shared Sub CreateSign(Of T As {Sign, New})(ByVal ed As Editor)
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = ed.Document
            Dim s As New T
            Using ent As Entity = s.CreateEntity(doc)
                If s.CreateByEditor(ed, ent) Is Nothing Then
                    ent.Erase()
                Else
                    s.m_Handle = ent.Handle
                    s.Modified(doc)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Inserts the sign's block at the origin of model space.
        ''' </summary>
        Public Function CreateEntity(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Entity
            Dim btr As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(doc, m_TypeId)
            If btr Is Nothing OrElse btr.IsErased Then
                WrapperCache.Instance.CloneBlockFromTemplate(doc, m_TypeId)
                btr = WrapperCache.Instance.GetBlockTableRecord(doc, m_TypeId)
            End If
            If btr Is Nothing Then
                Throw New System.Exception("Blokktábla rekord nem elérhető!")
            End If
            Return WrapperCache.Instance.CreateBlock(doc, btr.ObjectId, Point3d.Origin)
        End Function

        ''' <summary>
        ''' The user drags the entity to its insertion point; Nothing when cancelled.
        ''' </summary>
        Protected Overridable Function CreateByEditor(ByVal e As Editor, ByVal ent As Entity) As EntJig
            Dim jig As New EntJig(ent)
            If e.Drag(jig).Status <> PromptStatus.OK Then Return Nothing
            Return jig
        End Function

        <WrapperProperty(Category:="Kereskedelmi adatok", Name:="Típuskód", Description:="Elem típuskódja")> _
        Public ReadOnly Property TypeId As String
            Get
                Return m_TypeId
            End Get
        End Property

        <WrapperProperty(Category:="Egyéb", Name:="Név", Description:="Elem neve")> _
        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        <WrapperProperty(Category:="Egyéb", Name:="Generált", Description:="Automatikusan elhelyezve")> _
        Public ReadOnly Property Generated As Boolean
            Get
                Return m_Generated
            End Get
        End Property

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If String.Equals(name, "TypeId") Then m_TypeId = CStr(value)
            If String.Equals(name, "Name") Then m_Name = CStr(value)
            If String.Equals(name, "Generated") Then m_Generated = CBool(value)
        End Sub

        ' The block is the whole sign, so moving it changes nothing else.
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
