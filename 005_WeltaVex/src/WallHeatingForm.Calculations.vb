' Splits a wall-heating pipe length into up to three groups of circuits and registers, builds
' extra register controls when needed, and computes heating and cooling power for wet circuits or
' dry fields. Changing the circuit count, pipe distance or register count goes through
' CircCountChanged or LengthCalcs. These write each register's length into a label and a textbox,
' the textbox TextChanged handlers call areacalc, and areacalc re-sums length and area from
' Circuits_Data before calling ValueChanged. The areacalcneed flag holds off recalculation while
' combos and textboxes are being filled. The wetregistertextboxes and wetregisterlabels
' dictionaries are keyed by circuit group 1 to 3, then by register number from 1. Option Compare
' Text makes the string comparisons in this file case-insensitive.
Option Compare Text

Partial Public Class WallHeatingForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Divides the total pipe length among the circuits and sizes each visible group. Group 1 gets
    ''' round(PipeLength / Circuits). Group 2 gets the remainder when there are exactly two
    ''' circuits, and otherwise the same as group 1. Group 3 stands for every circuit from the third
    ''' on and gets (PipeLength - 2c) / (Circuits - 2). For example, PipeLength 250 with 3 circuits
    ''' gives 83, 83 and 84.
    ''' </summary>
    Private Sub CircCountChanged()
        ' Register counts above 3 are capped to this value, so with long circuits a register can
        ' be longer than the 40 limit and show red.
        Dim defaultRegNo As Integer = 3
        ' Turned off so that the SetComboValue calls and text writes below don't start the
        ' register-combo handlers or areacalc halfway through. It is turned back on at the end,
        ' with a single areacalc call.
        areacalcneed = False
        ' The pipe length is worked out again from the area and the spacing on every call. Any
        ' length the user typed into registers earlier is therefore overwritten.
        oldpipelength = Objects.FloorHeating.CalculatePipeLength(area / 1000000, PipeDistance)
        PipeLength = oldpipelength
        If Circuits > 0 Then
            GroupBox_Circ1.Visible = True
            ' The old register values are cleared before LengthCalcs fills them again, so a group
            ' that now needs fewer registers shows no stale entries.
            For Each i As Integer In wetregistertextboxes(1).Keys
                wetregisterlabels(1).Item(i).Text = ""
                wetregistertextboxes(1).Item(i).Visible = False
            Next
            ' Math.Round uses banker's rounding here, so 62.5 becomes 62.
            Dim c As Double = Math.Round(PipeLength / Circuits)
            ' One register is used per started 40 length units. For example, 125 / 40 = 3.125
            ' rounds up to 4, which the cap then reduces to 3.
            Dim reg_count As Integer = Math.Ceiling(c / 40)
            If reg_count > 3 Then
                reg_count = defaultRegNo
            End If
            ' Setting the combo fires its SelectedIndexChanged event, but that handler does
            ' nothing while areacalcneed is False.
            FormSupport.SetComboValue(ComboBox_Register, reg_count)
            LengthCalcs(c, reg_count, 1)
            ' With more than two circuits, c is left unchanged here, so group 2 has the same
            ' length and register count as group 1.
            If Circuits > 1 Then
                If Circuits = 2 Then
                    ' With exactly two circuits, the second one takes whatever group 1's rounding
                    ' left over. For example, 251 splits into 126 and 125, so nothing is lost.
                    c = PipeLength - c
                    reg_count = Math.Ceiling(c / 40)
                    If reg_count > 3 Then
                        reg_count = defaultRegNo
                    End If
                End If
                GroupBox_Circ2.Visible = True
                For Each i As Integer In wetregistertextboxes(2).Keys
                    wetregisterlabels(2).Item(i).Text = ""
                    wetregistertextboxes(2).Item(i).Visible = False
                Next
                FormSupport.SetComboValue(ComboBox_Register2, reg_count)
                LengthCalcs(c, reg_count, 2)
            End If
            ' Group 3 stands for all the remaining circuits, and its caption changes when it
            ' covers more than one.
            If Circuits > 2 Then
                If Circuits > 3 Then
                    GroupBox_Circ3.Text = "3...n kör"
                Else
                    GroupBox_Circ3.Text = "3. kör"
                End If
                ' At this point c holds the group 1 length, which group 2 shares when there are
                ' three or more circuits, so both are taken off before the rest is shared out.
                c = PipeLength - c - c

                ' The remainder is the length per circuit for each circuit from the third on, not
                ' the total for the group.
                c /= Circuits - 2
                reg_count = Math.Ceiling(c / 40)
                If reg_count > 3 Then
                    reg_count = defaultRegNo
                End If
                GroupBox_Circ3.Visible = True
                For Each i As Integer In wetregistertextboxes(3).Keys
                    wetregisterlabels(3).Item(i).Text = ""
                    wetregistertextboxes(3).Item(i).Visible = False
                Next
                FormSupport.SetComboValue(ComboBox_Register3, reg_count)
                LengthCalcs(c, reg_count, 3)
            End If
        End If
        ' The flag is restored before areacalc, because areacalc returns without doing anything
        ' while the flag is False.
        areacalcneed = True
        areacalc()
    End Sub

    ''' <summary>
    ''' Shows reg_count registers for one circuit group, creating labels and textboxes when the
    ''' group has too few. It then splits circ_length evenly, and the last register takes the
    ''' rounding remainder. The call leaves the length text in both the label and the textbox, and
    ''' the textbox's TextChanged handler then runs areacalc.
    ''' </summary>
    Private Sub LengthCalcs(ByVal circ_length As Double, ByVal reg_count As Integer, Optional ByVal whichcircle As Integer = 1)
        'dynamic controls creation
        If reg_count > maxregcount Then maxregcount = reg_count

        ' A count of zero or less leaves the group's controls as they are, but maxregcount has
        ' already been updated above.
        If reg_count < 1 Then Exit Sub

        ' Every existing register in the group is hidden first, and only the first reg_count are
        ' shown again below.
        For Each i As Integer In wetregistertextboxes(whichcircle).Keys
            wetregistertextboxes(whichcircle).Item(i).Visible = False
            wetregisterlabels(whichcircle).Item(i).Text = ""
        Next

        ' The group has fewer registers than needed. The form is made taller, and the missing
        ' controls are created to continue the same three-column grid.
        If wetregistertextboxes(whichcircle).Count < reg_count Then

            'form size
            Dim distance As Integer = wetregistertextboxes(whichcircle).Item(1).Location.Y - wetregisterlabels(whichcircle).Item(1).Location.Y
            ' formlevel is the number of rows of three registers needed by the largest count seen
            ' so far: maxregcount 4 to 6 gives 2 rows, and 7 to 9 gives 3. Each extra row moves
            ' the lower controls down by 3 times distance, where distance is the vertical gap
            ' between the first label and its textbox.
            If formlevel < ((maxregcount - 1) \ 3) + 1 Then
                formlevel = ((maxregcount - 1) \ 3) + 1
                For i As Integer = 1 To 3
                    wetgroupboxes(i).Size = New Size(wetgroupboxes(i).Size.Width, 114 + 3 * distance * (formlevel - 1))
                    GroupBox4.Size = New Size(GroupBox4.Size.Width, 172 + 3 * distance * (formlevel - 1))
                    GroupBox1.Location = New Point(GroupBox1.Location.X, 250 + 3 * distance * (formlevel - 1))
                    GroupBox2.Location = New Point(GroupBox2.Location.X, 250 + 3 * distance * (formlevel - 1))
                    btnCancel.Location = New Point(btnCancel.Location.X, 590 + 3 * distance * (formlevel - 1))
                    btnFinish.Location = New Point(btnFinish.Location.X, 590 + 3 * distance * (formlevel - 1))
                Next
            End If

            'register
            Dim xdistance As Integer = wetregistertextboxes(whichcircle).Item(2).Location.X - wetregistertextboxes(whichcircle).Item(1).Location.X
            ' The vertical start always comes from circuit 1's first label, so all groups share
            ' the same row positions.
            Dim startY As Integer = wetregisterlabels(1).Item(1).Location.Y
            While wetregistertextboxes(whichcircle).Count < reg_count
                Dim l As New Label
                With l
                    .AutoSize = True
                    ' The label sits 2 pixels to the right of its textbox (91 against 89) in the
                    ' same column.
                    .Location = New Point(91 + xdistance * (wetregistertextboxes(whichcircle).Count Mod 3), startY + 10 * (wetregistertextboxes(whichcircle).Count \ 3) + (wetregistertextboxes(whichcircle).Count \ 3) * 2 * distance)
                    .Name = "Label_PD" & whichcircle.ToString & (wetregistertextboxes(whichcircle).Count + 1).ToString
                    .Text = ""
                End With
                AddHandler l.TextChanged, AddressOf HandleDynamicWetregisterLabelTextchanged
                wetgroupboxes(whichcircle).Controls.Add(l)
                ' The key is Count + 1, so the keys stay 1-based and in sequence, which the loop
                ' further down that uses Item(i) depends on.
                wetregisterlabels(whichcircle).Add(wetregisterlabels(whichcircle).Count + 1, l)
                Dim t As New TextBox
                With t
                    ' Count is read before the textbox is added, so the textbox uses the same
                    ' column and row as the label just created.
                    .Location = New Point(89 + xdistance * (wetregistertextboxes(whichcircle).Count Mod 3), startY + 10 * (wetregistertextboxes(whichcircle).Count \ 3) + (((wetregistertextboxes(whichcircle).Count \ 3) * 2) + 1) * distance)
                    .Margin = New Padding(3, 2, 3, 2)
                    .Name = "TextBox_PD" & whichcircle.ToString & (wetregistertextboxes(whichcircle).Count + 1).ToString
                    .Size = New Size(47, 22)
                End With
                ' Dynamic textboxes use the same handlers as the designer ones. This Validating
                ' handler takes EventArgs, so it never cancels.
                AddHandler t.Validating, AddressOf HandleDynamicWetregisterTextboxValidating
                AddHandler t.TextChanged, AddressOf HandleDynamicWetregisterTextboxTextchanged
                wetgroupboxes(whichcircle).Controls.Add(t)
                ' The textbox is added last, so the While condition counts whole label and textbox
                ' pairs.
                wetregistertextboxes(whichcircle).Add(wetregistertextboxes(whichcircle).Count + 1, t)
            End While
        End If

        'register length
        Dim regt As New Dictionary(Of Integer, TextBox)
        ' regt and regl refer to the group's own dictionaries, so the writes below change the
        ' controls on the form directly.
        regt = wetregistertextboxes(whichcircle)
        Dim regl As New Dictionary(Of Integer, Label)
        regl = wetregisterlabels(whichcircle)
        ' Every register except the last gets the rounded even share. For example, 125 over 3
        ' registers gives 42 each.
        Dim HossztUgyis As Integer = Math.Round(Math.Round(circ_length / reg_count))
        For i As Integer = 1 To reg_count
            Dim reghossz As Integer = HossztUgyis
            ' The last register takes what is left, so the parts add up to the rounded circuit
            ' length: 125 - 2*42 = 41.
            If i = reg_count Then
                reghossz = Math.Round(Math.Round(circ_length - (reg_count - 1) * HossztUgyis))
            End If
            ' The label and the textbox both receive the value. Their TextChanged handlers colour
            ' any value above 40 red, and the textbox handler also starts areacalc.
            regl.Item(i).Text = reghossz.ToString
            regt.Item(i).Visible = True
            regt.Item(i).Text = reghossz.ToString
        Next
    End Sub

    ''' <summary>
    ''' Works out the total heating and cooling power, the power per area and the average
    ''' temperatures, and saves a share of each power on every field. Each pass is inside its own
    ''' Try. Any failure, a disabled function, or a result of zero or NaN goes to the Catch through
    ''' a thrown exception, and the Catch clears that pass's output textboxes.
    ''' </summary>
    Private Sub ValueChanged()

        '"Az installálandó hőteljesítmény kiszámítása die..."
        Label_temp.Text = ""
        Label_temp2.Text = ""

        ' Passed as the first argument for dry fields. Wet circuits pass their own PipeDist in
        ' that position, and the same factor of 75 scales the dry field's PipeLength.
        Dim Kat_Burkolat As Integer = 75

        'fűtés
        Dim roomtemp_back As Double = 0.0
        Dim airslicetemp_back As Double = 0.0
        Dim asphalttemp_back As Double = 0.0
        Try
            ' The Throw in the Else branch is what clears the heating outputs when heating is
            ' switched off.
            If Function_Heating Then
                Dim s As Double = FormSupport.ToDouble(TextBox_Heating_Supply.Text)
                Dim r As Double = FormSupport.ToDouble(TextBox_Heating_Return.Text)
                Dim q_fűt As Double = 0.0
                ' WetDry = 1 is the dry branch, which calculates each DryField by itself. The Else
                ' branch is the wet system, which calculates per circuit.
                If WetDry = 1 Then
                    Dim goal_hp_db As Double = 0.0
                    For Each field As DryField In m_wallheatingfields
                        Dim hp As Double
                        ' The third argument is 1 for ceiling fields and 0 for other dry fields.
                        ' The second argument is 0 throughout the heating pass and 1 in the
                        ' cooling pass.
                        If TypeOf field Is DryCeilingField Then
                            hp = Objects.FloorHeating.CalculateHeatingPower_Wall(Kat_Burkolat, 0, 1, field.PipeLength * 75 / 1000000, ThermalFactor, Thickness, HeatingSupplyTemp, HeatingReturnTemp, roomtemp, roomtemp_back, airslicetemp_back, asphalttemp_back)
                        Else
                            hp = Objects.FloorHeating.CalculateHeatingPower_Wall(Kat_Burkolat, 0, 0, field.PipeLength * 75 / 1000000, ThermalFactor, Thickness, HeatingSupplyTemp, HeatingReturnTemp, roomtemp, roomtemp_back, airslicetemp_back, asphalttemp_back)
                        End If
                        ' Every dry field stores its own power, and the total is the sum of all of
                        ' them.
                        field.SetValue("HeatingPower", hp)
                        q_fűt += hp
                    Next
                Else 'wet
                    Dim circ_db As Integer = 0
                    ' Each circuit's area is the sum of its register lengths times PipeDist times
                    ' 1000, divided by 1,000,000. For example, registers 42, 42 and 41 with
                    ' PipeDist 0.2 give 25000, then 0.025.
                    For Each c As Circuit In Circuits_Data
                        Dim l As Double = 0.0
                        For Each i As Integer In c.PipeLength
                            l += i * c.PipeDist * 1000
                        Next
                        Dim QFűt As Double = Objects.FloorHeating.CalculateHeatingPower_Wall(c.PipeDist, 0, Type, l / 1000000, ThermalFactor, Thickness, HeatingSupplyTemp, HeatingReturnTemp, roomtemp, roomtemp_back, airslicetemp_back, asphalttemp_back)
                        q_fűt += QFűt
                        ' Heating results go into slots 0 to 2. A fourth or later circuit
                        ' overwrites slot 2, so that slot ends up holding the last circuit's
                        ' value.
                        If circ_db > 2 Then
                            circ_db = 2
                        End If
                        powercalcs_of_wetcircles(circ_db) = QFűt
                        circ_db += 1
                    Next
                    For Each t As WetField In m_wallheatingfields
                        ' The wet total is shared among the fields by the value each field's
                        ' default indexer returns for the active AutoCAD document, divided by
                        ' area.
                        t.SetValue("HeatingPower", q_fűt * t(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) / area)
                    Next
                End If
                ' A total of zero or NaN counts as no result and clears the outputs through the
                ' Catch, the same way an exception does.
                If q_fűt <> 0 AndAlso Not Double.IsNaN(q_fűt) Then
                    HeatingPower = q_fűt
                    HeatingPowerPArea = q_fűt / (Calculating_Area / 1000000)
                    ' Calculating_Area / 1,000,000 uses the same scaling as areacalc. For example,
                    ' a flux of 89.2 gives (10)^(10/11), about 8.11, above roomtemp.
                    AVTemp_Heating = Math.Pow(q_fűt / (Calculating_Area / 1000000) / 8.92, 10 / 11) + roomtemp
                Else
                    ' The exception is only a jump to the Catch, which blanks the heating outputs.
                    Throw New Exception
                End If
            Else
                Throw New Exception
            End If
        Catch ex As Exception
            TextBox_HeatingPower.Text = ""
            TextBox_HeatingPowerPArea.Text = ""
            TextBox_AVTemp_Heating.Text = ""
        End Try
        'hűtés

        roomtemp_back = 0.0
        airslicetemp_back = 0.0
        asphalttemp_back = 0.0

        Try
            ' The cooling pass follows the heating pass step for step, with 1 as the second
            ' argument and the cooling temperatures and room temperature.
            If Function_Cooling Then
                Dim q_hűt As Double = 0
                If WetDry = 1 Then
                    Dim goal_hp_db As Double = 0.0
                    For Each field As DryField In m_wallheatingfields
                        Dim hp As Double
                        If TypeOf field Is DryCeilingField Then
                            hp = Objects.FloorHeating.CalculateHeatingPower_Wall(Kat_Burkolat, 1, 1, field.PipeLength * 75 / 1000000, ThermalFactor, Thickness, CoolingSupplyTemp, CoolingReturnTemp, roomtemp_cooling, roomtemp_back, airslicetemp_back, asphalttemp_back)
                        Else
                            hp = Objects.FloorHeating.CalculateHeatingPower_Wall(Kat_Burkolat, 1, 0, field.PipeLength * 75 / 1000000, ThermalFactor, Thickness, CoolingSupplyTemp, CoolingReturnTemp, roomtemp_cooling, roomtemp_back, airslicetemp_back, asphalttemp_back)
                        End If
                        field.SetValue("CoolingPower", hp)
                        q_hűt += hp
                    Next
                Else 'wet
                    ' Cooling results go into slots 3 to 5, after the heating ones. A fourth or
                    ' later circuit overwrites slot 5.
                    Dim circ_db As Integer = 3
                    For Each c As Circuit In Circuits_Data
                        Dim l As Double = 0
                        For Each i As Integer In c.PipeLength
                            l += i * c.PipeDist * 1000
                        Next
                        Dim QHűt As Double = Objects.FloorHeating.CalculateHeatingPower_Wall(c.PipeDist, 1, Type, l / 1000000, ThermalFactor, Thickness, CoolingSupplyTemp, CoolingReturnTemp, roomtemp_cooling, roomtemp_back, airslicetemp_back, asphalttemp_back)
                        q_hűt += QHűt
                        If circ_db > 5 Then
                            circ_db = 5
                        End If
                        powercalcs_of_wetcircles(circ_db) = QHűt
                        circ_db += 1
                    Next
                    ' The cooling total is shared among the fields by the same ratio the heating
                    ' pass uses.
                    For Each t As WetField In m_wallheatingfields
                        t.SetValue("CoolingPower", q_hűt * t(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) / area)
                    Next
                End If
                If q_hűt <> 0 AndAlso Not Double.IsNaN(q_hűt) Then
                    CoolingPower = q_hűt
                    CoolingPowerPArea = q_hűt / (Calculating_Area / 1000000)
                    ' The average cooling temperature is the mean of supply and return plus the
                    ' flux times (airslicetemp_back - 0.0833...). airslicetemp_back is whatever
                    ' value it holds after the loop.
                    AVTemp_Cooling = (CoolingSupplyTemp + CoolingReturnTemp) / 2 + (q_hűt / (Calculating_Area / 1000000)) * (airslicetemp_back - 0.083333333333)
                Else
                    Throw New Exception
                End If
            Else
                Throw New Exception
            End If
        Catch ex As Exception
            TextBox_CoolingPower.Text = ""
            TextBox_CoolingPowerPArea.Text = ""
            TextBox_AVTemp_Cooling.Text = ""
        End Try

    End Sub

#Region "Savings"

    ''' <summary>
    ''' Checks the inputs only when the dialog closes with OK. The checks run in order and stop at
    ''' the first failure: the failure sets an error, moves focus to the control and cancels the
    ''' close. The m_Save values are written only when every check passes.
    ''' </summary>
    Private Sub WallHeatingForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with Cancel skips all the checks and leaves the saved values unchanged.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ErrorProvider.Clear()
            ' Heating requires supply to be at or above return, and an equal value passes.
            If HeatingSupplyTemp < HeatingReturnTemp Then
                ErrorProvider.SetError(TextBox_Heating_Return, "A visszatérő hőmérsékletnek alacsonyabbnak kell lenni mint az előremenőnek!")
                TextBox_Heating_Return.Select()
                e.Cancel = True
            ElseIf CoolingSupplyTemp > CoolingReturnTemp Then
                ErrorProvider.SetError(TextBox_Cooling_Return, "A visszatérő hőmérsékletnek alacsonyabbnak kell lenni mint az előremenőnek!")
                TextBox_Cooling_Return.Select()
                e.Cancel = True
            ElseIf CheckBox_Heating.Checked = False AndAlso CheckBox_Cooling.Checked = False Then
                ErrorProvider.SetError(CheckBox_Heating, "Válasszon legalább egy funkciót!")
                CheckBox_Heating.Select()
                e.Cancel = True
            ElseIf WetDry = 0 AndAlso Circuits < 1 Then
                ErrorProvider.SetError(TextBox_Circ, "Adja meg a körök számát!")
                TextBox_Circ.Select()
                e.Cancel = True
            End If

            ' The current values are copied only once no check has cancelled the close.
            If Not e.Cancel Then
                m_SaveHeatingSupplyTemp = HeatingSupplyTemp
                m_SaveHeatingReturnTemp = HeatingReturnTemp
                m_SaveCoolingSupplyTemp = CoolingSupplyTemp
                m_SaveCoolingReturnTemp = CoolingReturnTemp
                m_SaveThickness = Thickness
                m_SaveFamily = Family
                m_SaveFunction_Heating = Function_Heating
                m_SaveFunction_Cooling = Function_Cooling
                m_SaveDiameter = Diameter
                m_SaveCladding = Cladding
                m_SaveThermalFactor = ThermalFactor
                m_SavePipeDistance = PipeDistance
                m_SaveFontSize = FontSize
                m_SaveHatching = Hatching
            End If
        End If
    End Sub

