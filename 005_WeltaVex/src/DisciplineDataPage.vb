' Binds the building, water, heating, floor heating and cooling input fields of a paged form to a
' project, with each property turning a control's text or selection into a value and back. Read
' pulls every value through GetProperty and pushes it into the controls via the property setters,
' and Write collects the getters back through SetProperty. The hot water temperature, building
' type and refrigerant combo boxes are filled lazily, both in their setters and in OnPageEnter, so
' whichever runs first finds the list populated. Picking a building type or a fluid copies values
' from its database row into the water consumption, viscosity and density boxes. Validating
' handlers check the number fields one box at a time, and OnPageNext blocks leaving the page while
' the winter temperature is empty.
Imports WeltaVex.Database

Public Class DisciplineDataPage

    Public Property HWTemperature
        Get
            ' The getter converts the combo text with CInt, so the value comes back as an Integer
            ' rather than the item string.
            Return CInt(ComboBox_HWT.Text)
        End Get
        Set(ByVal value)

            ' The setter adds the 51 choices from 40 to 90 itself when the list is still empty, so
            ' a value set before OnPageEnter has run still finds a matching item. OnPageEnter
            ' repeats the same guarded fill, and the two loops must stay in step.
            If ComboBox_HWT.Items.Count = 0 Then
                For i = 40 To 90
                    ComboBox_HWT.Items.Add(i.ToString)
                Next
            End If
            ' Assigning Text selects the matching item when there is one. A value outside 40 to
            ' 90, or Nothing, leaves SelectedIndex at -1, and OnPageEnter then replaces it with 60
            ' when it runs afterwards.
            ComboBox_HWT.Text = value
        End Set
    End Property

    Public Property BuildingType
        Get
            ' Building type is read and restored through GetComboValue and SetComboValue, by the
            ' item's value, while FluidType works through the shown text.
            Return GetComboValue(ComboBox_BuildingType)
        End Get
        Set(ByVal value)

            ' Filled from the buildingtype table only when empty, for the same reason as the HWT
            ' list.
            If ComboBox_BuildingType.Items.Count = 0 Then
                FillComboBox(ComboBox_BuildingType, DatabaseManager.Instance("buildingtype"), "id",
                             Nothing, "name", True)
            End If

            ' If this changes the selection, ComboBox_BuildingType_SelectedIndexChanged fires and
            ' overwrites the water consumption box, which is why Read sets WaterConsumption after
            ' BuildingType.
            SetComboValue(ComboBox_BuildingType, value)
        End Set
    End Property

    Public Property WaterConsumption
        Get
            ' Any text Convert.ToInt32 cannot parse, such as an empty box or "12.5", yields 0
            ' rather than Nothing, so Write stores 0 for an unusable entry.
            Try
                Return Convert.ToInt32(WaterConsumptionTextBox.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value)

            ' Nothing clears the box and any other value is shown through ToString; every text
            ' setter on this page follows the same pattern.
            If value IsNot Nothing Then
                WaterConsumptionTextBox.Text = value.ToString
            Else
                WaterConsumptionTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property WinterTemperature
        Get
            ' Only an empty box maps to Nothing, and that is what OnPageNext tests. Other text
            ' goes through CInt, which rounds a fraction to the nearest even integer at .5, so
            ' "-12.5" gives -12.
            If WinterTextBox.Text.Equals("") Then Return Nothing
            Return CInt(WinterTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                WinterTextBox.Text = value.ToString
            Else
                WinterTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Slab_thickness
        Get
            ' Same empty-means-Nothing rule as WinterTemperature; the validator for this box
            ' checks for an integer with CheckTextBoxInteger.
            If Slab_thicknessTextBox.Text.Equals("") Then Return Nothing
            Return CInt(Slab_thicknessTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                Slab_thicknessTextBox.Text = value.ToString
            Else
                Slab_thicknessTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Ceiling_height
        Get
            ' Mirrors Slab_thickness. Both are read with CInt, so any fraction in the text would
            ' be rounded away rather than kept.
            If Ceiling_heightTextBox.Text.Equals("") Then Return Nothing
            Return CInt(Ceiling_heightTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                Ceiling_heightTextBox.Text = value.ToString
            Else
                Ceiling_heightTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property HeatingCalcVelocity
        Get
            Try
                Return ToDouble(VelocityTextBox.Text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                VelocityTextBox.Text = value.ToString
            Else
                VelocityTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property HC_Forw
        Get
            If SupplyHeatingTemperatureTextBox.Text.Equals("") Then Return Nothing
            ' The validator accepts decimals, so ToDouble keeps the fraction. For example, "70.5"
            ' reads as 70.5. The same applies to the other temperature getters.
            Return ToDouble(SupplyHeatingTemperatureTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                SupplyHeatingTemperatureTextBox.Text = value.ToString
            Else
                SupplyHeatingTemperatureTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property WaterCalcVelocity
        Get
            Try
                Return ToDouble(WVelocityTextBox.Text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                WVelocityTextBox.Text = value.ToString
            Else
                WVelocityTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property WaterStrangVelocity
        Get
            Try
                Return ToDouble(WaterStrangVelocityTextBox.Text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                WaterStrangVelocityTextBox.Text = value.ToString
            Else
                WaterStrangVelocityTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property HC_Bacw
        Get
            If ReturnHeatingTemperatureTextBox.Text.Equals("") Then Return Nothing
            Return ToDouble(ReturnHeatingTemperatureTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                ReturnHeatingTemperatureTextBox.Text = value.ToString
            Else
                ReturnHeatingTemperatureTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property HeatingFixed
        Get
            ' Encodes the radio pair as 1 when FixedSupplyRadioButton is checked and 2 otherwise,
            ' so any state without that button checked reads as 2.
            If FixedSupplyRadioButton.Checked Then
                Return 1
            Else
                Return 2
            End If
        End Get
        Set(ByVal value)
            ' Checking the supply button first makes it the default for every value except 2,
            ' including Nothing and 1. For 2, the return button is checked next, and the getter
            ' reports 2 only if that also leaves FixedSupplyRadioButton unchecked.
            FixedSupplyRadioButton.Checked = True
            If value IsNot Nothing AndAlso CInt(value) = 2 Then FixedReturnRadioButton.Checked = True

        End Set
    End Property

    Public Property HeatingStrangVelocity
        Get
            Try
                Return ToDouble(HeatingStrangVelocityTextBox.Text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                HeatingStrangVelocityTextBox.Text = value.ToString
            Else
                HeatingStrangVelocityTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property FH_Forw
        Get
            If SupplyFloorHeatingTemperatureTextBox.Text.Equals("") Then Return Nothing
            Return ToDouble(SupplyFloorHeatingTemperatureTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                SupplyFloorHeatingTemperatureTextBox.Text = value.ToString
            Else
                SupplyFloorHeatingTemperatureTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property FH_Bacw
        Get
            If ReturnFloorHeatingTemperatureTextBox.Text.Equals("") Then Return Nothing
            Return ToDouble(ReturnFloorHeatingTemperatureTextBox.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                ReturnFloorHeatingTemperatureTextBox.Text = value.ToString
            Else
                ReturnFloorHeatingTemperatureTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property CC_Forw
        Get
            If txtCoolingForw.Text.Equals("") Then Return Nothing
            Return ToDouble(txtCoolingForw.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                txtCoolingForw.Text = value.ToString
            Else
                txtCoolingForw.Text = ""
            End If
        End Set
    End Property

    Public Property CC_Bacw
        Get
            If txtCoolingBack.Text.Equals("") Then Return Nothing
            Return ToDouble(txtCoolingBack.Text)
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                txtCoolingBack.Text = value.ToString
            Else
                txtCoolingBack.Text = ""
            End If
        End Set
    End Property

    '----------------------------------------------------------
    ' Hűtőfolyadék típusa
    '----------------------------------------------------------
    Public Property FluidType
        Get
            ' Returns the shown name rather than an id, so the project keeps the fluid as text and
            ' the setter matches it back by text through SetComboValueText.
            Return ComboBox_Refrigerant.Text
        End Get
        Set(ByVal value)
            ' Lazy fill from the fluids table, repeated with the same guard in OnPageEnter.
            If ComboBox_Refrigerant.Items.Count = 0 Then
                FillComboBox(ComboBox_Refrigerant, DatabaseManager.Instance("fluids"), "id", Nothing,
                  "name", True)
            End If
            ' Nothing leaves the current selection untouched instead of clearing it, so the
            ' default chosen in OnPageEnter can still apply.
            If value IsNot Nothing Then

                SetComboValueText(ComboBox_Refrigerant, value)
            End If
        End Set
    End Property

    Public Property Viscosity
        Get
            Try
                Return ToDouble(ViscosityTextBox.Text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                ViscosityTextBox.Text = value.ToString
            Else
                ViscosityTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Density
        Get
            Try
                Return ToDouble(DensityTextBox.Text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value)
            If value IsNot Nothing Then
                DensityTextBox.Text = value.ToString
            Else
                DensityTextBox.Text = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs the base entry logic first, then makes sure each of the three combo boxes has items and
    ''' a selection before the user sees the page.
    ''' </summary>
    Friend Overrides Sub OnPageEnter()
        MyBase.OnPageEnter()

        '----------------------------------------------------------
        ' HWT előállítása itt, hogy ne felejtődjön el
        '----------------------------------------------------------
        If ComboBox_HWT.Items.Count = 0 Then
            For i = 40 To 90
                ComboBox_HWT.Items.Add(i.ToString)
            Next
            ' A freshly filled list starts at 60. When the HWTemperature setter filled the list
            ' earlier, the check on the next line still falls back to 60 if the set text matched
            ' no item.
            ComboBox_HWT.SelectedItem = "60"
        End If
        '----------------------------------------------------------
        If ComboBox_HWT.SelectedIndex = -1 And ComboBox_HWT.Items.Count > 0 Then ComboBox_HWT.SelectedItem = "60"

        '----------------------------------------------------------
        If ComboBox_BuildingType.Items.Count = 0 Then
            FillComboBox(ComboBox_BuildingType, DatabaseManager.Instance("buildingtype"), "id", Nothing,
                         "name", True)
        End If
        ' When nothing is selected, the first building type is chosen. Moving SelectedIndex from
        ' -1 to 0 fires SelectedIndexChanged, which fills the water consumption box from that row.
        If ComboBox_BuildingType.SelectedIndex = -1 And ComboBox_BuildingType.Items.Count > 0 Then ComboBox_BuildingType.SelectedIndex = 0

        '----------------------------------------------------------
        ' Hűtőközeg
        '----------------------------------------------------------
        If ComboBox_Refrigerant.Items.Count = 0 Then
            FillComboBox(ComboBox_Refrigerant, DatabaseManager.Instance("fluids"), "id", Nothing,
            "name", True)
        End If
        If ComboBox_Refrigerant.SelectedIndex = -1 And ComboBox_Refrigerant.Items.Count > 0 Then
            ' The refrigerant default goes through SetComboValue with 0 rather than SelectedIndex
            ' = 0, so which entry it picks, if any, depends on the item values FillComboBox
            ' stored.
            SetComboValue(ComboBox_Refrigerant, 0)

        End If
    End Sub

    ''' <summary>
    ''' Clears earlier errors, then allows moving on only when the winter temperature box is
    ''' non-empty. This is the only required field on the page, and after that check the base class
    ''' decides.
    ''' </summary>
    Friend Overrides Function OnPageNext() As Boolean
        ErrorProvider.Clear()
        If WinterTemperature Is Nothing Then
            ' The message reads "Missing data!" and is attached to the winter box; returning False
            ' keeps the user on the page.
            ErrorProvider.SetError(WinterTextBox, "Hiányzó adat!")
            Return False
        End If
        Return MyBase.OnPageNext()
    End Function

    ''' <summary>
    ''' The order of assignments matters in two places. BuildingType is set before WaterConsumption,
    ''' and FluidType before Viscosity and Density, because selecting a building type or fluid fires
    ''' a handler that overwrites those boxes from the database. Setting the stored values
    ''' afterwards keeps what the project saved.
    ''' </summary>
    Friend Overrides Sub Read(ByVal proj As ProjectMan.Project)

        HWTemperature = proj.GetProperty("HWTemperature")

        BuildingType = proj.GetProperty("BuildingType")
        ' For example, a stored 120 replaces whatever watercons value the selected building type's
        ' row has just written.
        WaterConsumption = proj.GetProperty("WaterConsumption")
        WinterTemperature = proj.GetProperty("WinterTemperature")

        WaterCalcVelocity = proj.GetProperty("WaterCalcVelocity")
        WaterStrangVelocity = proj.GetProperty("WaterStrangVelocity")

        Slab_thickness = proj.GetProperty("Slab_thickness")
        Ceiling_height = proj.GetProperty("Ceiling_height")

        HC_Bacw = proj.GetProperty("HC_Bacw")
        HC_Forw = proj.GetProperty("HC_Forw")
        HeatingCalcVelocity = proj.GetProperty("HeatingCalcVelocity")
        HeatingStrangVelocity = proj.GetProperty("HeatingStrangVelocity")
        HeatingFixed = proj.GetProperty("HeatingFixed")

        FH_Bacw = proj.GetProperty("FH_Bacw")
        FH_Forw = proj.GetProperty("FH_Forw")

        CC_Bacw = proj.GetProperty("CC_Bacw")
        CC_Forw = proj.GetProperty("CC_Forw")
        FluidType = proj.GetProperty("FluidType")
        ' A stored Nothing clears the box even if the fluid handler has just filled it, because
        ' the setter writes an empty string.
        Viscosity = proj.GetProperty("Viscosity")
        Density = proj.GetProperty("Density")


    End Sub

    ''' <summary>
    ''' Saves every property under the same key Read uses. Only getters run here, so the order of
    ''' the calls does not touch the controls. WaterConsumption is saved as 0 when its box is
    ''' unparsable, and the velocity, viscosity and density fields as Nothing.
    ''' </summary>
    Friend Overrides Sub Write(ByVal proj As ProjectMan.Project)
        proj.SetProperty("HWTemperature", HWTemperature)
        proj.SetProperty("WinterTemperature", WinterTemperature)
        proj.SetProperty("WaterCalcVelocity", WaterCalcVelocity)
        proj.SetProperty("WaterStrangVelocity", WaterStrangVelocity)
        proj.SetProperty("HeatingStrangVelocity", HeatingStrangVelocity)
        proj.SetProperty("BuildingType", BuildingType)
        proj.SetProperty("WaterConsumption", WaterConsumption)
        proj.SetProperty("Slab_thickness", Slab_thickness)
        proj.SetProperty("Ceiling_height", Ceiling_height)
        proj.SetProperty("HeatingCalcVelocity", HeatingCalcVelocity)
        proj.SetProperty("HC_Forw", HC_Forw)
        proj.SetProperty("HC_Bacw", HC_Bacw)
        proj.SetProperty("HeatingFixed", HeatingFixed)
        proj.SetProperty("FH_Forw", FH_Forw)
        proj.SetProperty("FH_Bacw", FH_Bacw)
        proj.SetProperty("CC_Forw", CC_Forw)
        proj.SetProperty("CC_Bacw", CC_Bacw)
        proj.SetProperty("FluidType", FluidType)
        proj.SetProperty("Viscosity", Viscosity)
        proj.SetProperty("Density", Density)
    End Sub


    ''' <summary>
    ''' Sets the page caption and every group and label text in Hungarian when the page loads.
    ''' VelocityLabel and WVelocityLabel receive identical text.
    ''' </summary>
    Private Sub DisciplineDataPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Caption = "Szakági adatok"

        GroupBox2.Text = "Épület"
        Label1.Text = "Épület típusa:"
        SlabThicknessLabel.Text = "Födém vastagsága:"
        CeilingHeightLabel.Text = "Belmagasság:"
        WaterConsLabel.Text = "Napi vízfogyasztás (l/fő):"

        WaterGroupBox.Text = "Víz"
        WinterLabel.Text = "Külső téli méretezési hőm.:"
        HWLabel.Text = "HMV hőmérséklet:"
        WaterStrangVelocityLabel.Text = "Strang sebesség:"

        HeatingGroupBox.Text = "Fűtés"
        VelocityLabel.Text = "Méretezési sebesség: "
        WVelocityLabel.Text = "Méretezési sebesség: "

        HeatingStrangVelocityLabel.Text = "Strang sebesség:"
        SupplyHeatingTemperatureLabel.Text = "Előremenő víz hőmérséklete: "
        ReturnHeatingTemperatureLabel.Text = "Visszatérő víz hőmérséklete: "
        FixedLabel.Text = "Kötött:"

        FloorHeatingGroupBox.Text = "Padlófűtés"
        SupplyFloorHeatingTemperatureLabel.Text = "Előremenő víz hőmérséklete:"
        ReturnFloorHeatingTemperatureLabel.Text = "Visszatérő víz hőmérséklete:"

        CoolingGroupBox.Text = "Hűtés"
        CoolingForw.Text = "Előremenő víz hőmérséklete:"
        CoolingBack.Text = "Visszatérő víz hőmérséklete:"
        Refrigerant.Text = "Hűtőközeg:"
        ViscosityLabel.Text = "Viszkozitás:"
        DensityLabel.Text = "Sűrűség:"


    End Sub

    ''' <summary>
    ''' Clears every error on the page, not only this box's, then flags text that CheckInteger
    ''' rejects. An empty box passes here and is caught by OnPageNext instead. Setting e.Cancel
    ''' keeps focus in the box until the text changes.
    ''' </summary>
    Private Sub WinterTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WinterTextBox.Validating
        ErrorProvider.Clear()
        If Not WinterTextBox.Text.Equals("") AndAlso Not CheckInteger(WinterTextBox.Text, False) Then
            ' This handler sets the error text itself, while the FormSupport helpers below are
            ' handed the ErrorProvider and the message.
            ErrorProvider.SetError(WinterTextBox, "Az értéknek egész számnak kell lennie")
            e.Cancel = True
        End If
    End Sub

    Private Sub Slab_thicknessTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Slab_thicknessTextBox.Validating
        ErrorProvider.Clear()
        ' An empty slab thickness is allowed; only non-empty text goes to
        ' FormSupport.CheckTextBoxInteger.
        If Not Slab_thicknessTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxInteger(ErrorProvider, Slab_thicknessTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then e.Cancel = True
    End Sub

    Private Sub Ceiling_heightTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Ceiling_heightTextBox.Validating
        ErrorProvider.Clear()
        If Not Ceiling_heightTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxInteger(ErrorProvider, Ceiling_heightTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then e.Cancel = True
    End Sub

    Private Sub VelocityTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles VelocityTextBox.Validating
        ErrorProvider.Clear()
        ' Every CheckTextBoxDouble handler from here on has the same shape: skip empty text,
        ' otherwise cancel the focus change when the check fails.
        If Not VelocityTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, VelocityTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub SupplyHeatingTemperatureTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SupplyHeatingTemperatureTextBox.Validating
        ErrorProvider.Clear()
        ' Temperatures are checked as numbers, not integers, and the getters read them
        ' with ToDouble.
        If Not SupplyHeatingTemperatureTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, SupplyHeatingTemperatureTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub ReturnHeatingTemperatureTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReturnHeatingTemperatureTextBox.Validating
        ErrorProvider.Clear()
        If Not ReturnHeatingTemperatureTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, ReturnHeatingTemperatureTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub SupplyFloorHeatingTemperatureTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SupplyFloorHeatingTemperatureTextBox.Validating
        ErrorProvider.Clear()
        If Not SupplyFloorHeatingTemperatureTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, SupplyFloorHeatingTemperatureTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub ReturnFloorHeatingTemperatureTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReturnFloorHeatingTemperatureTextBox.Validating
        ErrorProvider.Clear()
        If Not ReturnFloorHeatingTemperatureTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, ReturnFloorHeatingTemperatureTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub txtCoolingForw_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCoolingForw.Validating
        ErrorProvider.Clear()
        If Not txtCoolingForw.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, txtCoolingForw, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub txtCoolingBack_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCoolingBack.Validating
        ErrorProvider.Clear()
        If Not txtCoolingBack.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, txtCoolingBack, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub WaterStrangVelocityTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WaterStrangVelocityTextBox.Validating
        ErrorProvider.Clear()
        If Not WaterStrangVelocityTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, WaterStrangVelocityTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub HeatingStrangVelocityTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles HeatingStrangVelocityTextBox.Validating
        ErrorProvider.Clear()
        If Not HeatingStrangVelocityTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, HeatingStrangVelocityTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub WaterConsumptionTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WaterConsumptionTextBox.Validating
        ErrorProvider.Clear()
        ' Unlike the other boxes, this one has no empty-text skip, so an empty water consumption
        ' is also passed to CheckTextBoxInteger, while the getter would turn it into 0.
        If Not FormSupport.CheckTextBoxInteger(ErrorProvider, WaterConsumptionTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Looks up the chosen building type's row by id and copies its watercons field into the water
    ''' consumption box, replacing what the user typed. For example, choosing a type whose row holds
    ''' 150 sets the box to "150".
    ''' </summary>
    Private Sub ComboBox_BuildingType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_BuildingType.SelectedIndexChanged
        Try
            Dim typeTable As Table = DatabaseManager.Instance("buildingtype")
            Dim idIndex As Table.Index
            idIndex = typeTable.GetIndex("id", "id")
            idIndex.SetFilter(GetComboValueInt(ComboBox_BuildingType))

            ' A missing row leaves the box unchanged, and any exception from the lookup is
            ' swallowed, which also leaves it unchanged.
            If idIndex.FilterDataSet.RecordCount > 0 Then
                WaterConsumptionTextBox.Text = CType(idIndex.FilterDataSet.Fields.FieldByNameLang("watercons").Value,
                                                     String)
            End If
        Catch ex As Exception
            'nem kell semmit sem csinálni
        End Try
    End Sub


'hűtőközegek viszkozitása hozzákapcsolása a viscosityTextboxhoz
    Private Sub ComboBox_Refrigerant_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Refrigerant.SelectedIndexChanged
        ' Fills viscosity and density from the chosen fluid's row. Unlike the building type
        ' handler, a missing row or any exception clears both boxes instead of leaving the old
        ' values.
        Try
            Dim fluidTable As Table = DatabaseManager.Instance("fluids")
            Dim idIndex As Table.Index
            idIndex = fluidTable.GetIndex("id", "id")

            ' The integer value from GetComboValueInt is the filter key on the table's id index.
            idIndex.SetFilter(GetComboValueInt(ComboBox_Refrigerant))

            If idIndex.FilterDataSet.RecordCount > 0 Then
                ViscosityTextBox.Text = CType(idIndex.FilterDataSet.Fields.FieldByNameLang("viscosity").Value, String)
                DensityTextBox.Text = CType(idIndex.FilterDataSet.Fields.FieldByNameLang("density").Value, String)
            Else
                ViscosityTextBox.Text = ""
                DensityTextBox.Text = ""
            End If

        Catch ex As Exception
            ViscosityTextBox.Text = ""
            DensityTextBox.Text = ""
        End Try
    End Sub


    Private Sub WVelocityTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WVelocityTextBox.Validating
        ErrorProvider.Clear()
        ' The water design velocity follows the same optional-number rule as the heating design
        ' velocity.
        If Not WVelocityTextBox.Text.Equals("") AndAlso Not FormSupport.CheckTextBoxDouble(ErrorProvider, WVelocityTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then e.Cancel = True
    End Sub

    Private Sub ReturnHeatingTemperatureTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnHeatingTemperatureTextBox.TextChanged

    End Sub

    Private Sub SupplyFloorHeatingTemperatureTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupplyFloorHeatingTemperatureTextBox.TextChanged

    End Sub
End Class
