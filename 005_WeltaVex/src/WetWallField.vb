' Wall field whose drawing object is a Line. Its area is the line length times the height, where
' the height is Top minus Bottom. Top and Bottom are integer positions restored through SetValue,
' and Area is 0 when the handle does not resolve to a Line.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports WeltaVex.Objects

Public Class WetWallField
    Inherits WetField

#Region "Field Definitions"
    ''' <summary>
    ''' Bottom and Top are integer positions. Their display names give the unit as mm.
    ''' </summary>
    Private _bottom As Int32
    Private _top As Int32
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByRef handle As Handle)
        MyBase.New(handle)
    End Sub
#End Region

#Region "Properties"
    <WrapperProperty( _
    Category:="Geometria", _
    Name:="Alsó pozíció [mm]", _
    Description:="Alsó pozíció [mm]", _
    Store:=True)> _
    Public Property Bottom() As Int32
        Get
            Bottom = _bottom
        End Get
        Set(ByVal value As Int32)
            _bottom = value
        End Set
    End Property

    <WrapperProperty( _
    Category:="Geometria", _
    Name:="Felső pozíció [mm]", _
    Description:="Felső pozíció [mm]", _
    Store:=True)> _
    Public Property Top() As Int32
        Get
            Top = _top
        End Get
        Set(ByVal value As Int32)
            _top = value
        End Set
    End Property

    <WrapperProperty( _
    Category:="Geometria", _
    Name:="Magasság", _
    Description:="Elem magassága", _
    Store:=False)> _
    Public ReadOnly Property Height() As Int32
        Get
            ' Not clamped. For example, Top 2400 and Bottom 300 give 2100, while Top below Bottom
            ' gives a negative height, and so a negative area.
            Height = Top - Bottom
        End Get
    End Property

    <WrapperProperty( _
      Store:=False, _
      Visible:=False)> _
    Default Public Overrides ReadOnly Property Area(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Double
        Get
            Objects.WrapperCache.Instance.StartCache(doc)
            Dim rg As Line
            rg = TryCast(Objects.WrapperCache.Instance.GetDBObject(doc, Me.m_Handle), Line)
            Objects.WrapperCache.Instance.EndCache(doc)
            If Not rg Is Nothing Then
                Area = rg.Length * Height
            Else
                Area = 0
            End If
        End Get
    End Property

    <WrapperProperty( _
      Category:="Geometria", _
      Name:="Terület", _
      Description:="Terület", _
      Store:=False)> _
    Public ReadOnly Property CurrentDocArea() As Double
        Get
            CurrentDocArea = Area(Drawing.DrawingManager.Instance.Document)
        End Get
    End Property
#End Region

    Public Overrides Sub SetValue(name As String, value As Object)
        MyBase.SetValue(name, value)
        ' Goes through the property setters, so the value is converted implicitly to Int32 with VB
        ' rounding.
        If name.Equals("Top") Then Top = value
        If name.Equals("Bottom") Then Bottom = value
    End Sub


End Class