#End Region

#Region "User Interface"

    Private Sub ComboBox_Cladding_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Cladding.SelectedIndexChanged
        ' Picking a cladding material fills in its thermal conductivity, rounded to 5 decimals,
        ' and the user can still change it by hand.
        TextBox_Lambda.Text = Math.Round(GetWallMaterialValue, 5)
    End Sub

    Private Sub TextBox_Lambda_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_Lambda.Validating
        ErrorProvider.Clear()
        ' A failed check cancels, so focus stays on the lambda textbox until its value is valid.
        If FormSupport.CheckTextBoxDouble(ErrorProvider, TextBox_Lambda, "", False, 0, "Az értéknek pozitív számnak vagy nullának kell lennie") = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TextBox_FontSize_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_FontSize.Validating
        ErrorProvider.Clear()
        ' The check's result is ignored, so an invalid font size shows an error but focus can
        ' still leave.
        FormSupport.CheckTextBoxInteger(ErrorProvider, TextBox_FontSize, "Az értéknek pozitív egész számnak kell lennie", True)
    End Sub

    Private Sub TextBox_Thickness_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_Thickness.Validating
    End Sub

#Region "hőfejlesztő field"

#Region "wetbox"

#Region "count changed"

    ''' <summary>
    ''' All three groups are hidden first. CircCountChanged shows the ones needed, and the empty
    ''' Catch swallows any exception so the form stays usable, with the groups left hidden.
    ''' </summary>
    Private Sub TextBox_Circ_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Circ.TextChanged
        Try
            Label_PipeLength.Text = "Csőhossz:"
            GroupBox_Circ1.Visible = False
            GroupBox_Circ2.Visible = False
            GroupBox_Circ3.Visible = False
            CircCountChanged()
        Catch
        End Try
    End Sub

    Private Sub TextBox_Circ_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_Circ.Validating
        ErrorProvider.Clear()
        FormSupport.CheckTextBoxInteger(ErrorProvider, TextBox_Circ, "Az értéknek pozitív egész számnak kell lennie", True)
    End Sub

