Option Compare Text

Imports WeltaVex.Objects

Namespace Objects
''' <summary>
''' Holds a drawing handle and a heated power value, set through SetValue (by Room.SetHeater and
''' when the room's stored list is read back).
''' </summary>
Public Class HeaterItem
    Inherits Item
#Region "Field Definitions"
    Private m_Handle As Autodesk.AutoCAD.DatabaseServices.Handle
    Private m_HeatedPower As Double
#End Region

#Region "Constructor"
    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
        MyBase.New(aOwner, aIndex)
    End Sub
#End Region

#Region "Property Definitions"
    <WrapperProperty()> _
    Public ReadOnly Property Handle() As Autodesk.AutoCAD.DatabaseServices.Handle
        Get
            Handle = m_Handle
        End Get
    End Property

    <WrapperProperty()> _
    Public ReadOnly Property HeatedPower() As Double
        Get
            HeatedPower = m_HeatedPower
        End Get
    End Property
#End Region

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        If name = "Handle" Then m_Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(value))
        If name = "HeatedPower" Then m_HeatedPower = CDbl(value)
    End Sub

End Class
End Namespace
