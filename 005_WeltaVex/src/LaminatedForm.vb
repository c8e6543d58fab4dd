' Hosts a structure-editing user control and sets Hungarian captions on load. On closing, if the
' control's store button is still enabled, the user is warned that unsaved definition changes will
' be lost and may cancel the close.
Option Compare Text

Public Class LaminatedForm

    ''' <summary>
    ''' The control's Initialize runs only after InitializeComponent has created the control.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StructureUserControl.Initialize()

    End Sub
    Private Sub LaminatedForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Réteges szerkezetek"
        CloseButton.Text = "Bezár"
    End Sub
    Private Sub LaminatedForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If StructureUserControl.StoreButton.Enabled Then
            ' The second = is a comparison, so Cancel becomes True only when the user answers
            ' Cancel; OK lets the form close and discards the changes.
            e.Cancel = vbCancel = MsgBox("A struktúra definíció megváltozott, de még nincs elmentve. A változások el fognak veszni!", vbOKCancel)
        End If
    End Sub
    Private Sub CloseButton_Click(sender As Object, e As System.EventArgs) Handles CloseButton.Click
        ' nothing to do
    End Sub

    Private Sub StructureUserControl_Load(sender As Object, e As System.EventArgs) Handles StructureUserControl.Load

    End Sub
End Class
