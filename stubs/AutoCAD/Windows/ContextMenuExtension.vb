' Stand-in for the host's context menu extensions (Windows.ContextMenuExtension, MenuItem).

Namespace Windows

    Public Class MenuItem
        Public ReadOnly Property Text As String

        Public Event Click As EventHandler

        Public Sub New(value As String)
            Text = value
        End Sub

        ''' <summary>The user's click on the item (see Host/Program.vb RIGHTCLICK).</summary>
        Friend Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class MenuItemCollection
        Inherits List(Of MenuItem)

        Public Shadows Function Add(value As MenuItem) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
    End Class

    Public Class ContextMenuExtension
        Public ReadOnly Property MenuItems As New MenuItemCollection
    End Class

End Namespace
