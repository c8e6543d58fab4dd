Option Compare Text

''' <summary>
''' Base of the fitting and equipment dialogs: the hosted control above an OK/Mégsem panel. A
''' subclass puts its control into the form in its designer and returns it through UserControl.
''' Created through Activator.CreateInstance, so it needs a public parameterless constructor.
''' </summary>
Public Class EQFittingBaseForm

    ''' <summary>
    ''' The hosted fitting control; the base form hosts none.
    ''' </summary>
    Public Overridable ReadOnly Property UserControl() As EQFittingBaseUserControl
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Connection idx of the object gets the fitting with this diameter, connectivity and system.
    ''' Forms without a connection list ignore it.
    ''' </summary>
    Public Overridable Sub SetConnected(ByVal t As Type, ByVal typeId As String, ByVal idx As Integer, ByVal diameter As String, ByVal connectivity As Integer, ByVal system As Integer)
    End Sub

    ''' <summary>
    ''' Called by the hosted control whenever another type is selected.
    ''' </summary>
    Public Overridable Sub TypeIdChanged(ByVal t As Type, ByVal typeId As String)
    End Sub

    Private Sub EQFittingBaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OKBtn.Text = "OK"
        CancelBtn.Text = "Mégsem"
        If UserControl IsNot Nothing Then UserControl.InitializeControls()
    End Sub

    Private Sub EQFittingBaseForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is validated; a failed check keeps the dialog open.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso UserControl IsNot Nothing AndAlso Not UserControl.ValidatingControls() Then
            e.Cancel = True
        End If
    End Sub
End Class
