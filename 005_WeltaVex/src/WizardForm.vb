' Shows WizardPage controls one at a time inside WizardPanel. Callers fill Pages, and Load
' activates page 0 if the list is non-empty. Every page change goes through SetActivePage, which
' asks the current page for permission first. On the last page, Next asks that page directly, then
' closes with DialogResult OK.
Option Compare Text

Public Class WizardForm
    Private m_Pages As New List(Of WizardPage)
    ''' <summary>
    ''' Stays -1 with m_ActivePage Nothing until the first page is shown.
    ''' </summary>
    Private m_ActiveIndex As Integer = -1
    Private m_ActivePage As WizardPage = Nothing

    Public ReadOnly Property Pages() As List(Of WizardPage)
        Get
            Return m_Pages
        End Get
    End Property

    ''' <summary>
    ''' Moving forward asks OnPageNext and any other move asks OnPagePrev; if the page returns
    ''' False, nothing changes. The old page is detached before the new one is shown.
    ''' </summary>
    Private Sub SetActivePage(ByVal i As Integer)
        If m_ActivePage IsNot Nothing Then
            If i > m_ActiveIndex Then
                If Not m_ActivePage.OnPageNext() Then
                    Return
                End If
            Else
                If Not m_ActivePage.OnPagePrev() Then
                    Return
                End If
            End If
            m_ActivePage.Parent = Nothing
        End If
        m_ActivePage = m_Pages(i)
        m_ActiveIndex = i

        m_ActivePage.OnPageEnter()

        ' Anchoring makes the page follow later panel resizes, and the explicit size fills the
        ' panel now.
        m_ActivePage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        m_ActivePage.Parent = Me.WizardPanel
        m_ActivePage.Width = Me.WizardPanel.Width
        m_ActivePage.Height = Me.WizardPanel.Height

        Me.Text = m_ActivePage.Caption

        ' With 3 pages, index 0 disables Prev, and index 2 turns Next into the finish button.
        Me.PrevButton.Enabled = (Not (m_ActiveIndex = 0))
        If m_ActiveIndex = m_Pages.Count - 1 Then
            Me.NextButton.Text = "Befejez"
        Else
            Me.NextButton.Text = ">>>"
        End If
        WizardPanel.Focus()
    End Sub

    Private Sub WizardForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.DesignMode Then Return

        PrevButton.Text = "<<<"
        NextButton.Text = ">>>"
        CancelBtn.Text = "Mégsem"

        If m_Pages.Count > 0 Then
            SetActivePage(0)
        End If
    End Sub

    Private Sub PrevButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevButton.Click
        If m_ActiveIndex <= 0 Then Return
        SetActivePage(m_ActiveIndex - 1)
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        If m_ActiveIndex < m_Pages.Count - 1 Then
            SetActivePage(m_ActiveIndex + 1)
        Else
            ' The last page is never left through SetActivePage, so its veto is checked here.
            If m_ActivePage IsNot Nothing AndAlso Not m_ActivePage.OnPageNext() Then
                Return
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub WizardPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardPanel.Resize
        If m_ActivePage Is Nothing Then Return
        m_ActivePage.Width = Me.WizardPanel.Width
        m_ActivePage.Height = Me.WizardPanel.Height
    End Sub
End Class
