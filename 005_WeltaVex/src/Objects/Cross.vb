' Models a cross fitting, a Fitting with three extra connections, each set up from an angle stored
' in its index record. Init lets the base class load its own record fields first, then reads
' angle0, angle1 and angle2 and creates connections 1 to 3 from them. It then decides whether the
' cross can be inserted into a straight pipe, which it allows when connections 0 and 2 have equal
' diameters. SetValue updates the local fields by property name after the base class has handled
' the call. Option Compare Text makes VB's = and Like on strings case-insensitive; the
' String.Equals calls in SetValue are not affected by it and stay case-sensitive.
Option Compare Text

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
Public Class Cross
    Inherits Fitting
    Implements Insertable

    ''' <summary>
    ''' Angles in degrees, read from the angle0, angle1 and angle2 fields and used for connections
    ''' 1, 2 and 3 in that order.
    ''' </summary>
    Private m_Angle0 As Double
    Private m_Angle1 As Double
    Private m_Angle2 As Double
    ''' <summary>
    ''' Fill the Insertable members: whether the cross can go into a pipe run, which connection lies
    ''' opposite connection 0, and whether the fitting is symmetric.
    ''' </summary>
    Private m_CanInsertToPipe As Boolean
    Private m_InsertToPipeConnection As Integer
    Private m_InsertToPipeSymmetric As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "Cross"
        End Get
    End Property

    Public Overrides ReadOnly Property NameOfType() As String
        Get
            Return "Keresztidom"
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

    <WrapperProperty(Category:="Kapcsolatok", Name:="Átmérő2 [mm]", Description:="2 ssz. kapcsolat átmérője")> _
    Public ReadOnly Property Diameter2() As String
        Get
            Return m_Diameter2
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Hossz2 [mm]", Description:="2 ssz. kapcsolat hossza")> _
    Public ReadOnly Property Length2() As Double
        Get
            Return m_Length2
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás2", Description:="2 ssz. kapcsolat csatlakozása", Domain:="Connectivity")> _
    Public ReadOnly Property Connectivity2() As Integer
        Get
            Return m_Connectivity2
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Átmérő3 [mm]", Description:="3 ssz. kapcsolat átmérője")> _
    Public ReadOnly Property Diameter3() As String
        Get
            Return m_Diameter3
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Hossz3 [mm]", Description:="3 ssz. kapcsolat hossza")> _
    Public ReadOnly Property Length3() As Double
        Get
            Return m_Length3
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás3", Description:="3 ssz. kapcsolat csatlakozása", Domain:="Connectivity")> _
    Public ReadOnly Property Connectivity3() As Integer
        Get
            Return m_Connectivity3
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Szög [°]", Description:="Idom első szöge (végpont 1 ssz.)")> _
    Public ReadOnly Property Angle0() As Double
        Get
            Return m_Angle0
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Szög2 [°]", Description:="Idom második szöge (végpont 2 ssz.)")> _
    Public ReadOnly Property Angle1() As Double
        Get
            Return m_Angle1
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Szög3 [°]", Description:="Keresztidom harmadik szöge (végpont 3 ssz.)")> _
    Public ReadOnly Property Angle2() As Double
        Get
            Return m_Angle2
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Csőbe illeszthető", Description:="Megmutatja hogy a fitting illeszthető ehhez a csőhöz")> _
    Public ReadOnly Property CanInsertToPipe() As Boolean Implements Insertable.CanInsertToPipe
        Get
            Return m_CanInsertToPipe
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Ellentétes kapcsolat", Description:="Megmutatja melyik a 0 ssz. végpont ellentétes végpontja")> _
    Public ReadOnly Property InsertToPipeConnection() As Integer Implements Insertable.InsertToPipeConnection
        Get
            Return m_InsertToPipeConnection
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", Name:="Szimmetrikus", Description:="Ez az idom szimmetrikus?")> _
    Public ReadOnly Property InsertToPipeSymmetric() As Boolean Implements Insertable.InsertToPipeSymmetric
        Get
            Return m_InsertToPipeSymmetric
        End Get
    End Property

    Protected Overrides Sub Init(ByVal ds As Index.IndexDataSet)
        ' The base call must come first, because the diameter comparison below reads Diameter0,
        ' which the base class provides.
        MyBase.Init(ds)

        ' CDbl throws if a field holds DBNull or text that is not numeric, and Init then stops
        ' partway with only some connections created.
        m_Angle0 = CDbl(ds.Fields.FieldByName("angle0").Value)
        CreateConnection(ds, 1, m_Angle0)
        m_Angle1 = CDbl(ds.Fields.FieldByName("angle1").Value)
        CreateConnection(ds, 2, m_Angle1)
        m_Angle2 = CDbl(ds.Fields.FieldByName("angle2").Value)
        ' The third angle is stored measured the other way round, so it is mirrored: an angle2 of
        ' 90 creates connection 3 at 270.
        CreateConnection(ds, 3, 360 - m_Angle2)

        'illeszthetoseg cso kozzepebe atmeroazonossag eseten
        If Diameter0 = Diameter2 Then
            m_CanInsertToPipe = True
            m_InsertToPipeConnection = 2
            m_InsertToPipeSymmetric = CBool(ds.Fields.FieldByName("symmetric").Value)
        Else
            m_CanInsertToPipe = False
        End If
    End Sub

    ''' <summary>
    ''' Only the stored fields change here. The connections built in Init keep the angles they were
    ''' created with.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)
        If String.Equals(name, "Angle0") Then : m_Angle0 = CDbl(value) : End If
        If String.Equals(name, "Angle1") Then : m_Angle1 = CDbl(value) : End If
        If String.Equals(name, "Angle2") Then : m_Angle2 = CDbl(value) : End If
        If String.Equals(name, "CanInsertToPipe") Then : m_CanInsertToPipe = CBool(value) : End If
        If String.Equals(name, "InsertToPipeConnection") Then : m_InsertToPipeConnection = CInt(value) : End If
        If String.Equals(name, "InsertToPipeSymmetric") Then : m_InsertToPipeSymmetric = CBool(value) : End If
    End Sub
End Class
End Namespace
