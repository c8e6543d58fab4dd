''' <summary>
''' Shows the registration details of one licence record and drives its licence workflow through
''' LicenceFile.Current. Setup supplies the record and must be called before the form is shown;
''' otherwise ApplyChanges returns with every action control disabled. ApplyChanges is the central
''' refresh: it disables the controls, reloads them from the record, then enables only those the
''' record's state allows. Shown and several button handlers call it after they act. Edits to the
''' intermediate server address and port are written straight back to the record as they happen.
''' </summary>
Public Class LicenceForm

    Dim m_Licenceable As Licencing.Licenceable = Nothing
    Dim m_Record As Licencing.LicenceFile.Record = Nothing

    Friend Sub Setup(ByVal lic As Licencing.Licenceable, ByVal r As Licencing.LicenceFile.Record)
        m_Licenceable = lic
        m_Record = r
    End Sub

    ''' <summary>
    ''' Starts True, so the Check button is ignored until ApplyChanges has loaded address and port
    ''' once. It is also True while ApplyChanges writes those two controls.
    ''' </summary>
    Dim progEdit As Boolean = True

    Private Sub EnableControls(ByVal enabled As Boolean)
        NameTextBox.Enabled = enabled
        CompanyTextBox.Enabled = enabled
        AddressTextBox.Enabled = enabled
        EmailTextBox.Enabled = enabled
        PhoneTextBox.Enabled = enabled
    End Sub

    Private Sub ApplyChanges()
        ' Everything is switched off first, so each state below only has to turn on what it needs,
        ' and a missing record leaves the form inert.
        EnableControls(False)
        RegisterButton.Enabled = False
        SendOfflineButton.Enabled = False
        AddKeyButton.Enabled = False
        SendProvisionButton.Enabled = False
        ProvisionButton.Enabled = False

        If (m_Licenceable Is Nothing Or m_Record Is Nothing) Then
            Exit Sub
        End If


        ' Address and port are only ever enabled here, never disabled, so once enabled they stay
        ' enabled for the life of the form.
        If (m_Record.ServerType = Licencing.ServerTypes.Both Or m_Record.ServerType = Licencing.ServerTypes.Intermediate) Then
            TextBox_Address.Enabled = True
            NumericUpDown_Port.Enabled = True
        End If

        ' These assignments raise TextChanged and ValueChanged, so setInter writes the loaded
        ' values straight back into the record.
        progEdit = True
        TextBox_Address.Text = m_Record.InterServerAddress
        ' InterServerPort must lie within the control's Minimum and Maximum, or the Value setter
        ' throws.
        NumericUpDown_Port.Value = m_Record.InterServerPort
        progEdit = False
        

        NameTextBox.Text = m_Record.Name
        CompanyTextBox.Text = m_Record.Company
        AddressTextBox.Text = m_Record.Address
        EmailTextBox.Text = m_Record.Email
        PhoneTextBox.Text = m_Record.Phone
        ' The long description comes from the licence file, while Label_State below gets a short
        ' resource text per state.
        StateTextBox.Text = Licencing.LicenceFile.Current.GetDescription(m_Record)

        Select Case m_Record.State
            Case Licencing.LicenceState.Demo
                Label_State.Text = My.Resources.Resource.Demo
            Case Licencing.LicenceState.WaitResponse
                Label_State.Text = My.Resources.Resource.WaitResponse
            Case Licencing.LicenceState.DemoExpired, Licencing.LicenceState.Expired
                Label_State.Text = My.Resources.Resource.Expired
            Case Licencing.LicenceState.WaitResponseExpired
                Label_State.Text = My.Resources.Resource.WaitResponseExpired
            Case Licencing.LicenceState.NeedProvision
                Label_State.Text = My.Resources.Resource.NeedProvision
            Case Licencing.LicenceState.Granted
                Label_State.Text = My.Resources.Resource.Granted
            Case Else
                Label_State.Text = My.Resources.Resource.Unknown
        End Select

        ' Demo states allow editing and registering. Waiting states allow resending the offline
        ' request and entering a key. NeedProvision allows provisioning. Any state not listed
        ' leaves everything disabled.
        Select Case m_Record.State
            Case Licencing.LicenceState.Demo
                EnableControls(True)
                SendOfflineButton.Enabled = True
                RegisterButton.Enabled = True
            Case Licencing.LicenceState.DemoExpired
                EnableControls(True)
                SendOfflineButton.Enabled = True
                RegisterButton.Enabled = True
            Case Licencing.LicenceState.WaitResponse
                SendOfflineButton.Enabled = True
                AddKeyButton.Enabled = True
            Case Licencing.LicenceState.WaitResponseExpired
                SendOfflineButton.Enabled = True
                AddKeyButton.Enabled = True
            Case Licencing.LicenceState.NeedProvision
                SendProvisionButton.Enabled = True
                AddKeyButton.Enabled = True
                ProvisionButton.Enabled = True
            Case Licencing.LicenceState.Granted
                AddKeyButton.Enabled = True
                ' A Provision of Date.MaxValue keeps the Provision button off even though the
                ' licence is granted.
                If m_Record.Provision <> Date.MaxValue Then
                    ProvisionButton.Enabled = True
                End If
            Case Licencing.LicenceState.Expired
                AddKeyButton.Enabled = True
                If m_Record.Provision <> Date.MaxValue Then
                    ProvisionButton.Enabled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Checks Name, Company, Address, Phone, then Email, stopping at the first failure. Clearing
    ''' first means at most one field shows an error, and that field gets focus.
    ''' </summary>
    Private Function ValidateControls() As Boolean

        ErrorProvider.Clear()

        If NameTextBox.Text = "" Then
            ErrorProvider.SetError(NameTextBox, My.Resources.Resource.PleaseFill)
            NameTextBox.Select()
            Return False
        End If

        If CompanyTextBox.Text = "" Then
            ErrorProvider.SetError(CompanyTextBox, My.Resources.Resource.PleaseFill)
            CompanyTextBox.Select()
            Return False
        End If

        If AddressTextBox.Text = "" Then
            ErrorProvider.SetError(AddressTextBox, My.Resources.Resource.PleaseFill)
            AddressTextBox.Select()
            Return False
        End If

        If PhoneTextBox.Text = "" Then
            ErrorProvider.SetError(PhoneTextBox, My.Resources.Resource.PleaseFill)
            PhoneTextBox.Select()
            Return False
        End If

        If EmailTextBox.Text = "" Then
            ErrorProvider.SetError(EmailTextBox, My.Resources.Resource.PleaseFill)
            EmailTextBox.Select()
            Return False
        End If

        'validate email
        Dim emailExpression As New System.Text.RegularExpressions.Regex("^[A-Z0-9._%-]+@[A-Z0-9.-]+\.[A-Z]{2,4}$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Not emailExpression.IsMatch(EmailTextBox.Text) Then
            ErrorProvider.SetError(EmailTextBox, My.Resources.Resource.PleaseCorrect)
            EmailTextBox.Select()
            Return False
        End If

        Return True

    End Function

    Private Sub LicenceForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ApplyChanges()
    End Sub

    Private Sub RegisterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click
        If (Not ValidateControls()) Then
            Exit Sub
        End If

        ' Stores the typed details in the record and then refreshes, so the controls follow the
        ' new state.
        Licencing.LicenceFile.Current.Register(m_Record, NameTextBox.Text, CompanyTextBox.Text, AddressTextBox.Text, EmailTextBox.Text, PhoneTextBox.Text)
        ApplyChanges()
    End Sub

    Private Sub SendOfflineButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendOfflineButton.Click
        If (Not ValidateControls()) Then
            Exit Sub
        End If

        ' Registers first so the key built next reflects the text just typed.
        Licencing.LicenceFile.Current.Register(m_Record, NameTextBox.Text, CompanyTextBox.Text, AddressTextBox.Text, EmailTextBox.Text, PhoneTextBox.Text)
        Dim key As String = Licencing.LicenceFile.Current.GetRegistrationKey(m_Record)
        Dim Form As New SendForm
        Form.SendTextBox.Text = key
        Form.ShowDialog()
        ' After the key dialog closes, the licence is re-checked so the record's state is current
        ' before the refresh.
        Licencing.LicenceFile.Current.CheckLicence(m_Record, True, False)
        ApplyChanges()
    End Sub

    Private Sub SendProvisionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendProvisionButton.Click
        ' No validation here, because this button is only enabled in NeedProvision, where the text
        ' boxes are disabled.
        Dim key As String = Licencing.LicenceFile.Current.GetProvision(m_Record)
        Dim Form As New SendForm
        Form.SendTextBox.Text = key
        Form.ShowDialog()
        ApplyChanges()
    End Sub

    Private Sub AddKeyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddKeyButton.Click
        Dim Form As New AddKeyForm
        If Form.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The result of ApplyKey is only shown as a message. The form is not refreshed, so its
            ' buttons keep the previous state until Check or another refreshing action.
            MsgBox(Licencing.LicenceFile.Current.ApplyKey(m_Record, Form.KeyTextBox.Text))
        End If
    End Sub

    Private Sub LicenceForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProvisionButton.Click
        ' Reached only after ApplyChanges enabled ProvisionButton, which needs a record. The form
        ' is not refreshed afterwards.
        m_Record.DataProvision()

    End Sub

    Private Sub setInter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Address.TextChanged, NumericUpDown_Port.ValueChanged
        If m_Record IsNot Nothing Then
            ' Runs on every keystroke and spinner step, so the record always holds the latest
            ' address and port, including partial text.
            m_Record.SetIntermediate(TextBox_Address.Text, Decimal.ToInt32(NumericUpDown_Port.Value))
        End If
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckButton.Click
        ' Ignored before the first load and whenever no record is set. Otherwise the licence is
        ' re-checked and the controls are refreshed.
        If m_Record IsNot Nothing AndAlso Not progEdit Then
            Licencing.LicenceFile.Current.CheckLicence(m_Record, True, False)
            ApplyChanges()
        End If
    End Sub
End Class
