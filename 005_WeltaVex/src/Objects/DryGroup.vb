' A dry group wrapper bound to a drawing handle. It stores hydraulic results (heating and cooling
' flow and pressure drop), a register count, a sequence number, a Slab16 type id and a calculated
' area, all filled through SetValue after the base class sees each pair. PipeLength is not stored;
' it is derived from the group's parts.
Namespace Objects
  Public Class DryGroup
    Inherits DryWetGroup
    Implements IBackDoorUpdateable

    Private _hpressuredrop As Double = 0.0
    Private _cpressuredrop As Double = 0.0
    Private _hflow As Double = 0.0
    Private _cflow As Double = 0.0
    Private _registerCount As Integer = 0
    Private _drynumber As String = ""
    Private _slab16typeid As String = ""
    Private _calcarea As Double = 0.0

    Public Sub New(ByVal h As Global.Autodesk.AutoCAD.DatabaseServices.Handle)
      MyBase.New(h)
    End Sub

    <WrapperProperty( _
      Name:="Nyomásesés(Fűtés)", _
      Category:="Fizikai", _
      Description:="Nyomásesés(Fűtés)", _
      Store:=True)> _
    Public ReadOnly Property HPressureDrop() As Double
      Get
        Return _hpressuredrop
      End Get
    End Property

    <WrapperProperty( _
      Name:="Nyomásesés(Hűtés)", _
      Category:="Fizikai", _
      Description:="Nyomásesés(Hűtés)", _
      Store:=True)> _
    Public ReadOnly Property CPressureDrop() As Double
      Get
        Return _cpressuredrop
      End Get
    End Property

    <WrapperProperty( _
      Name:="Térfogatáram [l/s](Fűtés)", _
      Category:="Fizikai", _
      Description:="Térfogatáram [l/s](Fűtés)", _
      Store:=True)> _
    Public ReadOnly Property HFlow() As Double
      Get
        Return _hflow
      End Get
    End Property

    <WrapperProperty( _
      Name:="Térfogatáram [l/s](Hűtés)", _
      Category:="Fizikai", _
      Description:="Térfogatáram [l/s](Hűtés)", _
      Store:=True)> _
    Public ReadOnly Property CFlow() As Double
      Get
        Return _cflow
      End Get
    End Property

    ''' <summary>
    ''' Recomputed on every read. It wraps the given AutoCAD document, or falls back to the current
    ''' document when none is passed, and disposes that wrapper when done. Null parts are skipped,
    ''' and every other part must be a DryField or the cast throws. For example, parts with pipe
    ''' lengths 120 and 85 give 205.
    ''' </summary>
    Public ReadOnly Property PipeLength(Optional ByVal doc_in As Autodesk.AutoCAD.ApplicationServices.Document = Nothing) As Double
      Get
        Dim totalLength As Double = 0

        Using doc As WeltaVex.Base.Document = If(doc_in IsNot Nothing, New WeltaVex.Base.Document(doc_in), WeltaVex.Base.AcadExtension.GetCurrentDocument())
          Dim parts() As Wrapper = doc.GetParts(Me)
          For Each part In parts
            If part IsNot Nothing Then totalLength += CType(part, WeltaVex.DryField).PipeLength
          Next
        End Using

        Return totalLength
      End Get
    End Property

    <WrapperProperty( _
      Name:="Regiszterek", _
      Category:="Egyéb", _
      Description:="Regiszterek", _
      Store:=True)> _
    Public ReadOnly Property RegisterCount() As Integer
      Get
        ' A stored count of 0, which is also the initial value, reads as 1; negative values pass
        ' through unchanged. IIf returns Object, which is converted back to Integer on return.
        Return IIf(_registerCount = 0, 1, _registerCount)
      End Get
    End Property

    <WrapperProperty( _
      Name:="Sorszám:", _
      Category:="Egyéb", _
      Description:="Sorszám", _
      Store:=True)> _
    Public ReadOnly Property DryNumber() As String
      Get
        Return _drynumber
      End Get
    End Property

    ''' <summary>
    ''' Type id under which a Slab16 group (PanelType 2) is counted once in the material list.
    ''' </summary>
    <WrapperProperty( _
      Name:="Slab16 típuskód", _
      Category:="Fizikai", _
      Description:="Slab16 panel típuskódja", _
      Store:=True)> _
    Public ReadOnly Property Slab16TypeId() As String
      Get
        Return _slab16typeid
      End Get
    End Property

    <WrapperProperty( _
      Name:="Terület", _
      Category:="Fizikai", _
      Description:="Terület", _
      Store:=True)> _
    Public ReadOnly Property CalcArea() As Double
      Get
        Return _calcarea
      End Get
    End Property

    ''' <summary>
    ''' The assignments without CType depend on implicit conversion of the Object value to each
    ''' field's type, and a value that cannot convert throws. Names are matched case-sensitively
    ''' with String.Equals.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)

      If name.Equals("HFlow") Then _hflow = value
      If name.Equals("CFlow") Then _cflow = value
      If name.Equals("HPressureDrop") Then _hpressuredrop = value
      If name.Equals("CPressureDrop") Then _cpressuredrop = value
      If name.Equals("RegisterCount") Then _registerCount = value
      If name.Equals("DryNumber") Then _drynumber = CType(value, String)
      If name.Equals("Slab16TypeId") Then _slab16typeid = CType(value, String)
      If name.Equals("CalcArea") Then _calcarea = value
    End Sub
  End Class
End Namespace
