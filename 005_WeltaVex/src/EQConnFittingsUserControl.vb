Option Compare Text

''' <summary>
''' The connection list of an equipment dialog: one EquipmentConnUserControl per connection, in
''' connection order, so control i belongs to connection i of the placed object.
''' </summary>
Public Class EQConnFittingsUserControl

    Private m_Controls As New List(Of EquipmentConnUserControl)

    Public ReadOnly Property ControlCount() As Integer
        Get
            Return m_Controls.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal i As Integer) As EquipmentConnUserControl
        Get
            Return m_Controls(i)
        End Get
    End Property

    ''' <summary>
    ''' Adds the rows up to idx when missing, then sets row idx up for the connection.
    ''' </summary>
    Public Sub SetConnected(ByVal t As Type, ByVal name As String, ByVal idx As Integer, ByVal diameter As String, ByVal connectivity As Integer, ByVal system As Integer)
        While m_Controls.Count <= idx
            Dim c As New EquipmentConnUserControl
            ConnPanel.Controls.Add(c)
            m_Controls.Add(c)
        End While
        m_Controls(idx).Initialize(t, name, idx, diameter, connectivity, system)
    End Sub

    Public Sub Clear()
        For Each c As EquipmentConnUserControl In m_Controls
            c.Dispose()
        Next
        m_Controls.Clear()
    End Sub
End Class
