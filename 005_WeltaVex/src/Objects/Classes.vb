' Holds small value records used by the wrapper objects: a comparer that orders
' LaminatedDetailStruct values by their num field, two property holders for layers and openings,
' and a roof drain entry that carries a drawing handle. The holders do no validation. Their
' SetValue methods match each property name with String.Equals, which is ordinal and
' case-sensitive even under Option Compare Text, so a misspelled or differently cased name is
' silently ignored.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Imports WeltaVex.Extensions.Frequent
Imports WeltaVex.ProjectMan

Namespace Objects

    Public Class LaminatedDetailStructComparer
        Implements System.Collections.Generic.IComparer(Of LaminatedDetailStruct)

        ''' <summary>
        ''' Uses explicit less-than and greater-than tests instead of subtracting the two values, so
        ''' extreme pairs such as Int32.MinValue and 1 still order correctly. Equal num values
        ''' return 0, so List.Sort, which is not stable, gives no fixed order among them.
        ''' </summary>
        Public Function Compare(x As LaminatedDetailStruct, y As LaminatedDetailStruct) As Int32 Implements System.Collections.Generic.IComparer(Of LaminatedDetailStruct).Compare
            If x.num < y.num Then
                Return -1
            ElseIf x.num > y.num Then
                Return 1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Layer record whose fields can be written either through the property setters or by name
    ''' through SetValue; both paths write the same backing fields.
    ''' </summary>
    Public Class LaminatedDetail
        Implements IBackDoorUpdateable

#Region " Public members"

        Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)

        End Sub

        '       id, Thickness, lambda, num, name

        <WrapperProperty()> _
        Public Property ID() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal value As Integer)
                m_ID = value
            End Set
        End Property

        <WrapperProperty()> _
        Public Property Thickness() As Double
            Get
                Return m_Thickness
            End Get
            Set(ByVal value As Double)
                m_Thickness = value
            End Set
        End Property

        <WrapperProperty()> _
        Public Property lambda() As Double
            Get
                Return m_lambda
            End Get
            Set(ByVal value As Double)
                m_lambda = value
            End Set
        End Property

        <WrapperProperty()> _
        Public Property num() As Integer
            Get
                Return m_num
            End Get
            Set(ByVal value As Integer)
                m_num = value
            End Set
        End Property

        <WrapperProperty()> _
        Public Property name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        ''' <summary>
        ''' Each If is tested on its own with no early exit, and unknown names fall through
        ''' unchanged. CInt rounds half to even, so 2.5 given for "num" is stored as 2, and a value
        ''' that cannot be converted throws here.
        ''' </summary>
        Public Sub SetValue(ByVal name As String, ByVal value As Object) Implements IBackDoorUpdateable.SetValue
            If name.Equals("ID") Then m_ID = CInt(value)
            If name.Equals("Thickness") Then m_Thickness = CDbl(value)
            If name.Equals("lambda") Then m_lambda = CDbl(value)
            If name.Equals("num") Then m_num = CInt(value)
            If name.Equals("name") Then m_name = CStr(value)
        End Sub

#End Region

#Region "Private members"

        Private m_ID As Integer
        Private m_Thickness As Double
        Private m_lambda As Double
        Private m_num As Integer
        Private m_name As String

#End Region

    End Class

    ''' <summary>
    ''' Opening record whose owner and index are fixed at construction; every other property is
    ''' read-only, so SetValue is the only way to fill them.
    ''' </summary>
    Public Class Opening
        Implements IBackDoorUpdateable

#Region " Public members"

        ''' <summary>
        ''' The owner is kept as an untyped Object, and the index is stored without any range check.
        ''' </summary>
        Public Sub New(ByVal aOwner As Object, ByVal aIndex As Integer)
            m_Owner = aOwner
            m_Index = aIndex
        End Sub

        Public ReadOnly Property Owner() As Object
            Get
                Return m_Owner
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property Index() As Integer
            Get
                Return m_Index
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property OpeningType() As String
            Get
                Return m_OpeningType
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property Width() As Double
            Get
                Return m_Width
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property Height() As Double
            Get
                Return m_Height
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property U() As Double
            Get
                Return m_U
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property Piece() As Integer
            Get
                Return m_Piece
            End Get
        End Property

        ''' <summary>
        ''' Owner and Index are not among the accepted names, so only the constructor sets them;
        ''' matching is case-sensitive despite Option Compare Text.
        ''' </summary>
        Public Sub SetValue(ByVal name As String, ByVal value As Object) Implements IBackDoorUpdateable.SetValue
            If name.Equals("OpeningType") Then m_OpeningType = CStr(value)
            If name.Equals("Width") Then m_Width = CDbl(value)
            If name.Equals("Height") Then m_Height = CDbl(value)
            If name.Equals("U") Then m_U = CDbl(value)
            If name.Equals("Piece") Then m_Piece = CInt(value)
        End Sub

#End Region

#Region "Private members"

        Private m_Owner As Object
        Private m_Index As Integer

        ' Window: like the wall or roof windows
        ' You would want to query and modify some similar values
        Private m_OpeningType As String
        Private m_Width As Double
        Private m_Height As Double
        Private m_U As Double
        Private m_Piece As Integer

#End Region

    End Class

    ''' <summary>
    ''' Entry in a roof's drain list; Roof treats a zero handle value as an empty slot and skips
    ''' such entries when counting or loading drains.
    ''' </summary>
    Public Class RoofDrainItem
        Inherits Item

        Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
            MyBase.New(aOwner, aIndex)
        End Sub

        ''' <summary>
        ''' Read-only here; Roof passes new values for it through SetValue under the name "Handle".
        ''' </summary>
        <WrapperProperty()> _
        Public ReadOnly Property Handle() As Handle
            Get
                Return m_Handle
            End Get
        End Property

        Private m_Handle As Handle
    End Class

End Namespace
