Option Compare Text

''' <summary>
''' Equipment dialog with a second tab listing the object's connections, each of which can get a
''' fitting attached when the object is placed.
''' </summary>
Public Class EQConnFittingsForm

    Public Overrides Sub SetConnected(ByVal t As Type, ByVal typeId As String, ByVal idx As Integer, ByVal diameter As String, ByVal connectivity As Integer, ByVal system As Integer)
        ConnUserControl.SetConnected(t, typeId, idx, diameter, connectivity, system)
    End Sub

    ''' <summary>
    ''' Rebuilds the connection list from the catalogue record of the selected type.
    ''' </summary>
    Public Overrides Sub TypeIdChanged(ByVal t As Type, ByVal typeId As String)
        ConnUserControl.Clear()
        If t Is Nothing OrElse typeId Is Nothing Then Exit Sub
        Dim o As Objects.NonPipe = CType(Activator.CreateInstance(t), Objects.NonPipe)
        o.Initialize(typeId)
        For i As Integer = 0 To o.ConnectionCount - 1
            Dim c As Objects.EquipmentConnection = TryCast(o(i), Objects.EquipmentConnection)
            SetConnected(t, typeId, i, o(i).Diameter, o(i).ConnectionType, If(c Is Nothing, -1, c.System))
        Next
    End Sub

    Private Sub EQConnFittingsForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The connection choices are kept for the next dialog only when OK passed validation.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not e.Cancel Then
            For i As Integer = 0 To ConnUserControl.ControlCount - 1
                ConnUserControl(i).DataSave()
            Next
        End If
    End Sub
End Class
