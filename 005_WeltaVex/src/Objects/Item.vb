Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Reflection

Namespace Objects
''' <summary>
''' Lazy loading style: on demand collección of loaded items
''' </summary>
Public Class Item
    Implements IBackDoorUpdateable
    ''' <summary>
    ''' Back reference to the owning Wrapper, plus this item's position in it; Item keeps no values
    ''' of its own.
    ''' </summary>
    Private m_Owner As Wrapper
    Private m_Index As Integer
    Public Sub New(aOwner As Wrapper, aIndex As Integer)
        m_Owner = aOwner
        m_Index = aIndex
    End Sub
    ''' <summary>
    ''' Return a pointer to the instance which keeps this intem
    ''' </summary>
    Public ReadOnly Property Owner As Wrapper
        Get
            Return m_Owner
        End Get
    End Property
    <WrapperProperty("", "", "", True, "", True, 4, "", "")>
    Public ReadOnly Property Index As Integer
        Get
            Return m_Index
        End Get
    End Property

    ''' <summary>
    ''' Empty here, so a value set on a plain Item is dropped; derived items have to override this
    ''' to keep it.
    ''' </summary>
    Public Overridable Sub SetValue(ByVal name As String, ByVal value As Object) Implements IBackDoorUpdateable.SetValue

    End Sub
End Class
End Namespace
