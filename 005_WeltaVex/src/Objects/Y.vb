' Y models a Y branch fitting with two angled branches. Its data comes from the "Y" table, and the
' properties expose the diameters, lengths and connection types of branches 1 and 2 held by the
' base class. Init reads the angles from the record and creates a connection for each branch. The
' second branch receives its angle mirrored as 360 minus the stored value. SetValue restores the
' angles without rebuilding connections.
Option Compare Text

Imports WeltaVex.Database.Table.Index
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
'***************************************************************************************************************************************
'***
'*** víz csapadék szennyvíz Y elágazás
'***
'***    angle0 - a 0. számú bekötési ponthoz tartozó szög
'***    angle1 - az 1. számú bekötési ponthoz tartozó szög
'***
'*** varratos, műanyag idom
'***
Public Class Y
    Inherits Fitting

    '**befoglaló téglatest:******************************************************
    '  _________________        ______
    ' |        _____    | .     |    \      .
    ' | .     |     \   |      |..   \      |
    ' |      |    ..   \  |      |   .. \     |oszlop méret
    ' |_____|_____  \___\|      |______\____|     .
    ' |---oszlop méret---|.		  |		|	
    '	szélesség		hossz		szélesség
    '****************************************************************************

#Region "Own Data"

    ''' <summary>
    ''' Both angles are in degrees, as the property captions state.
    ''' </summary>
    Private m_Angle0 As Double
    Private m_Angle1 As Double

#End Region

#Region "Properties"

    Public Overrides ReadOnly Property TableName As String
        Get
            Return "Y"
        End Get
    End Property

    Public Overrides ReadOnly Property NameOfType As String
        Get
            Return "Y"
        End Get
    End Property

    ''' <summary>
    ''' These properties only expose branch data held in base class fields, labelled for the
    ''' property display.
    ''' </summary>
    <WrapperProperty(Category:="Kapcsolatok", _
                     Name:="Átmérő1 [mm]", _
                     Description:="1 ssz. kapcsolat átmérője")> _
    Public ReadOnly Property Diameter1 As String
        Get
            Return m_Diameter1
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", _
                     Name:="Hossz1 [mm]", _
                     Description:="1 ssz. kapcsolat hossza")> _
    Public ReadOnly Property Length1 As Double
        Get
            Return m_Length1
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", _
                     Name:="Kapcsolódás1", _
                     Description:="1 ssz. kapcsolat csatlakozása", _
                     Domain:="Connectivity")> _
    Public ReadOnly Property Connectivity1 As Integer
        Get
            Return m_Connectivity1
        End Get
    End Property


    <WrapperProperty(Category:="Kapcsolatok", _
                     Name:="Átmérő2 [mm]", _
                     Description:="2 ssz. kapcsolat átmérője")> _
    Public ReadOnly Property Diameter2 As String
        Get
            Return m_Diameter2
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", _
                     Name:="Hossz2 [mm]", _
                     Description:="2 ssz. kapcsolat hossza")> _
    Public ReadOnly Property Length2 As Double
        Get
            Return m_Length2
        End Get
    End Property

    <WrapperProperty(Category:="Kapcsolatok", _
                     Name:="Kapcsolódás2", _
                     Description:="2 ssz. kapcsolat csatlakozása", _
                     Domain:="Connectivity")> _
    Public ReadOnly Property Connectivity2 As Integer
        Get
            Return m_Connectivity2
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", _
                     Name:="Szög [°]", _
                     Description:="Idom első szöge (végpont 1 ssz.)")> _
    Public ReadOnly Property Angle0 As Double
        Get
            Return m_Angle0
        End Get
    End Property

    <WrapperProperty(Category:="Geometria", _
                     Name:="Szög2 [°]", _
                     Description:="Idom második szöge (végpont 2 ssz.)")> _
    Public ReadOnly Property Angle1 As Double
        Get
            Return m_Angle1
        End Get
    End Property

#End Region

#Region "Construction"

    Public Sub New()
    End Sub

    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' The base Init runs first so the family and other shared data are in place before the branch
    ''' connections are created.
    ''' </summary>
    Protected Overrides Sub Init(ByVal ds As IndexDataSet)
        MyBase.Init(ds)
        m_Angle0 = ds.Fields.FieldByName("angle0").Value
        ' Branch 1 receives angle0 unchanged, so an angle0 of 45 creates it at 45°.
        CreateConnection(ds, 1, m_Angle0)
        m_Angle1 = ds.Fields.FieldByName("angle1").Value
        ' Branch 2 receives 360 minus angle1, so an angle1 of 45 is passed as 315, which equals
        ' −45° in a full turn.
        CreateConnection(ds, 2, 360 - m_Angle1)
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, _
                                  ByVal value As Object)
        ' Restoring the angles here changes only the stored values; connections built in Init are
        ' not recreated. The name comparison is exact and case sensitive.
        MyBase.SetValue(name, value)
        If String.Equals(name, "Angle0") Then
            m_Angle0 = CType(value, Double)
        End If
        If String.Equals(name, "Angle1") Then
            m_Angle1 = CType(value, Double)
        End If
    End Sub

#End Region

End Class
End Namespace
