' Stand-in for the host's small value types of the database API: the enumerations the plug-in
' names (open modes, line weights, DXF and LISP type codes, hatch and polyline kinds, file
' versions, clone modes), TypedValue and ResultBuffer (typed value lists, as in Xrecords and LISP
' calls), Extents3d (a bounding box) and DatabaseSummaryInfo.
Namespace DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    ''' <summary>Line weights in hundredths of a millimetre; negative values are the inherited ones.</summary>
    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight009 = 9
        LineWeight035 = 35
        LineWeight200 = 200
    End Enum

    Public Enum DwgVersion
        Current = 0
        AC1027 = 29
    End Enum

    Public Enum DuplicateRecordCloning
        Ignore = 1
        Replace = 2
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
    End Enum

    Public Enum HatchLoopTypes
        [Default] = 0
    End Enum

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
    End Enum

    ''' <summary>Group codes: 0 is the entity type name, -4 a conditional operator of a filter.</summary>
    Public Enum DxfCode
        Start = 0
        [Operator] = -4
    End Enum

    Public Enum LispDataType
        None = 5000
        [Double] = 5001
        Text = 5005
    End Enum

    Public Structure TypedValue
        Private ReadOnly m_TypeCode As Short
        Private ReadOnly m_Value As Object

        Public Sub New(typeCode As Integer, value As Object)
            m_TypeCode = CShort(typeCode)
            m_Value = value
        End Sub

        Public ReadOnly Property TypeCode As Short
            Get
                Return m_TypeCode
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return m_Value
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "(" & m_TypeCode & "," & Convert.ToString(m_Value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable(Of TypedValue)

        Private ReadOnly m_Values As New List(Of TypedValue)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray values As TypedValue())
            m_Values.AddRange(values)
        End Sub

        Public Sub Add(value As TypedValue)
            m_Values.Add(value)
        End Sub

        ''' <summary>
        ''' AsArray is Friend in this stub, so plug-in code outside this assembly cannot call it,
        ''' unlike AutoCAD, where ResultBuffer.AsArray is public.
        ''' </summary>
        Friend Function AsArray() As TypedValue()
            Return m_Values.ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return m_Values.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Values.GetEnumerator()
        End Function
    End Class

    Public Structure Extents3d
        Private ReadOnly m_Min As Geometry.Point3d, m_Max As Geometry.Point3d

        Public Sub New(min As Geometry.Point3d, max As Geometry.Point3d)
            m_Min = min
            m_Max = max
        End Sub

        Public ReadOnly Property MinPoint As Geometry.Point3d
            Get
                Return m_Min
            End Get
        End Property

        Public ReadOnly Property MaxPoint As Geometry.Point3d
            Get
                Return m_Max
            End Get
        End Property

        ''' <summary>The box around all the points; an empty list throws.</summary>
        Friend Shared Function Around(points As IEnumerable(Of Geometry.Point3d)) As Extents3d
            Dim first = True
            Dim x0, y0, z0, x1, y1, z1 As Double
            For Each p In points
                If first OrElse p.X < x0 Then x0 = p.X
                If first OrElse p.Y < y0 Then y0 = p.Y
                If first OrElse p.Z < z0 Then z0 = p.Z
                If first OrElse p.X > x1 Then x1 = p.X
                If first OrElse p.Y > y1 Then y1 = p.Y
                If first OrElse p.Z > z1 Then z1 = p.Z
                first = False
            Next
            If first Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
            Return New Extents3d(New Geometry.Point3d(x0, y0, z0), New Geometry.Point3d(x1, y1, z1))
        End Function
    End Structure

    Public Structure DatabaseSummaryInfo
        Private ReadOnly m_Author As String, m_LastSavedBy As String

        Friend Sub New(author As String, lastSavedBy As String)
            m_Author = author
            m_LastSavedBy = lastSavedBy
        End Sub

        Public ReadOnly Property Author As String
            Get
                Return m_Author
            End Get
        End Property

        Public ReadOnly Property LastSavedBy As String
            Get
                Return m_LastSavedBy
            End Get
        End Property
    End Structure

End Namespace
