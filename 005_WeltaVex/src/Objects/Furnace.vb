' Models a furnace as Equipment with its own TableName and two numeric results, UsedPressure and
' UsedLength. These are filled only through SetValue and shown as read-only properties, with
' UsedLength hidden.
Namespace Objects
Public Class Furnace
    Inherits Equipment

#Region " Private members "
    Private m_UsedPressure As Double
    Private m_UsedLength As Double
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
        MyBase.New(h)
    End Sub
#End Region

#Region " Public properties "
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "Furnace"
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Rendszerellenállás [Pa]", _
        Description:="Rendszerellenállás [Pa]")> Public ReadOnly Property UsedPressure() As Double
        Get
            Return Me.m_UsedPressure
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Visible:=False)> Public ReadOnly Property UsedLength() As Double
        Get
            Return Me.m_UsedLength
        End Get
    End Property
#End Region

#Region " Protected methods "
    ''' <summary>
    ''' The base class stores the value first. Only the exact names "UsedPressure" and "UsedLength"
    ''' update the fields here.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)

        If name.Equals("UsedPressure") Then
            Me.m_UsedPressure = CDbl(value)
        End If
        If name.Equals("UsedLength") Then
            Me.m_UsedLength = CDbl(value)
        End If
    End Sub
#End Region

End Class
End Namespace
