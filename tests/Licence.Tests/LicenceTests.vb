Imports System.Windows.Forms
Imports Resource = Licence.My.Resources.Resource

''' <summary>
''' Tests of the licence library's states, registration, keys and dialog. Each test builds its own
''' licence through NewLicence, so no test sees a record another test stored, and the stored record
''' is read back through LicenceFile.Current after each step.
''' </summary>
Public Class LicenceTests

    ' The plug-in's public key (005 WeltaVexLicence.vb); its private key is nowhere here.
    Const PublicKey As String = "<?xml version=""1.0"" encoding=""utf-16""?> <RSAKeyValue> <Modulus>rOD1p1h6slY4ebKmK1fy+FYqEtPZ1inZ5zpUKKaAgddSdZzfYKE6KLFhrPBlctpx693F1Eza097QJcm7QkNZWr2wsHWT+nCmEgClYHr+dlFvgj/0k7GwmGWt/R2oT9UmaEPGut5ZWwpkCBiWnCxHryZnz6Ohkx10aKjyrfDvTi0=</Modulus> <Exponent>AQAB</Exponent> </RSAKeyValue>"

    ' A new application name per test gives a record that has never been stored: a first run.
    Private Shared Function NewLicence() As Licencing.Licence
        ' The builder fixes the values the assertions rely on: 45 demo days, so a first run's
        ' expiry is today plus 45, the public key above for checking signed keys, and the password
        ' "test". Runs(-1) and the server address are passed as they stand.
        Return LicenceFactory.Create().Application("LicenceTests" & Guid.NewGuid().ToString("N")).Version("1.1.0").Level(IdentificationLevel.User).DemoDays(45).Runs(-1).CanChangeServerAddress(False).RegisterServerAddress("http://licence.example/Licence2/Service/Licence.asmx").PublicKey(PublicKey).Password("test").Build()
    End Function

    <Fact>
    Public Sub FirstRunStartsTheDemo()
        Dim lic = NewLicence()
        ' Check on a record that has never been stored starts the demo and stores it, so the
        ' record read on the next line is already in the Demo state.
        lic.Check()
        Dim r = LicenceFile.Current(lic)
        Assert.Equal(LicenceState.Demo, r.State)
        ' Expiration equals Date.Today plus 45 days, so it carries no time of day: a test run at
        ' any hour still expires at midnight 45 days on.
        Assert.Equal(Date.Today.AddDays(45), r.Expiration)
        ' The description is the DemoExpireAt resource text, then the long date, a space and the
        ' short time of the expiry; because of the midnight expiry, the time part is midnight in
        ' the current culture's short format.
        Assert.Equal(Resource.DemoExpireAt & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString(), LicenceFile.Current.GetDescription(r))
    End Sub

    <Fact>
    Public Sub CheckThrowsWhenTheDemoHasEnded()
        Dim lic = NewLicence()
        ' The library's own ended demo, stored through CheckLicence.
        Assert.False(LicenceFile.Current.CheckLicence(New LicenceFile.Record(lic, False)))
        ' An ended demo makes Check throw. Assert.Throws(Of Exception) passes only for that exact
        ' type, not for a subclass of it.
        Assert.Throws(Of Exception)(Sub() lic.Check())
        ' The failed Check leaves the stored record in DemoExpired rather than Demo.
        Assert.Equal(LicenceState.DemoExpired, LicenceFile.Current(lic).State)
    End Sub

    <Fact>
    Public Sub OnlineRegistrationIsRefused()
        Dim lic = NewLicence()
        Dim r = LicenceFile.Current(lic)
        ' Registering with the five details moves the record into WaitResponse before any answer
        ' comes back.
        LicenceFile.Current.Register(r, "Kiss Anna", "Anna Kft.", "Budapest", "anna@example.hu", "+36 1 234 5678")
        Assert.Equal(LicenceState.WaitResponse, r.State)
        Assert.StartsWith(Resource.WaitExpire, LicenceFile.Current.GetDescription(r))
        ' mustConnect: the server was reached (no NoConnectionException) and granted nothing.
        Assert.True(LicenceFile.Current.CheckLicence(r, True, True))
        ' The server answered but granted nothing, so CheckLicence returned True while the state
        ' stayed WaitResponse.
        Assert.Equal(LicenceState.WaitResponse, r.State)
    End Sub

    <Fact>
    Public Sub OfflineRegistrationKeyHoldsTheDetails()
        Dim lic = NewLicence()
        Dim r = LicenceFile.Current(lic)
        LicenceFile.Current.Register(r, "Kiss Anna", "Anna Kft.", "Budapest", "anna@example.hu", "+36 1 234 5678")
        Dim key As New Xml.XmlDocument
        ' The registration key is an XML document with an object root. Application and Request/ID
        ' must match the record, so a key made for one record can't be applied to another.
        key.LoadXml(LicenceFile.Current.GetRegistrationKey(r))
        Assert.Equal(r.Application, key.SelectSingleNode("/object/Application").InnerText)
        Assert.Equal(r.ID, key.SelectSingleNode("/object/Request/ID").InnerText)
        ' The five Request elements, joined with "|" in the order Register took them, are compared
        ' in one assertion.
        Assert.Equal("Kiss Anna|Anna Kft.|Budapest|anna@example.hu|+36 1 234 5678",
                     String.Join("|", {"Name", "Company", "Address", "Email", "Phone"}.Select(Function(n) key.SelectSingleNode("/object/Request/" & n).InnerText)))
    End Sub

    <Fact>
    Public Sub UnsignedKeyIsRefused()
        Dim lic = NewLicence()
        Dim r = LicenceFile.Current(lic)
        ' A key with a Granted result but no signature. ApplyKey returns the CantApply text rather
        ' than throwing.
        Dim key = "<object><Number>0</Number><Result>Granted</Result><Used>0</Used><TotalRuns>-1</TotalRuns><NeedExpiration>false</NeedExpiration><NeedProvision>false</NeedProvision></object>"
        Assert.Equal(Resource.CantApply, LicenceFile.Current.ApplyKey(r, key))
        ' The refused key changes nothing: the state is still Demo and the expiry is still today
        ' plus 45.
        Assert.Equal(LicenceState.Demo, r.State)
        Assert.Equal(Date.Today.AddDays(45), r.Expiration)
    End Sub

    <Fact>
    Public Sub ProvisionTextIsTheStoredLog()
        Dim lic = NewLicence()
        Dim r = LicenceFile.Current(lic)
        ' GetProvision returns the added log text exactly as it was added, with no wrapping
        ' element around it.
        r.AddProvision("<Use><Time>1</Time></Use>")
        Assert.Equal("<Use><Time>1</Time></Use>", LicenceFile.Current.GetProvision(r))
    End Sub

    <Fact>
    Public Sub DialogShowsTheStateAndMarksWrongFields()
        Dim lic = NewLicence()
        ' These are filled inside the timer handler while the dialog is open, and asserted only
        ' after ShowForm returns.
        Dim state = "", description = "", nameError = "", emailError = ""
        ' ShowForm blocks in the dialog's own message loop. A Windows Forms timer still ticks in
        ' that loop, so after 300 ms the handler can read and drive the open form.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               ' Stopping first makes the handler run once; a second tick would
                               ' find no form and fail on Single.
                               t.Stop()
                               Dim f = Application.OpenForms.OfType(Of LicenceForm).Single()
                               Try
                                   state = f.Label_State.Text
                                   description = f.StateTextBox.Text
                                   ' The first click has every field empty, so the name field must
                                   ' carry the PleaseFill error.
                                   f.RegisterButton.PerformClick()
                                   nameError = f.ErrorProvider.GetError(f.NameTextBox)
                                   f.NameTextBox.Text = "Kiss Anna"
                                   f.CompanyTextBox.Text = "Anna Kft."
                                   f.AddressTextBox.Text = "Budapest"
                                   f.PhoneTextBox.Text = "+36 1 234 5678"
                                   ' Every field is now filled, but the email has no domain
                                   ' ending, so the second click must mark only that field with
                                   ' PleaseCorrect.
                                   f.EmailTextBox.Text = "anna@example"
                                   f.RegisterButton.PerformClick()
                                   emailError = f.ErrorProvider.GetError(f.EmailTextBox)
                               Finally
                                   f.Close()
                               End Try
                           End Sub
        t.Start()
        lic.ShowForm()
        Dim r = LicenceFile.Current(lic)
        Assert.Equal(Resource.Demo, state)
        Assert.Equal(LicenceFile.Current.GetDescription(r), description)
        Assert.Equal(Resource.PleaseFill, nameError)
        Assert.Equal(Resource.PleaseCorrect, emailError)
        ' Both clicks were refused by validation, so nothing was registered: the record stays Demo
        ' and holds no name.
        Assert.Equal(LicenceState.Demo, r.State)
        Assert.Null(r.Name)
    End Sub

End Class
