' Stand-in for the host's status bar tray items and their bubble windows (Windows.TrayItem,
' TrayItemBubbleWindow): a bubble is shown on the console.

Namespace Windows

    ''' <summary>
    ''' The host's enum has further reasons, such as TimedOut.
    ''' </summary>
    Public Enum TrayItemBubbleWindowCloseReason
        ClosedByUser
        HyperlinkClicked
    End Enum

    Public Class TrayItemBubbleWindowClosedEventArgs
        Inherits EventArgs

        Public ReadOnly Property CloseReason As TrayItemBubbleWindowCloseReason

        Friend Sub New(reason As TrayItemBubbleWindowCloseReason)
            CloseReason = reason
        End Sub
    End Class

    Public Delegate Sub TrayItemBubbleWindowClosedEventHandler(sender As Object, e As TrayItemBubbleWindowClosedEventArgs)

    Public Class TrayItemBubbleWindow
        Public Property Title As String
        Public Property Text As String
        Public Property HyperText As String

        Public Event Closed As TrayItemBubbleWindowClosedEventHandler

        Friend Sub Close(reason As TrayItemBubbleWindowCloseReason)
            RaiseEvent Closed(Me, New TrayItemBubbleWindowClosedEventArgs(reason))
        End Sub
    End Class

    Public Class StatusBarMouseDownEventArgs
        Inherits EventArgs
    End Class

    Public Class StatusBarItem
    End Class

    Public Class TrayItem
        Inherits StatusBarItem

        Private ReadOnly m_Open As New List(Of TrayItemBubbleWindow)

        ''' <summary>
        ''' The bubble is only printed and, unlike the host's, never times out, so Closed comes only
        ''' from CloseBubbleWindows.
        ''' </summary>
        Public Sub ShowBubbleWindow(bubble As TrayItemBubbleWindow)
            m_Open.Add(bubble)
            Console.WriteLine()
            Console.WriteLine("[" & bubble.Title & "] " & bubble.Text & If(String.IsNullOrEmpty(bubble.HyperText), "", " (" & bubble.HyperText & ")"))
        End Sub

        Public Sub CloseBubbleWindows()
            For Each b As TrayItemBubbleWindow In m_Open.ToList()
                m_Open.Remove(b)
                b.Close(TrayItemBubbleWindowCloseReason.ClosedByUser)
            Next
        End Sub
    End Class

End Namespace
