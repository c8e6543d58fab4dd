' Edits a project's site data in a wizard page: property identifier, address, a country picked
' from a database-backed combo, coordinates, north angle, elevation and its reference level. Read
' fills the controls from named project properties and Write stores them back under the same keys.
' Entering the page copies the shared address fields from the linked ClientData page, and going
' back pushes them the other way, so both pages show the same values. Next is blocked until the
' required text and country fields are filled, while the numeric boxes are checked one at a time
' as they lose focus.
Option Compare Text

Imports WeltaVex.Database

Public Class SiteDataPage
    Inherits WizardPage

    ''' <summary>
    ''' The string properties map straight onto their text boxes, so a blank field gives an empty
    ''' string rather than Nothing, which is what OnPageNext tests for.
    ''' </summary>
    Public Property PropertyID() As String
        Get
            Return PropertyIDTextBox.Text
        End Get
        Set(ByVal value As String)
            PropertyIDTextBox.Text = value
        End Set
    End Property

    Public Property City() As String
        Get
            Return tbCity.Text
        End Get
        Set(ByVal value As String)
            tbCity.Text = value
        End Set
    End Property

    Public Property Zip() As String
        Get
            Return tbZip.Text
        End Get
        Set(ByVal value As String)
            tbZip.Text = value
        End Set
    End Property

    Public Property Country() As Object
        Get
            Return FormSupport.GetComboValue(Me.tbCountry)
        End Get
        Set(ByVal value As Object)
            ' The combo is filled lazily from the database's countries (value "id", shown "name")
            ' the first time a value is set. This lets Read or OnPageEnter set a country before
            ' the combo was ever populated, and the count check stops a second fill from
            ' duplicating items.
            If Me.tbCountry.Items.Count = 0 Then
                FormSupport.FillComboBox(Me.tbCountry, DatabaseManager.Instance.countries, "id", , "name")
            End If
            FormSupport.SetComboValue(Me.tbCountry, value)
        End Set
    End Property

    Public Property Address() As String
        Get
            Return tbAddress.Text
        End Get
        Set(ByVal value As String)
            tbAddress.Text = value
        End Set
    End Property

    Public Property Latitude() As Object
        Get
            ' Empty text maps to Nothing and the setter maps Nothing back to empty text, so an
            ' unset coordinate survives a Write and Read round trip unchanged.
            If LatitudeTextBox.Text.Equals("") Then Return Nothing
            Return FormSupport.ToDouble(LatitudeTextBox.Text)
        End Get
        Set(ByVal Value As Object)
            If Not Value Is Nothing Then
                LatitudeTextBox.Text = Value.ToString
            Else
                LatitudeTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Longitude() As Object
        Get
            If LongitudeTextBox.Text.Equals("") Then Return Nothing
            Return FormSupport.ToDouble(LongitudeTextBox.Text)
        End Get
        Set(ByVal Value As Object)
            If Not Value Is Nothing Then
                LongitudeTextBox.Text = Value.ToString
            Else
                LongitudeTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property NorthAngle() As Object
        Get
            If NorthAngleTextBox.Text.Equals("") Then Return Nothing
            ' CInt rounds fractional text to an even integer, e.g. "12.5" becomes 12. It throws on
            ' non-numeric text, which the Validating handler is there to keep out of the box.
            Return CInt(NorthAngleTextBox.Text)
        End Get
        Set(ByVal Value As Object)
            If Not Value Is Nothing Then
                NorthAngleTextBox.Text = Value.ToString
            Else
                NorthAngleTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Elevation() As Object
        Get
            If ElevationTextBox.Text.Equals("") Then Return Nothing
            Return FormSupport.ToDouble(ElevationTextBox.Text)
        End Get
        Set(ByVal Value As Object)
            If Not Value Is Nothing Then
                ElevationTextBox.Text = Value.ToString
            Else
                ElevationTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Above() As Object
        Get
            ' Returns whatever GetComboValue yields for the selection. OnPageEnter selects the
            ' first item when nothing is selected, so after entering the page there is normally a
            ' value.
            Return FormSupport.GetComboValue(AboveComboBox)
        End Get
        Set(ByVal value As Object)
            FormSupport.SetComboValue(AboveComboBox, value)
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the user can go back: OnPagePrev uses it without a Nothing check,
    ''' while OnPageEnter skips the copy when it is Nothing.
    ''' </summary>
    Public Property ClientData As ClientDataPage

    Friend Overrides Function OnPagePrev() As Boolean
        ' The page's property identifier is shared as the client page's project name, so editing
        ' either one changes both.
        ClientData.ProjectName = Me.PropertyID
        ClientData.Country = Me.Country
        ClientData.City = Me.City
        ClientData.Zip = Me.Zip
        ClientData.Address = Me.Address
        Return MyBase.OnPagePrev()
    End Function

    Friend Overrides Sub OnPageEnter()
        MyBase.OnPageEnter()
        If Not Me.ClientData Is Nothing Then
            Me.PropertyID = ClientData.ProjectName
            Me.Country = ClientData.Country
            Me.City = ClientData.City
            Me.Zip = ClientData.Zip
            Me.Address = ClientData.Address
        End If

        ' Load adds the same single item. The count check makes whichever handler runs first the
        ' only one that adds it.
        If Me.AboveComboBox.Items.Count = 0 Then
            AboveComboBox.Items.AddRange(New Object() {New ComboItem("Balti tenger", "Balti tenger")})
        End If

        If Me.AboveComboBox.SelectedIndex = -1 And Me.AboveComboBox.Items.Count > 0 Then
            Me.AboveComboBox.SelectedIndex = 0
        End If

    End Sub

    Friend Overrides Function OnPageNext() As Boolean
        ' Errors are cleared first and each check returns at the first gap, so only one missing
        ' field is marked at a time, in this top-to-bottom order. Coordinates, north angle and
        ' elevation are optional.
        Me.ErrorProvider.Clear()
        If PropertyID.Equals("") Then
            ErrorProvider.SetError(Me.PropertyIDTextBox, "Hiányzó adat!")
            Return False
        End If
        If Country Is Nothing Then
            ErrorProvider.SetError(Me.tbCountry, "Hiányzó adat!")
            Return False
        End If
        If City.Equals("") Then
            ErrorProvider.SetError(Me.tbCity, "Hiányzó adat!")
            Return False
        End If
        If Zip.Equals("") Then
            ErrorProvider.SetError(Me.tbZip, "Hiányzó adat!")
            Return False
        End If
        If Address.Equals("") Then
            ErrorProvider.SetError(Me.tbAddress, "Hiányzó adat!")
            Return False
        End If

        Return MyBase.OnPageNext()

    End Function

    Friend Overrides Sub Read(ByVal proj As WeltaVex.ProjectMan.Project)
        Me.PropertyID = proj.GetProperty("PropertyID")
        Me.City = proj.GetProperty("SiteCity")
        ' Country and Above are passed to the combos as strings via CStr, and CStr turns a Nothing
        ' property into an empty string. The numeric values go in as objects and are formatted by
        ' their setters.
        Me.Country = CStr(proj.GetProperty("SiteCountry"))
        Me.Zip = proj.GetProperty("SiteZip")
        Me.Address = proj.GetProperty("SiteAddress")
        Me.Latitude = proj.GetProperty("Latitude")
        Me.Longitude = proj.GetProperty("Longitude")
        Me.NorthAngle = proj.GetProperty("NorthAngle")
        Me.Elevation = proj.GetProperty("Elevation")
        Me.Above = CStr(proj.GetProperty("Above"))
    End Sub

    Friend Overrides Sub Write(ByVal proj As WeltaVex.ProjectMan.Project)
        ' The keys must match those used in Read. Empty numeric boxes are stored as Nothing, which
        ' Read turns back into empty text.
        proj.SetProperty("PropertyID", Me.PropertyID)
        proj.SetProperty("SiteCity", Me.City)
        proj.SetProperty("SiteCountry", Me.Country)
        proj.SetProperty("SiteZip", Me.Zip)
        proj.SetProperty("SiteAddress", Me.Address)
        proj.SetProperty("Latitude", Me.Latitude)
        proj.SetProperty("Longitude", Me.Longitude)
        proj.SetProperty("NorthAngle", Me.NorthAngle)
        proj.SetProperty("Elevation", Me.Elevation)
        proj.SetProperty("Above", Me.Above)

    End Sub

    Private Sub SiteDataPage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the page caption and label texts in code rather than in the designer.
        Me.Caption = "Projekt adatok"
        Me.PropertyIDLabel.Text = "Ingatlan:"
        Me.lbAddress.Text = "Cím:"
        Me.lbZip.Text = "Ir.szám:"
        Me.lbCity.Text = "Város:"
        Me.lbCountry.Text = "Ország:"
        Me.LongitudeLabel.Text = "Hosszúság:"
        Me.LatitudeLabel.Text = "Szélesség:"
        Me.NorthAngleLabel.Text = "Tájolás északhoz képest:"
        Me.AboveLabel.Text = "Viszonyítás:"
        Me.ElevationLabel.Text = "Magasság:"

        If Me.AboveComboBox.Items.Count = 0 Then
            AboveComboBox.Items.AddRange(New Object() {New ComboItem("Balti tenger", "Balti tenger")})
        End If

    End Sub


    Private Sub LatitudeTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LatitudeTextBox.Validating
        ' Clear removes every error on the page, including one set by OnPageNext on another
        ' control, not just the error for this box.
        Me.ErrorProvider.Clear()
        If Not Me.LatitudeTextBox.Text.Equals("") Then
            If Not FormSupport.CheckFloat(Me.LatitudeTextBox.Text, False) Then
                Me.ErrorProvider.SetError(Me.LatitudeTextBox, "Az értéknek számnak kell lennie")
                ' Cancelling keeps the focus in the box until it holds a valid number or is
                ' emptied. Empty text is always accepted because the field is optional.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub LongitudeTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LongitudeTextBox.Validating
        Me.ErrorProvider.Clear()
        If Not Me.LongitudeTextBox.Text.Equals("") Then
            If Not FormSupport.CheckFloat(Me.LongitudeTextBox.Text, False) Then
                Me.ErrorProvider.SetError(Me.LongitudeTextBox, "Az értéknek számnak kell lennie")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub NorthAngleTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles NorthAngleTextBox.Validating
        Me.ErrorProvider.Clear()
        If Not Me.NorthAngleTextBox.Text.Equals("") Then
            ' Checks for an integer rather than a float, in line with the CInt conversion in the
            ' NorthAngle getter.
            If Not FormSupport.CheckInteger(Me.NorthAngleTextBox.Text, False) Then
                Me.ErrorProvider.SetError(Me.NorthAngleTextBox, "Az értéknek egész számnak kell lennie")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ElevationTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ElevationTextBox.Validating
        Me.ErrorProvider.Clear()
        If Not Me.ElevationTextBox.Text.Equals("") Then
            If Not FormSupport.CheckFloat(Me.ElevationTextBox.Text, False) Then
                Me.ErrorProvider.SetError(Me.ElevationTextBox, "Az értéknek számnak kell lennie")
                e.Cancel = True
            End If
        End If

    End Sub

End Class