#End Region

#Region "register length"

    Private Sub Label_PD1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD1.TextChanged
        Label_TextChanged(Label_PD1, 40)
    End Sub

    Private Sub Label_PD2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD2.TextChanged
        Label_TextChanged(Label_PD2, 40)
    End Sub

    Private Sub Label_PD3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD3.TextChanged
        Label_TextChanged(Label_PD3, 40)
    End Sub

    Private Sub Label_PD12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD12.TextChanged
        Label_TextChanged(Label_PD12, 40)
    End Sub

    Private Sub Label_PD22_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD22.TextChanged
        Label_TextChanged(Label_PD22, 40)
    End Sub

    Private Sub Label_PD32_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD32.TextChanged
        Label_TextChanged(Label_PD32, 40)
    End Sub

    Private Sub Label_PD13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD13.TextChanged
        Label_TextChanged(Label_PD13, 40)
    End Sub

    Private Sub Label_PD23_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD23.TextChanged
        Label_TextChanged(Label_PD23, 40)
    End Sub

    Private Sub Label_PD33_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_PD33.TextChanged
        Label_TextChanged(Label_PD33, 40)
    End Sub

    ''' <summary>
    ''' Labels created in LengthCalcs are given this handler, so they follow the same above-40
    ''' colouring as the designer labels.
    ''' </summary>
    Private Sub HandleDynamicWetregisterLabelTextchanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Label_TextChanged(DirectCast(sender, Label), 40)
    End Sub

    ''' <summary>
    ''' A rounded value above border turns the label red. Empty or non-numeric text leaves it black.
    ''' Because Math.Round uses banker's rounding, 40.5 becomes 40 and stays black, while 41 turns
    ''' red.
    ''' </summary>
    Private Sub Label_TextChanged(ByVal label As Label, ByVal border As Integer)
        Try
            If label.Text <> "" AndAlso CInt(Math.Round(FormSupport.ToDouble(label.Text))) > border Then
                label.ForeColor = Color.Red
            Else
                label.ForeColor = Color.Black
            End If
        Catch ex As Exception
            label.ForeColor = Color.Black
        End Try
    End Sub

    ''' <summary>
    ''' For the wet system only, the first pipe-distance choice is copied into all three group
    ''' combos and the layout is rebuilt. Whatever the combo handlers do during this is then
    ''' replaced by CircCountChanged.
    ''' </summary>
    Private Sub ComboBox_PD0_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_PD0.SelectedIndexChanged
        If WetDry = 0 Then
            FormSupport.SetComboValue(ComboBox_PipeDist, PipeDistance)
            FormSupport.SetComboValue(ComboBox_PipeDist2, PipeDistance)
            FormSupport.SetComboValue(ComboBox_PipeDist3, PipeDistance)

            GroupBox_Circ1.Visible = False
            GroupBox_Circ2.Visible = False
            GroupBox_Circ3.Visible = False

            CircCountChanged()
        End If
    End Sub

