' Models a tee with three ends: connection 0 along +X, connection 1 at the angle read from the
' data set, and connection 2 at 180°, opposite connection 0. It counts as insertable into a pipe
' only when ends 0 and 2 have equal diameters, and then end 2 is named as the end opposite end 0.
' Option Compare Text makes the = comparison of those diameter strings case-insensitive, while
' String.Equals in SetValue stays ordinal.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Database
Imports WeltaVex.Objects

Namespace Objects
    Public Class Tee
        Inherits Fitting
        Implements Insertable
        ''' <summary>
        ''' These public fields can be changed directly as well as through SetValue.
        ''' </summary>
        Public m_Angle As Double
        Public m_CanInsertToPipe As Boolean
        Public m_InsertToPipeConnection As Integer
        Public m_InsertToPipeSymmetric As Boolean
#Region "Properties"

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "Tee"
            End Get
        End Property

        Public Overrides ReadOnly Property NameOfType() As String
            Get
                Return "T-Idom"
            End Get
        End Property
#Region "Serialization"
        Public Sub New()

        End Sub
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub
#End Region

        'Read base Property 1
        <WrapperProperty(Category:="Kapcsolatok", Name:="Átmérő1 [mm]", Description:="1 ssz. kapcsolat átmérője")>
        Public ReadOnly Property Diameter1() As String
            Get
                Return m_Diameter1
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Hossz1 [mm]", Description:="1 ssz. kapcsolat hossza")>
        Public ReadOnly Property Length1() As Double
            Get
                Return m_Length1
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás1", Description:="1 ssz. kapcsolat csatlakozása", Domain:="Connectivity")>
        Public ReadOnly Property Connectivity1() As Integer
            Get
                Return m_Connectivity1
            End Get
        End Property


        <WrapperProperty(Category:="Kapcsolatok", Name:="Átmérő2 [mm]", Description:="2 ssz. kapcsolat átmérője")>
        Public ReadOnly Property Diameter2() As String
            Get
                Return m_Diameter2
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Hossz2 [mm]", Description:="2 ssz. kapcsolat hossza")>
        Public ReadOnly Property Length2() As Double
            Get
                Return m_Length2
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás2", Description:="2 ssz. kapcsolat csatlakozása", Domain:="Connectivity")>
        Public ReadOnly Property Connectivity2() As Integer
            Get
                Return m_Connectivity2
            End Get
        End Property

        'End: Read base Property 1

        'Begin: Properties
        <WrapperProperty(Category:="Geometria", Name:="Szög [°]", Description:="T-idom szöge (végpont 1 ssz.)")>
        Public ReadOnly Property Angle() As Double
            Get
                Return m_Angle
            End Get
        End Property

        <WrapperProperty(Category:="Geometria", Name:="Csőbe illeszthető", Description:="Megmutatja hogy a fitting illeszthető ehhez a csőhöz")>
        Public ReadOnly Property CanInsertToPipe() As Boolean Implements Insertable.CanInsertToPipe
            Get
                Return m_CanInsertToPipe
            End Get
        End Property

        <WrapperProperty(Category:="Geometria", Name:="Ellentétes kapcsolat", Description:="Megmutatja melyik a 0 ssz. végpont ellentétes végpontja")>
        Public ReadOnly Property InsertToPipeConnection() As Integer Implements Insertable.InsertToPipeConnection
            Get
                Return m_InsertToPipeConnection
            End Get
        End Property

        <WrapperProperty(Category:="Geometria", Name:="Szimmetrikus", Description:="Ez az idom szimmetrikus?")>
        Public ReadOnly Property InsertToPipeSymmetric() As Boolean Implements Insertable.InsertToPipeSymmetric
            Get
                Return m_InsertToPipeSymmetric
            End Get
        End Property
#End Region 'End: Properties

        ''' <summary>
        ''' Replaces the connection list before the base Init adds connection 0, so a repeated Init
        ''' does not keep old connections and the list order is 0, 1, 2. The base Init must come
        ''' before CreateConnection because ends 1 and 2 fall back to index 0 values.
        ''' </summary>
        Protected Overrides Sub Init(ds As Database.Table.Index.IndexDataSet)
            m_Connections = New List(Of PipeSystemConnection)
            MyBase.Init(ds)
            m_Angle = CDbl(ds.Fields.FieldByName("angle").Value)
            Me.CreateConnection(ds, 1, m_Angle)
            ' 180° puts end 2 at (-Length2, 0, 0), facing -X. With an angle of 90, end 1 points
            ' along +Y.
            Me.CreateConnection(ds, 2, 180)
            ' If the diameters differ, only CanInsertToPipe is cleared. InsertToPipeConnection and
            ' InsertToPipeSymmetric keep their earlier values, and symmetric is read only in the
            ' matching case.
            If Diameter0 = Diameter2 Then
                m_CanInsertToPipe = True
                m_InsertToPipeConnection = 2
                m_InsertToPipeSymmetric = CBool(ds.Fields.FieldByName("symmetric").Value)
            Else
                m_CanInsertToPipe = False
            End If
        End Sub

        ''' <summary>
        ''' This only stores the values. Connections are built solely in Init, so a changed Angle
        ''' does not move end 1 here.
        ''' </summary>
        Public Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
            If String.Equals(name, "Angle") Then
                m_Angle = CDbl(value)
            End If
            If String.Equals(name, "CanInsertToPipe") Then
                m_CanInsertToPipe = CBool(value)
            End If
            If String.Equals(name, "InsertToPipeConnection") Then
                m_InsertToPipeConnection = CInt(value)
            End If
            If String.Equals(name, "InsertToPipeSymmetric") Then
                m_InsertToPipeSymmetric = CBool(value)
            End If
        End Sub
    End Class
End Namespace
