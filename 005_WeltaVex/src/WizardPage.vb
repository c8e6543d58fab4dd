' Base UserControl for wizard pages. WizardForm calls OnPageEnter when the page becomes active and
' OnPageNext or OnPagePrev before leaving it, and a False result keeps it there. By default each
' hook allows the move, and Read and Write do nothing.
Option Compare Text

Public Class WizardPage
    Inherits UserControl

    Private m_Caption As String

    Public Property Caption() As String
        Get
            Return m_Caption
        End Get
        Set(ByVal value As String)
            m_Caption = value
        End Set
    End Property

    Friend Overridable Sub OnPageEnter()

    End Sub

    Friend Overridable Function OnPageNext() As Boolean
        Return True
    End Function

    Friend Overridable Function OnPagePrev() As Boolean
        Return True
    End Function

    Friend Overridable Sub Read(ByVal proj As ProjectMan.Project)

    End Sub

    Friend Overridable Sub Write(ByVal proj As ProjectMan.Project)

    End Sub
End Class
