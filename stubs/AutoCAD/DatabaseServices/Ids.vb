' Stand-in for the host's object identity types: Handle (a drawing-wide number, shown in hex),
' ObjectId (a reference to an object of an open database), ObjectIdCollection, DBObjectCollection,
' IdMapping and IdPair (the source-to-clone pairs of a clone operation).
Namespace DatabaseServices

    Public Structure Handle
        Private ReadOnly m_Value As Long

        Public Sub New(value As Long)
            m_Value = value
        End Sub

        Public ReadOnly Property Value As Long
            Get
                Return m_Value
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_Value.ToString("X")
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Handle AndAlso DirectCast(obj, Handle).m_Value = m_Value
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return m_Value.GetHashCode()
        End Function

        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a.m_Value = b.m_Value
        End Operator

        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a.m_Value <> b.m_Value
        End Operator
    End Structure

    ''' <summary>
    ''' Refers to the object itself; the id stays valid while the object belongs to a database.
    ''' </summary>
    Public Structure ObjectId
        Friend ReadOnly Obj As DBObject

        Friend Sub New(o As DBObject)
            Obj = o
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.Database IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.IsErased
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                If Obj Is Nothing Then Return New Handle(0)
                Return Obj.Handle
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                If Obj Is Nothing Then Return Nothing
                Return Obj.Database
            End Get
        End Property

        Public Overrides Function Equals(o As Object) As Boolean
            Return TypeOf o Is ObjectId AndAlso DirectCast(o, ObjectId).Obj Is Obj
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Obj)
        End Function

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj Is b.Obj
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj IsNot b.Obj
        End Operator

        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly m_Ids As New List(Of ObjectId)

        Public Sub New()
        End Sub

        Public Sub New(ids As ObjectId())
            m_Ids.AddRange(ids)
        End Sub

        Public Function Add(id As ObjectId) As Integer
            m_Ids.Add(id)
            Return m_Ids.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Ids.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return m_Ids.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Ids.GetEnumerator()
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable(Of DBObject)

        Private ReadOnly m_Objects As New List(Of DBObject)

        ''' <summary>
        ''' Add is Friend in this stub, so plug-in code outside this assembly cannot call it and it
        ''' returns nothing, unlike AutoCAD, where DBObjectCollection.Add is public and returns the
        ''' new index.
        ''' </summary>
        Friend Sub Add(o As DBObject)
            m_Objects.Add(o)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of DBObject) Implements IEnumerable(Of DBObject).GetEnumerator
            Return m_Objects.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Objects.GetEnumerator()
        End Function
    End Class

    Public Structure IdPair
        Private ReadOnly m_Key As ObjectId, m_Value As ObjectId

        Friend Sub New(key As ObjectId, value As ObjectId)
            m_Key = key
            m_Value = value
        End Sub

        Public ReadOnly Property Key As ObjectId
            Get
                Return m_Key
            End Get
        End Property

        Public ReadOnly Property Value As ObjectId
            Get
                Return m_Value
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Filled by Database.DeepCloneObjects and WblockCloneObjects: one pair for every object cloned,
    ''' the ones asked for and the ones they own or need.
    ''' </summary>
    Public Class IdMapping
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable

        Private ReadOnly m_Pairs As New List(Of IdPair)
        Private ReadOnly m_Index As New Dictionary(Of ObjectId, Integer)

        Friend Sub Add(pair As IdPair)
            m_Index(pair.Key) = m_Pairs.Count
            m_Pairs.Add(pair)
        End Sub

        Friend Function Contains(key As ObjectId) As Boolean
            Return m_Index.ContainsKey(key)
        End Function

        Default Public ReadOnly Property Item(key As ObjectId) As IdPair
            Get
                Return m_Pairs(m_Index(key))
            End Get
        End Property

        Public Overridable Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Pairs.GetEnumerator()
        End Function
    End Class

End Namespace
