' A wizard page that edits a project's vacuum rainwater drainage settings: text boxes and two
' combo boxes exposed as properties. Read and Write copy these properties to and from a
' ProjectMan.Project by name. Empty text boxes read as Nothing, and filled ones are converted with
' CInt or CDbl. The combo boxes are filled from database tables only once, either when the page is
' entered or when a setter runs first. Validating handlers reject badly formed numbers when focus
' leaves a box, and OnPageNext refuses to advance while a required field is empty.
Option Compare Text

Imports WeltaVex.Database

Public Class VacuumPage

    ''' <summary>
    ''' The property is untyped, so the getter can return Nothing for an empty box. OnPageNext
    ''' relies on that Nothing to spot missing data; any other text goes through CInt.
    ''' </summary>
    Public Property RainStrength()
        Get
            If RainStrengthTextBox.Text.Equals("") Then Return Nothing
            Return CInt(RainStrengthTextBox.Text)
        End Get
        Set(ByVal value)
            ' Passing Nothing clears the box; any other value is shown through ToString.
            If Not value Is Nothing Then : RainStrengthTextBox.Text = value.ToString : Else : RainStrengthTextBox.Text = "" : End If
        End Set
    End Property

    Public Property RainStrength100()
        Get
            If RainStrength100TextBox.Text.Equals("") Then Return Nothing
            Return CInt(RainStrength100TextBox.Text)
        End Get
        Set(ByVal value)
            If Not value Is Nothing Then : RainStrength100TextBox.Text = value.ToString : Else : RainStrength100TextBox.Text = "" : End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns whatever FormSupport.GetComboValue gives for the current selection. It is
    ''' not converted, unlike VacuumRoofFixMode.
    ''' </summary>
    Public Property VacuumBuildingType()
        Get
            Return FormSupport.GetComboValue(ComboBox_VacuumBuildingType)
        End Get
        Set(ByVal value)

            'Feltolteni a valasztek panelt
            If ComboBox_VacuumBuildingType.Items.Count = 0 Then
                ' The setter fills the list itself because Read can run before OnPageEnter has
                ' filled it, and SetComboValue needs items to select from. The arguments match the
                ' fill in OnPageEnter, so either path gives the same list.
                FormSupport.FillComboBox(ComboBox_VacuumBuildingType, DatabaseManager.Instance.CreateDataSet("buildingriskfacttype"), "id", Nothing, "name", True)
            End If

            FormSupport.SetComboValue(ComboBox_VacuumBuildingType, value)
        End Set
    End Property

    ''' <summary>
    ''' The risk factor is the only text field read as a Double rather than an Integer.
    ''' </summary>
    Public Property VacuumRiskFactor()
        Get
            If VacuumRiskFactorTextBox.Text.Equals("") Then Return Nothing
            Return CDbl(VacuumRiskFactorTextBox.Text)
        End Get
        Set(ByVal value)
            If Not value Is Nothing Then : VacuumRiskFactorTextBox.Text = value.ToString : Else : VacuumRiskFactorTextBox.Text = "" : End If
        End Set
    End Property

    Public Property RainWaterTemperature()
        Get
            If RainWaterTemperatureTextBox.Text.Equals("") Then Return Nothing
            Return CInt(RainWaterTemperatureTextBox.Text)
        End Get
        Set(ByVal value)
            If Not value Is Nothing Then : RainWaterTemperatureTextBox.Text = value.ToString : Else : RainWaterTemperatureTextBox.Text = "" : End If
        End Set
    End Property

    Public Property VerticalBorder()
        Get
            If VerticalBorderTextBox.Text.Equals("") Then Return Nothing
            Return CInt(VerticalBorderTextBox.Text)
        End Get
        Set(ByVal value)
            If Not value Is Nothing Then : VerticalBorderTextBox.Text = value.ToString : Else : VerticalBorderTextBox.Text = "" : End If
        End Set
    End Property


    ''' <summary>
    ''' The setter loads the list from a data set of "FixHold", while OnPageEnter loads it from the
    ''' Table object. Both guard on an empty list, so whichever runs first decides the source.
    ''' </summary>
    Public Property VacuumRoofFixMode() As Integer
        Get
            Return CInt(FormSupport.GetComboValue(ComboBox_RoofFixMode))
        End Get
        Set(ByVal value As Integer)

            If ComboBox_RoofFixMode.Items.Count = 0 Then
                FormSupport.FillComboBox(ComboBox_RoofFixMode, DatabaseManager.Instance.CreateDataSet("FixHold"), "id", "FixHold")
            End If

            FormSupport.SetComboValue(ComboBox_RoofFixMode, value)

        End Set
    End Property


    ''' <summary>
    ''' The building type is set before the risk factor. Selecting a type can fire
    ''' SelectedIndexChanged, which overwrites the risk factor box with the table's "param". Setting
    ''' the saved risk factor afterwards keeps the project's own value.
    ''' </summary>
    Friend Overrides Sub Read(ByVal proj As ProjectMan.Project)
        RainStrength = CStr(proj.GetProperty("RainStrength"))
        RainStrength100 = CStr(proj.GetProperty("RainStrength100"))
        RainWaterTemperature = CStr(proj.GetProperty("RainWaterTemperature"))
        VerticalBorder = CStr(proj.GetProperty("VerticalBorder"))
        VacuumBuildingType = proj.GetProperty("VacuumBuildingType")
        VacuumRiskFactor = proj.GetProperty("VacuumRiskFactor")
        ' CInt turns a missing (Nothing) property into 0.
        VacuumRoofFixMode = CInt(proj.GetProperty("VacuumRoofFixMode"))
    End Sub

    ''' <summary>
    ''' Each value is stored as its getter returns it, so an empty text box is written as Nothing.
    ''' </summary>
    Friend Overrides Sub Write(ByVal proj As ProjectMan.Project)
        proj.SetProperty("RainStrength", RainStrength)
        proj.SetProperty("RainStrength100", RainStrength100)
        proj.SetProperty("RainWaterTemperature", RainWaterTemperature)
        proj.SetProperty("VerticalBorder", VerticalBorder)
        proj.SetProperty("VacuumBuildingType", VacuumBuildingType)
        proj.SetProperty("VacuumRiskFactor", VacuumRiskFactor)
        proj.SetProperty("VacuumRoofFixMode", VacuumRoofFixMode)
    End Sub

    ''' <summary>
    ''' Both combo boxes are filled only while empty, so re-entering the page keeps the current
    ''' lists and selections.
    ''' </summary>
    Friend Overrides Sub OnPageEnter()
        MyBase.OnPageEnter()

        If ComboBox_VacuumBuildingType.Items.Count = 0 Then
            FormSupport.FillComboBox(ComboBox_VacuumBuildingType, DatabaseManager.Instance.CreateDataSet("buildingriskfacttype"), "id", Nothing, "name", True)
        End If

        If ComboBox_RoofFixMode.Items.Count = 0 Then
            Dim tbl As Table = DatabaseManager.Instance.Item("FixHold")
            FormSupport.FillComboBox(ComboBox_RoofFixMode, tbl, "id", "FixHold")
        End If

    End Sub

    ''' <summary>
    ''' Earlier markers are cleared, then fields are checked in a fixed order. Only the first empty
    ''' one gets a marker before returning False, so at most one error shows at a time. The risk
    ''' factor and the two combo boxes are not checked here.
    ''' </summary>
    Friend Overrides Function OnPageNext() As Boolean
        ErrorProvider.Clear()

        'Ha hianyzo adatot talalunk, akkor visszadobjuk hogy javitsak
        If RainStrength Is Nothing Then ErrorProvider.SetError(Me.RainStrengthTextBox, "Hiányzó adat!") : Return False
        If RainStrength100 Is Nothing Then ErrorProvider.SetError(Me.RainStrength100TextBox, "Hiányzó adat!") : Return False
        If RainWaterTemperature Is Nothing Then ErrorProvider.SetError(Me.RainWaterTemperatureTextBox, "Hiányzó adat!") : Return False

        If VerticalBorder Is Nothing Then ErrorProvider.SetError(Me.VerticalBorderTextBox, "Hiányzó adat!") : Return False

        ' The base check runs only once all four required fields are present.
        Return MyBase.OnPageNext()
    End Function

    Private Sub VacuumPage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Caption = "Vákuumos esővíz-elvezető rendszer adatok"

        RainStrengthLabel.Text = "Esőintenzitás:"
        RainStrength100Label.Text = "Esőintenzitás 100 évre:"
        RainWaterTempLabel.Text = "Esővíz hőmérséklet:"
        LabelVerticalBorder.Text = "Függőleges határhossz:"
        VacuumRiskfactorLabel.Text = "Rizikófaktor:"
        VacuumBuildingTypeLabel.Text = "Épület típusa:"
        RoofFixModeLabel.Text = "Tető rögzítés"

    End Sub

    ''' <summary>
    ''' An empty box passes here, because OnPageNext enforces required fields. Non-empty text that
    ''' fails CheckInteger with True sets e.Cancel, which keeps focus in the box.
    ''' ErrorProvider.Clear removes the markers on every control, not only this one.
    ''' </summary>
    Private Sub RainStrengthTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RainStrengthTextBox.Validating
        ErrorProvider.Clear()

        If (Not Me.RainStrengthTextBox.Text.Equals("")) AndAlso (Not FormSupport.CheckInteger(Me.RainStrengthTextBox.Text, True)) Then
            ErrorProvider.SetError(Me.RainStrengthTextBox, "Az értéknek pozitív egész számnak kell lennie")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' 100 ev
    ''' </summary>
    Private Sub RainStrength100TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RainStrength100TextBox.Validating
        ' Same rule as the rain strength box: empty text is allowed, otherwise CheckInteger must
        ' accept it.
        ErrorProvider.Clear()

        If (Not Me.RainStrength100TextBox.Text.Equals("")) AndAlso (Not FormSupport.CheckInteger(Me.RainStrength100TextBox.Text, True)) Then
            ErrorProvider.SetError(Me.RainStrength100TextBox, "Az értéknek pozitív egész számnak kell lennie")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The same integer check is applied to the rain water temperature.
    ''' </summary>
    Private Sub RainWaterTemperatureTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RainWaterTemperatureTextBox.Validating
        ErrorProvider.Clear()

        If (Not Me.RainWaterTemperatureTextBox.Text.Equals("")) AndAlso (Not FormSupport.CheckInteger(Me.RainWaterTemperatureTextBox.Text, True)) Then
            ErrorProvider.SetError(Me.RainWaterTemperatureTextBox, "Az értéknek pozitív egész számnak kell lennie")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' CheckTextBoxDouble receives the ErrorProvider and the message, so the marker is set inside
    ''' that call; this handler only cancels.
    ''' </summary>
    Private Sub VacuumRiskFactorTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles VacuumRiskFactorTextBox.Validating
        ErrorProvider.Clear()
        If Not (VacuumRiskFactorTextBox.Text = "") Then
            If Not FormSupport.CheckTextBoxDouble(ErrorProvider, Me.VacuumRiskFactorTextBox, "Az értéknek pozitív számnak kell lennie") Then
                e.Cancel = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' The handler filters the "buildingriskfacttype" table's "id" index by the selected id and
    ''' copies that record's "param" into the risk factor box. This gives the user the table's
    ''' default, which can still be edited.
    ''' </summary>
    Private Sub ComboBox_VacuumBuildingType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_VacuumBuildingType.SelectedIndexChanged
        Try

            Dim tbl As Table
            Dim idx As Table.Index

            tbl = DatabaseManager.Instance.Item("buildingriskfacttype")
            idx = tbl.GetIndex("id", "id")
            idx.SetFilter(FormSupport.GetComboValueInt(ComboBox_VacuumBuildingType))

            ' If no record matches the id, the risk factor box keeps its current text.
            If idx.FilterDataSet.RecordCount > 0 Then
                Me.VacuumRiskFactorTextBox.Text = idx.FilterDataSet.Fields.FieldByName("param").Value
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The vertical border length follows the same rule as the other integer boxes.
    ''' </summary>
    Private Sub VerticalBorderTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles VerticalBorderTextBox.Validating
        ErrorProvider.Clear()

        If (Not Me.VerticalBorderTextBox.Text.Equals("")) AndAlso (Not FormSupport.CheckInteger(Me.VerticalBorderTextBox.Text, True)) Then
            ErrorProvider.SetError(Me.VerticalBorderTextBox, "Az értéknek pozitív egész számnak kell lennie")
            e.Cancel = True
        End If
    End Sub
End Class
