' A wizard page that collects a project's name, folder and description together with the client's
' name, address and country, exposing each as a property backed directly by its form control. The
' country combo is filled from the "countries" database table (id as value, name as display) the
' first time any of Load, OnPageEnter or the Country setter runs; the item-count guard keeps it
' from being filled twice. OnPageNext blocks the wizard until the required fields are filled in,
' and Read and Write copy the client fields and description between the page and a Project's named
' properties.
Option Compare Text
Option Explicit On

Imports WeltaVex.ProjectMan
Imports WeltaVex.Database
Imports WeltaVex.Support
Imports WeltaVex.WinApi

Public Class ClientDataPage
    Inherits WizardPage

    ''' <summary>
    ''' Defaults to True; when False, OnPageNext does not require a project path.
    ''' </summary>
    Private m_CheckPath As Boolean = True

#Region "Properties"

    Public Property CheckPath() As Boolean
        Get
            Return m_CheckPath
        End Get
        Set(ByVal value As Boolean)
            m_CheckPath = value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return tbProjectName.Text
        End Get
        Set(ByVal value As String)
            tbProjectName.Text = value
        End Set
    End Property

    Public Property ProjectPath() As String
        Get
            Return PathTextBox.Text
        End Get
        Set(ByVal value As String)
            PathTextBox.Text = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return DescriptionTextBox.Text
        End Get
        Set(ByVal value As String)
            DescriptionTextBox.Text = value
        End Set
    End Property

    Public Property ClientName() As String
        Get
            Return tbName.Text
        End Get
        Set(ByVal value As String)
            tbName.Text = value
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

    ''' <summary>
    ''' Declared without a type, so Country is an Object; an unselected combo is expected to yield
    ''' Nothing, which OnPageNext checks for.
    ''' </summary>
    Public Property Country()
        Get
            Return GetComboValue(tbCountry)
        End Get
        Set(ByVal value)
            ' Filling the combo before SetComboValue lets a value assigned before the page has
            ' loaded or been entered, as Read does, still find a matching item.
            If tbCountry.Items.Count = 0 Then
                FillComboBox(tbCountry, DatabaseManager.Instance("countries"), "id", , "name")
            End If
            SetComboValue(tbCountry, value)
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

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fields are checked in a fixed order and only the first empty one is flagged. For example,
    ''' with both the project name and the city empty, only tbProjectName gets an error and the
    ''' method returns False. Clear removes the markers left by an earlier attempt.
    ''' </summary>
    Friend Overrides Function OnPageNext() As Boolean
        'ha nem tud továbblmenni megadja melyik kontrolra állt a cursor.
        ErrorProvider.Clear()
        If ProjectName.Equals("") Then
            ErrorProvider.SetError(tbProjectName, "Hiányzó adat!")
            Return False
        ElseIf m_CheckPath AndAlso ProjectPath.Equals("") Then
            ' The error icon is attached to the browse button rather than to PathTextBox.
            ErrorProvider.SetError(ProjectPathButton, "Hiányzó adat!")
            Return False
        ElseIf ClientName.Equals("") Then
            ErrorProvider.SetError(tbName, "Hiányzó adat!")
            Return False
        ElseIf Country Is Nothing Then
            ErrorProvider.SetError(tbCountry, "Hiányzó adat!")
            Return False
        ElseIf City.Equals("") Then
            ErrorProvider.SetError(tbCity, "Hiányzó adat!")
            Return False
        ElseIf Zip.Equals("") Then
            ErrorProvider.SetError(tbZip, "Hiányzó adat!")
            Return False
        ElseIf Address.Equals("") Then
            ErrorProvider.SetError(tbAddress, "Hiányzó adat!")
            Return False
        Else
            ' Only after every required field is present does the base class decide whether the
            ' page may advance.
            Return MyBase.OnPageNext()
        End If
    End Function

    Private Sub ClientDataPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Caption = "Projektnév és ügyfél adatok"
        '----- initialize caption-ok -----
        gbClientData.Text = "Ügyfél adat"
        lbAddress.Text = "Cím:"
        lbZip.Text = "Ir.szám:"
        lbCity.Text = "Város:"
        lbCountry.Text = "Ország:"
        lbName.Text = "Név:"
        lbProjectName.Text = "Projekt neve:"
        PathLabel.Text = "Projekt útvonal:"
        DescriptionLabel.Text = "Leírás:"
        '----- initialize fields suggestions
        If tbCountry.Items.Count = 0 Then FillComboBox(tbCountry, DatabaseManager.Instance("countries"), "id", , "name")
    End Sub

    Private Sub ProjectPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectPathButton.Click
        FolderBrowserDialog.Description = "Válasszon könyvtárat"
        ' A cancelled dialog leaves the previous path unchanged.
        If DialogResult.OK = FolderBrowserDialog.ShowDialog Then
            PathTextBox.Text = FolderBrowserDialog.SelectedPath
        End If
    End Sub

    Friend Overrides Sub OnPageEnter()
        MyBase.OnPageEnter()
        ' Repeats the guarded fill so that the combo has items whenever the page is shown.
        If tbCountry.Items.Count = 0 Then FillComboBox(tbCountry, DatabaseManager.Instance("countries"), "id", , "name")
    End Sub

    Friend Overrides Sub Read(ByVal proj As Project)

        ' Only the client fields and the description are loaded here; the project name and path
        ' are not set from the Project.
        ClientName = proj.GetProperty("ClientName")
        City = proj.GetProperty("ClientCity")
        ' The stored country is converted with CInt into the integer id that the combo's values
        ' use.
        Country = CInt(proj.GetProperty("ClientCountry"))
        Zip = proj.GetProperty("ClientZip")
        Address = proj.GetProperty("ClientAddress")

        Description = proj.GetProperty("ClientDescription")
    End Sub

    Friend Overrides Sub Write(ByVal proj As Project)
        ' Writes under the same keys that Read uses, so a Write followed by a Read restores the
        ' same client fields.
        proj.SetProperty("ClientName", ClientName)
        proj.SetProperty("ClientCity", City)
        proj.SetProperty("ClientCountry", Country)
        proj.SetProperty("ClientZip", Zip)
        proj.SetProperty("ClientAddress", Address)

        proj.SetProperty("ClientDescription", Description)
    End Sub

#End Region

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged

    End Sub
End Class
