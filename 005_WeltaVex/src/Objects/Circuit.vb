' Holds one circuit entry of an owner wrapper at a given index: pipe lengths, pipe spacing,
' register count, heating and cooling power, pressure drop and flow. Values arrive through
' SetValue and are exposed read-only. The indexed Length and Length_s getters take each register's
' length from the space-separated Lengths string when it is set, and otherwise from the fixed
' Length1 to Length3 fields. The description functions format these values as display text, and
' two of them list one length per register. Option Compare Text makes the <> string test
' case-insensitive, but String.Equals in SetValue stays case-sensitive.
Option Compare Text

Imports System
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects
  Public Class Circuit
    Inherits Item

#Region " Private variables "
    Private _length1 As Integer = 0
    Private _length2 As Integer = 0
    Private _length3 As Integer = 0
    ''' <summary>
    ''' Space-separated lengths, one per register. When this is non-empty it takes precedence over
    ''' Length1 to Length3 in both indexed getters.
    ''' </summary>
    Private _lengths As String = ""
    Private _pipeDist As Integer
    Private _register As Integer
    Private _hpower As Double
    Private _cpower As Double
    Private _hpressuredrop As Double = 0.0
    Private _cpressuredrop As Double = 0.0
    Private _hflow As Double = 0.0
    Private _cflow As Double = 0.0
#End Region

    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
      MyBase.New(aOwner, aIndex)
    End Sub

    <WrapperProperty()> _
    Public ReadOnly Property Length1() As Integer
      Get
        Return _length1
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property Length2() As Integer
      Get
        Return _length2
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property Length3() As Integer
      Get
        Return _length3
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property Lengths() As String
      Get
        Return _lengths
      End Get
    End Property

    ''' <summary>
    ''' With Lengths "120 85 60", Length(1) splits on single spaces and converts "85" to 85. An
    ''' index past the list throws, and a double space produces an empty item that fails to convert.
    ''' Without Lengths, indexes 0 to 2 map to Length1 to Length3, and any other index gives 0.
    ''' </summary>
    <WrapperProperty(Store:=False)> _
    Default Public ReadOnly Property Length(ByVal idx As Integer) As Integer
      Get
        If _lengths <> "" Then
          Dim l As String() = _lengths.Split(CChar(" "))
          Return CType(l(idx), Integer)
        Else
          If idx = 0 Then Return _length1
          If idx = 1 Then Return _length2
          If idx = 2 Then Return _length3

          Return 0
        End If
      End Get
    End Property

    ''' <summary>
    ''' Performs the same lookup as Length but returns the raw text, so no conversion can fail. An
    ''' out-of-range index still throws when Lengths is set and gives "0" otherwise.
    ''' </summary>
    Public ReadOnly Property Length_s(ByVal idx As Integer) As String
      Get
        If _lengths <> "" Then
          Dim l As String() = _lengths.Split(CChar(" "))
          Return l(idx)
        Else
          If idx = 0 Then Return _length1.ToString
          If idx = 1 Then Return _length2.ToString
          If idx = 2 Then Return _length3.ToString

          Return "0"
        End If
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property PipeDist() As Integer
      Get
        Return _pipeDist
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property Register() As Integer
      Get
        Return _register
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property HPower() As Double
      Get
        Return _hpower
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property CPower() As Double
      Get
        Return _cpower
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property HPressureDrop() As Double
      Get
        Return _hpressuredrop
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property CPressureDrop() As Double
      Get
        Return _cpressuredrop
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property HFlow() As Double
      Get
        Return _hflow
      End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property CFlow() As Double
      Get
        Return _cflow
      End Get
    End Property

    Overridable Function GetDescription() As String
      Dim Leng As String = ""
      ' Runs Register times, and a count of 0 leaves the text empty. For example, Register 2 with
      ' Lengths "120 85" builds " [1]120 [2]85". A count above the number of stored lengths throws
      ' when Lengths is set, or prints 0 past the third register otherwise.
      For i As Integer = 0 To Register - 1
        Leng = Leng + " [" + (i + 1).ToString + "]" + Length_s(i)
      Next
      ' Powers are rounded to two decimals; pipe spacing and register count are printed as stored.
      Return String.Format("{0} {6}, {1}: {7} , {2} {3}, {8} {9}W, {10}: {11}W", "Csőosztás:", "Regiszterek", "Cső hossz:", Leng, "", "", _pipeDist, _register, "Fűtési teljesítmény:", Math.Round(_hpower, 2), "Hűtési teljesítmény", Math.Round(_cpower, 2))
    End Function

    Overridable Function GetDescription2() As String
      ' Puts the heating and cooling values side by side on one line, with flow rounded to four
      ' decimals and pressure drop to two. The Replace strips the unit suffix from the flow label.
      Return String.Format("{0}: ({4}){1} ({5}){6}l/s, {2}: ({4}){3} ({5}){7}Pa", "Térfogatáram [l/s]".Replace(" [l/s]", ""), Math.Round(_hflow, 4), "Nyomásesés", Math.Round(_hpressuredrop, 2), "Fűtés", "Hűtés", Math.Round(_cflow, 4), Math.Round(_cpressuredrop, 2))
    End Function

    Overridable Function GetDescriptionShort() As String
      Dim Leng As String = ""
      For i As Integer = 0 To Register - 1
        Leng = Leng + " [" + (i + 1).ToString + "]" + Length_s(i)
      Next
      ' Produces the same text as GetDescription up to the lengths, without the power figures.
      Return String.Format("{0} {6}, {1}: {7} , {2} {3}", "Csőosztás:", "Regiszterek", "Cső hossz:", Leng, "", "", _pipeDist, _register)
    End Function

    ''' <summary>
    ''' Base SetValue runs first. Each value is then converted with CType, and a value that cannot
    ''' convert throws.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("Length1") Then _length1 = CType(value, Integer)
      If name.Equals("Length2") Then _length2 = CType(value, Integer)
      If name.Equals("Length3") Then _length3 = CType(value, Integer)
      If name.Equals("PipeDist") Then _pipeDist = CType(value, Integer)
      If name.Equals("Register") Then _register = CType(value, Integer)
      If name.Equals("HPower") Then _hpower = CType(value, Double)
      If name.Equals("CPower") Then _cpower = CType(value, Double)
      If name.Equals("HPressureDrop") Then _hpressuredrop = CType(value, Double)
      If name.Equals("CPressureDrop") Then _cpressuredrop = CType(value, Double)
      If name.Equals("HFlow") Then _hflow = CType(value, Double)
      If name.Equals("CFlow") Then _cflow = CType(value, Double)
      If name.Equals("Lengths") Then _lengths = CType(value, String)
    End Sub

  End Class
End Namespace
