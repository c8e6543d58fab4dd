' Stand-in for the host's application object (ApplicationServices.Application): the core members
' plus modal dialogs and the object context menu.

Namespace ApplicationServices

    Public NotInheritable Class Application
        Inherits Core.Application

        ''' <summary>Context menu extensions added for each class of object (the host's RIGHTCLICK shows them).</summary>
        Friend Shared ReadOnly ContextMenus As New List(Of KeyValuePair(Of Runtime.RXClass, Windows.ContextMenuExtension))

        Private Sub New()
        End Sub

        Public Shared Function ShowModalDialog(owner As IntPtr, formToShow As Global.System.Windows.Forms.Form, persistSizeAndPosition As Boolean) As Global.System.Windows.Forms.DialogResult
            Return formToShow.ShowDialog()
        End Function

        Public Shared Sub AddObjectContextMenuExtension(runtimeClass As Runtime.RXClass, extension As Windows.ContextMenuExtension)
            ContextMenus.Add(New KeyValuePair(Of Runtime.RXClass, Windows.ContextMenuExtension)(runtimeClass, extension))
        End Sub

        Public Shared Sub RemoveObjectContextMenuExtension(runtimeClass As Runtime.RXClass, extension As Windows.ContextMenuExtension)
            ContextMenus.Remove(New KeyValuePair(Of Runtime.RXClass, Windows.ContextMenuExtension)(runtimeClass, extension))
        End Sub

    End Class

End Namespace
