''' <summary>
''' Dialog for picking one wall of a RoomForm to draw. Initialize fills the list with one row per
''' wall, in the room's wall order. Double-clicking a selected row closes the dialog with OK, and
''' the caller then reads Wall for the chosen row's position and Arc for the checkbox. The Arc
''' choice is kept in a shared field, so it is restored in Initialize and saved on every close that
''' is not cancelled. The End button only sets Ended and does not close the form.
''' </summary>
Public Class DrawWallForm

  ''' <summary>
  ''' Per-instance flag that starts False; only the End button or the Ended setter make it True.
  ''' </summary>
  Private m_Ended As Boolean = False

  ''' <summary>
  ''' Shared by all instances, so the last Arc choice carries over to the next dialog.
  ''' </summary>
  Private Shared m_SaveArc As Boolean = False

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

#Region "Properties"
  ' Can be used after Cancel or OK.


  Public Property Ended() As Boolean
    Get
      Return m_Ended
    End Get
    Set(ByVal value As Boolean)
      m_Ended = value
    End Set
  End Property


  Public ReadOnly Property Wall() As Integer
    Get
      ' Needs a selected row. The row position equals the i passed to form.Item, because
      ' Initialize adds rows in that order, provided the list was empty beforehand.
      Return WallListView.SelectedItems(0).Index()
    End Get
  End Property

  Public ReadOnly Property Arc() As Boolean
    Get
      Return ArcCheckBox.Checked
    End Get
  End Property

#End Region

  Public Sub Initialize(ByVal form As RoomForm)
    ' Call before showing the form so the saved Arc choice is restored.
    ArcCheckBox.Checked = m_SaveArc

    For i As Integer = 0 To form.WallCount - 1
      Dim w As RoomForm.WallStr = form.Item(i)
      Dim r As New ListViewItem(New String() {CStr(w.Index), w.LaminatedName,
                                       FormSupport.GetValueOfDomain("siting", w.Siting, "", ""),
                                       FormSupport.GetBoolValue(w.Inner),
                                       w.BesideTemperature,
                                       w.Opening.ToString,
                                       w.FloorLevel.ToString,
                                       w.Inclination.ToString})
      WallListView.Items.Add(r)
    Next
  End Sub

  Private Sub DrawWallForm_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Load
    Text = "Fal rajzolás"
    ArcCheckBox.Text = "Ív"
    LaminatedColumnHeader.Text = "Réteges szerkezet"
    SitingColumnHeader.Text = "Tájolás"
    InnerColumnHeader.Text = "Belső"
    BesideColumnHeader.Text = "Mellette [°C]"
    OpeningsColumnHeader.Text = "Nyílászáró [m²]"
    FloorHeightColumnHeader.Text = "Padlómagasság [mm]"
    InclinationColumnHeader.Text = "Dőlésszög [°]"
    DrawButton.Text = "Rajzolás"
    EndButton.Text = "Befejez"
    CancelBtn.Text = "Mégsem"
    BackButton.Text = "Vissza"
  End Sub

  Private Sub EndButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
  Handles EndButton.Click
    m_Ended = True
  End Sub

  Private Sub WallListView_MouseDoubleClick(ByVal sender As System.Object, _
                                            ByVal e As System.Windows.Forms.MouseEventArgs) _
  Handles WallListView.MouseDoubleClick
    ' Only a double-click with a row selected closes the dialog with OK, so Wall has a row to
    ' read.
    If WallListView.SelectedItems.Count > 0 Then
      DialogResult = Windows.Forms.DialogResult.OK
      Close()
    End If
  End Sub

  Private Sub WallListView_SelectedIndexChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
  Handles WallListView.SelectedIndexChanged
    DrawButton.Enabled = WallListView.SelectedItems.Count > 0
  End Sub


  Private Sub DrawWallForm_FormClosing(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.FormClosingEventArgs) _
  Handles MyBase.FormClosing
    ' If another handler has already cancelled the close, the checkbox state is not saved.
    If e.Cancel Then Exit Sub
    m_SaveArc = ArcCheckBox.Checked
  End Sub
End Class