#End Region

#End Region

#Region "textbox"

    Private Sub TextBox_PD1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD1.TextChanged
        Textbox_TextChanged(TextBox_PD1, 40)
    End Sub

    Private Sub TextBox_PD2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD2.TextChanged
        Textbox_TextChanged(TextBox_PD2, 40)
    End Sub

    Private Sub TextBox_PD3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD3.TextChanged
        Textbox_TextChanged(TextBox_PD3, 40)
    End Sub

    Private Sub TextBox_PD12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD12.TextChanged
        Textbox_TextChanged(TextBox_PD12, 40)
    End Sub

    Private Sub TextBox_PD22_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD22.TextChanged
        Textbox_TextChanged(TextBox_PD22, 40)
    End Sub

    Private Sub TextBox_PD32_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD32.TextChanged
        Textbox_TextChanged(TextBox_PD32, 40)
    End Sub

    Private Sub TextBox_PD13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD13.TextChanged
        Textbox_TextChanged(TextBox_PD13, 40)
    End Sub

    Private Sub TextBox_PD23_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD23.TextChanged
        Textbox_TextChanged(TextBox_PD23, 40)
    End Sub

    Private Sub TextBox_PD33_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PD33.TextChanged
        Textbox_TextChanged(TextBox_PD33, 40)
    End Sub

    ''' <summary>
    ''' Textboxes created in LengthCalcs are given this handler, so a typed or calculated value also
    ''' starts areacalc.
    ''' </summary>
    Private Sub HandleDynamicWetregisterTextboxTextchanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Textbox_TextChanged(DirectCast(sender, TextBox), 40)
    End Sub

    ''' <summary>
    ''' Colours the value the same way Label_TextChanged does, then recalculates. Every register
    ''' write in LengthCalcs therefore calls areacalc once, which does nothing while areacalcneed is
    ''' False.
    ''' </summary>
    Private Sub Textbox_TextChanged(ByVal textbox As TextBox, ByVal border As Integer)
        Try
            If textbox.Text <> "" AndAlso CInt(Math.Round(FormSupport.ToDouble(textbox.Text))) > border Then
                textbox.ForeColor = Color.Red
            Else
                textbox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            textbox.ForeColor = Color.Black
        End Try
        areacalc()
    End Sub

    ''' <summary>
    ''' Adds up the total pipe length and the area from every register of every circuit in
    ''' Circuits_Data, then recalculates the power when hpvaluecalcneed allows it. If an exception
    ''' occurs part way, the Catch keeps the partial sums. For example, registers 42, 42 and 41 with
    ''' PipeDist 0.2 give PipeLength 125 and Calculating_Area 25000.
    ''' </summary>
    Private Sub areacalc()
        If areacalcneed Then
            Try
                ' Both totals are reset before summing, so each call rebuilds them from the start
                ' and never adds to the last result.
                PipeLength = 0
                Calculating_Area = 0
                For Each c As Circuit In Circuits_Data
                    For Each s As Integer In c.PipeLength
                        PipeLength += s
                        Calculating_Area += s * c.PipeDist * 1000
                    Next
                Next
            Catch
            End Try
            ' ValueChanged runs after the sums, so it always sees the current Calculating_Area.
            If hpvaluecalcneed Then ValueChanged()
        End If
    End Sub

    Private Sub TextBox_PD1_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD1.Validating
        Textbox_Validating(TextBox_PD1)
    End Sub

    Private Sub TextBox_PD2_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD2.Validating
        Textbox_Validating(TextBox_PD2)
    End Sub

    Private Sub TextBox_PD3_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD3.Validating
        Textbox_Validating(TextBox_PD3)
    End Sub

    Private Sub TextBox_PD12_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD12.Validating
        Textbox_Validating(TextBox_PD12)
    End Sub

    Private Sub TextBox_PD22_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD22.Validating
        Textbox_Validating(TextBox_PD22)
    End Sub

    Private Sub TextBox_PD32_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD32.Validating
        Textbox_Validating(TextBox_PD32)
    End Sub

    Private Sub TextBox_PD13_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD13.Validating
        Textbox_Validating(TextBox_PD13)
    End Sub

    Private Sub TextBox_PD23_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD23.Validating
        Textbox_Validating(TextBox_PD23)
    End Sub

    Private Sub TextBox_PD33_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PD33.Validating
        Textbox_Validating(TextBox_PD33)
    End Sub

    Private Sub HandleDynamicWetregisterTextboxValidating(ByVal sender As Object, ByVal e As System.EventArgs)
        Textbox_Validating(DirectCast(sender, TextBox))
    End Sub

    ''' <summary>
    ''' ErrorProvider.Clear removes the errors on every control, not only this one. The result of
    ''' the check is ignored, so focus is never held here.
    ''' </summary>
    Private Sub Textbox_Validating(ByVal textbox As TextBox)
        ErrorProvider.Clear()
        FormSupport.CheckTextBoxInteger(ErrorProvider, textbox, "Az értéknek pozitív egész számnak kell lennie", True)
    End Sub

    ''' <summary>
    ''' Changing the register count or pipe distance of group 1 or group 2 recalculates that group
    ''' alone. It uses an even per-circuit length from area / Circuits, which is not the total-based
    ''' split CircCountChanged uses. The guard stops these handlers while CircCountChanged is
    ''' setting the combos.
    ''' </summary>
    Private Sub ComboBox_Register_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Register.SelectedIndexChanged
        If areacalcneed = True Then
            ' Group 1 uses its own pipe-distance combo here, while CircCountChanged uses
            ' PipeDistance.
            Dim a As Double = Objects.FloorHeating.CalculatePipeLength(area / Circuits / 1000000, FormSupport.GetComboValue(ComboBox_PipeDist))
            LengthCalcs(a, FormSupport.GetComboValue(ComboBox_Register))
            areacalc()
        End If
    End Sub

    Private Sub ComboBox_PipeDist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_PipeDist.SelectedIndexChanged
        If areacalcneed = True Then
            Dim a As Double = Objects.FloorHeating.CalculatePipeLength(area / Circuits / 1000000, FormSupport.GetComboValue(ComboBox_PipeDist))
            LengthCalcs(a, FormSupport.GetComboValue(ComboBox_Register))
            areacalc()
        End If
    End Sub

    ''' <summary>
    ''' The same recalculation for group 2, which passes whichcircle 2 so that only that group's
    ''' registers are rewritten.
    ''' </summary>
    Private Sub ComboBox_Register2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Register2.SelectedIndexChanged
        If areacalcneed = True Then
            Dim a As Double = Objects.FloorHeating.CalculatePipeLength(area / Circuits / 1000000, FormSupport.GetComboValue(ComboBox_PipeDist2))
            LengthCalcs(a, FormSupport.GetComboValue(ComboBox_Register2), 2)
            areacalc()
        End If
    End Sub

    Private Sub ComboBox_PipeDist2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_PipeDist2.SelectedIndexChanged
        If areacalcneed = True Then
            Dim a As Double = Objects.FloorHeating.CalculatePipeLength(area / Circuits / 1000000, FormSupport.GetComboValue(ComboBox_PipeDist2))
            LengthCalcs(a, FormSupport.GetComboValue(ComboBox_Register2), 2)
            areacalc()
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
