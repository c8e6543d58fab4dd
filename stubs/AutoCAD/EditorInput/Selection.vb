' Stand-in for the host's selection sets, selection filters and selection events (EditorInput).

Namespace EditorInput

    ''' <summary>
    ''' Carries only the ObjectId, while AutoCAD's SelectedObject also reports how the object was
    ''' picked (SelectionMethod) and a graphics-system marker.
    ''' </summary>
    Public Class SelectedObject
        Public ReadOnly Property ObjectId As DatabaseServices.ObjectId

        Friend Sub New(id As DatabaseServices.ObjectId)
            ObjectId = id
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of SelectedObject)

        Friend Sub New(ids As IEnumerable(Of DatabaseServices.ObjectId))
            For Each id As DatabaseServices.ObjectId In ids
                m_Items.Add(New SelectedObject(id))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return m_Items(index)
            End Get
        End Property

        Public Function GetObjectIds() As DatabaseServices.ObjectId()
            Return m_Items.Select(Function(o) o.ObjectId).ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Filter of a selection: a list of DXF conditions that must all hold. Code 0 is the entity
    ''' type name (a comma list, * wildcards allowed); code -4 "&lt;or" ... "or&gt;" wraps conditions
    ''' of which one must hold.
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly m_Values As DatabaseServices.TypedValue()

        Public Sub New(value As DatabaseServices.TypedValue())
            m_Values = value
        End Sub

        Friend Function Accepts(ent As DatabaseServices.Entity) As Boolean
            Dim i As Integer = 0
            Return Group(ent, i, "and>")
        End Function

        ''' <summary>Evaluates conditions from i up to the closing operator; an "or" group needs one, the rest all.</summary>
        Private Function Group(ent As DatabaseServices.Entity, ByRef i As Integer, closing As String) As Boolean
            Dim isOr As Boolean = closing = "or>"
            Dim result As Boolean = Not isOr
            While i < m_Values.Length
                Dim tv As DatabaseServices.TypedValue = m_Values(i)
                i += 1
                Dim ok As Boolean
                ' Only code 0 and the -4 operator <or are understood here, and any other code or
                ' operator throws; AutoCAD also filters on codes such as 8 (layer) and on
                ' operators such as <and, <not and <xor.
                If tv.TypeCode = -4 Then
                    Dim op As String = tv.Value.ToString().ToLowerInvariant()
                    If op = closing Then Return result
                    If op = "<or" Then
                        ok = Group(ent, i, "or>")
                    Else
                        Throw New ArgumentException("Unknown filter operator " & op)
                    End If
                ElseIf tv.TypeCode = 0 Then
                    ok = tv.Value.ToString().Split(","c).Any(Function(n) DxfName(ent) Like n.Trim().ToUpperInvariant())
                Else
                    Throw New ArgumentException("Unsupported filter code " & tv.TypeCode)
                End If
                result = If(isOr, result OrElse ok, result AndAlso ok)
            End While
            Return result
        End Function

        ''' <summary>The DXF type name of the entities the drawing holds.</summary>
        Friend Shared Function DxfName(ent As DatabaseServices.Entity) As String
            Select Case ent.GetType().Name
                Case "Line" : Return "LINE"
                Case "Circle" : Return "CIRCLE"
                Case "Arc" : Return "ARC"
                Case "Polyline" : Return "LWPOLYLINE"
                Case "Polyline3d" : Return "POLYLINE"
                Case "MText" : Return "MTEXT"
                Case "DBText" : Return "TEXT"
                Case "Hatch" : Return "HATCH"
                Case "AlignedDimension" : Return "DIMENSION"
                Case "BlockReference" : Return "INSERT"
                ' Other classes fall back to their upper-cased class name, so a RotatedDimension
                ' gives ROTATEDDIMENSION here, while AutoCAD reports DIMENSION for every dimension
                ' type.
                Case Else : Return ent.GetType().Name.ToUpperInvariant()
            End Select
        End Function
    End Class

    Public Class SelectionAddedEventArgs
        Inherits EventArgs

        Public ReadOnly Property AddedObjects As SelectionSet

        Friend Sub New(added As SelectionSet)
            AddedObjects = added
        End Sub
    End Class

    ''' <summary>Raised by nothing here: a typed selection only adds objects.</summary>
    Public Class SelectionRemovedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub SelectionAddedEventHandler(sender As Object, e As SelectionAddedEventArgs)
    Public Delegate Sub SelectionRemovedEventHandler(sender As Object, e As SelectionRemovedEventArgs)

End Namespace
