' Builds and fills the surface heating and cooling dialog from one or more selected drawing
' fields. Each field must be the same wet or dry, wall or ceiling kind as the first one accepted,
' and must be large enough. The first accepted field triggers one-time setup of the combo boxes
' and lookup dictionaries. Every call then rebuilds the room list, sums area or pipe length, and
' starts the wet circuit or dry register recalculation. The double-valued properties read the
' form's text boxes, return 0 when the text cannot be converted, and write values back rounded.
Option Compare Text

Imports WeltaVex.Objects
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Imports WeltaVex.ProjectMan

Partial Public Class WallHeatingForm
    Inherits System.Windows.Forms.Form

    Public Property HeatingPower() As Double
        Get
            Try
                ' Any exception from the conversion, such as empty or non-numeric text, makes the
                ' getter return 0 rather than propagate.
                Return ToDouble(TextBox_HeatingPower.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Try
                ' Rounds to two decimals before display, e.g. 1234.5678 shows as 1234.57; ToString
                ' uses the current culture's decimal separator.
                TextBox_HeatingPower.Text = Math.Round(value, 2).ToString
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property HeatingPowerPArea() As Double
        Get
            Try
                Return ToDouble(TextBox_HeatingPowerPArea.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Try
                TextBox_HeatingPowerPArea.Text = Math.Round(value, 2).ToString
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property CoolingPower() As Double
        Get
            Try
                Return ToDouble(TextBox_CoolingPower.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Try
                TextBox_CoolingPower.Text = Math.Round(value, 2).ToString
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property CoolingPowerPArea() As Double
        Get
            Try
                Return ToDouble(TextBox_CoolingPowerPArea.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Try
                TextBox_CoolingPowerPArea.Text = Math.Round(value, 2).ToString
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property AVTemp_Heating() As Double
        Get
            Try
                ' Average surface temperatures are shown with one decimal, unlike the power
                ' fields, which use two.
                Return ToDouble(TextBox_AVTemp_Heating.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Try
                ' 21.46 is displayed as 21.5.
                TextBox_AVTemp_Heating.Text = Math.Round(value, 1).ToString
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property AVTemp_Cooling() As Double
        Get
            Try
                Return ToDouble(TextBox_AVTemp_Cooling.Text)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Try
                TextBox_AVTemp_Cooling.Text = Math.Round(value, 1).ToString
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property DryNumber() As String
        Get
            Return TextBox_DryNumber.Text
        End Get
        Set(ByVal value As String)
            TextBox_DryNumber.Text = value
        End Set
    End Property

    Public Property NeedLabel() As Boolean
        Get
            Return CheckBox_NeedLabel.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBox_NeedLabel.Checked = value
        End Set
    End Property

    Private Sub WallHeatingForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only captions are set here; no data is loaded, so the Init overloads do the population
        ' work.
        Me.Text = "Felület hűtés/fűtés elem létrehozása"

        Label_Selected.Text = "Kiválasztva: "
        Button_Add.Text = "Hozzáadás"

        Label_Circ.Text = "Körök:"
        Label_PD0.Text = "Csőosztás:"
        GroupBox_Circ1.Text = "1. kör"
        GroupBox_Circ2.Text = "2. kör"
        Label_PL.Text = "Csőhossz:"
        Label_PL2.Text = "Csőhossz:"
        Label_PL3.Text = "Csőhossz:"
        Label_PipeDist.Text = "Csőosztás:"
        Label_PipeDist2.Text = "Csőosztás:"
        Label_PipeDist3.Text = "Csőosztás:"

        Label_Register.Text = "Regiszterek:"
        Label_Register2.Text = "Regiszterek:"
        Label_Register3.Text = "Regiszterek:"

        Label_Thickness.Text = "Vastagság"
        Label_Family.Text = "Család:"
        Label_Function.Text = "Funkció:"
        Label_Diameter.Text = "Csatlakozó cső átmérője:"
        Label_Cladding.Text = "Burkolat típusa:"
        Label_Lambda.Text = "Hővezetési tényező:"
        Label_Supply.Text = "Előremenő víz hőmérséklete:"
        Label_Return.Text = "Visszatérő víz hőmérséklete:"

        Label_Heating1.Text = "Fűtés:"
        Label_Heating2.Text = "Fűtés:"
        Label_Cooling1.Text = "Hűtés:"
        Label_Cooling2.Text = "Hűtés:"

        Label_RoomHeating.Text = "Hőszükséglet:"
        Label_HeatLoad.Text = "Hőterhelés:"
        Label_HeatingPower.Text = "Fűtési teljesítmény:"
        Label_HeatingPowerPerArea.Text = "Fűtési teljesítmény/terület:"
        Label_CoolingPower.Text = "Hűtési teljesítmény:"
        Label_CoolingPowerPerArea.Text = "Hűtési teljesítmény / terület:"

        Label_AverageTemp.Text = "Átlagos felületi hőmérséklet:"
        Label_AverageTempCooling.Text = "Hűtés:"
        Label_AverageTempHeating.Text = "Fűtés:"

        btnFinish.Text = "Befejez"
        btnCancel.Text = "Mégse"
        Label_FontSize.Text = "Betű mérete:"
        CheckBox_Heating.Text = "Fűtés"
        CheckBox_Cooling.Text = "Hűtés"
        CheckBox_Hatching.Text = "Sraffozás"
        CheckBox_NeedLabel.Text = "Címkézés?"
    End Sub

    Private Sub InitRooms()
        ' Rebuilt from scratch on every Init call, so it always reflects the full current
        ' selection.
        roomlist.Clear()
        For Each whf As DryWetField In m_wallheatingfields
            ' The cache is opened and closed around each single lookup; the Finally block closes
            ' it even when Retrieve throws.
            WrapperCache.Instance.StartCache(DrawingManager.Instance.Document)
            Try
                Dim wrap As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, whf.Room, False)
                ' Wrappers that are not rooms are ignored, so a field without a resolvable room
                ' adds nothing to roomlist.
                If TypeOf wrap Is Room Then
                    Dim foundroom As Room = CType(wrap, Room)

                    Dim newroom As Integer = 0
                    ' Several fields can sit in the same room; comparing Handle keeps each room
                    ' only once.
                    For Each r2 As Room In roomlist
                        If r2.Handle = foundroom.Handle Then
                            newroom = 1
                            Exit For
                        End If
                    Next

                    If newroom = 0 Then
                        roomlist.Add(foundroom)
                    End If

                End If
            Finally
                WrapperCache.Instance.EndCache(DrawingManager.Instance.Document)
            End Try
        Next

        roomtemp = 0.0
        roomtemp_cooling = 0.0
        Dim rh As String = ""
        Dim hl As String = ""

        For Each rm As Room In roomlist
            ' Builds the sums shown to the user, e.g. rooms with HeatingPower 1200.456 and 800
            ' give "1200.46+800".
            If rh <> "" Then
                rh &= "+"
                hl &= "+"
            End If
            rh &= Math.Round(rm.HeatingPower, 2)
            hl &= Math.Round(rm.HeatLoad, 2)
            roomtemp += rm.Temperature

            ' A cooling temperature below 1 is treated as unset and replaced with 26, and the
            ' replacement is written back to the room object.
            If rm.CoolingTemp < 1 Then
                rm.CoolingTemp = 26
            End If
            roomtemp_cooling += rm.CoolingTemp
        Next
        ' roomtemp and roomtemp_cooling become plain averages over the distinct rooms, e.g. 20 and
        ' 24 give 22.
        roomtemp /= roomlist.Count
        roomtemp_cooling /= roomlist.Count

        TextBox_RoomHP.Text = rh
        TextBox_RoomHL.Text = hl

    End Sub

    Public Sub Init_Main()
        ComboBox_Family.Items.Clear()
        Dim ci As ComboItem

        ' The family combo gets a single fixed entry; the saved family is applied right after it
        ' is filled so the selection can match an item.
        ci = New ComboItem(0, "Radopress")
        ComboBox_Family.Items.Add(ci)
        Family = m_SaveFamily

        Function_Heating = m_SaveFunction_Heating
        Function_Cooling = m_SaveFunction_Cooling

        ComboBox_Diameter.Items.Clear()
        ci = New ComboItem("10", "10")
        ComboBox_Diameter.Items.Add(ci)

        ci = New ComboItem("16", "16")
        ComboBox_Diameter.Items.Add(ci)

        ci = New ComboItem("20", "20")
        ComboBox_Diameter.Items.Add(ci)
        Diameter = m_SaveDiameter

        ' Cladding choices come from the wallmaterial table, keyed by id and displayed by name.
        FillComboBox(Me.ComboBox_Cladding, DatabaseManager.Instance("wallmaterial"), "id", Nothing, "name", True)
        Cladding = m_SaveCladding

        ' A saved thermal factor of 0 or less is not applied, so the control keeps whatever value
        ' it already has.
        If m_SaveThermalFactor > 0 Then ThermalFactor = m_SaveThermalFactor
        Thickness = m_SaveThickness

        Hatching = m_SaveHatching

        FontSize = m_SaveFontSize

        ' Each pipe-distance combo gets its own pair of items with values 75 and 100.
        ci = New ComboItem(75, "75")
        ComboBox_PipeDist.Items.Add(ci)
        ci = New ComboItem(100, "100")
        ComboBox_PipeDist.Items.Add(ci)

        ci = New ComboItem(75, "75")
        ComboBox_PipeDist2.Items.Add(ci)
        ci = New ComboItem(100, "100")
        ComboBox_PipeDist2.Items.Add(ci)

        ci = New ComboItem(75, "75")
        ComboBox_PipeDist3.Items.Add(ci)
        ci = New ComboItem(100, "100")
        ComboBox_PipeDist3.Items.Add(ci)

        ci = New ComboItem(75, "75")
        ComboBox_PD0.Items.Add(ci)
        ci = New ComboItem(100, "100")
        ComboBox_PD0.Items.Add(ci)

        ' The same ComboItem instance is added to all three register combos, giving each the
        ' choices 1 to 9.
        For i As Integer = 1 To 9
            ci = New ComboItem(i, i.ToString)
            ComboBox_Register.Items.Add(ci)
            ComboBox_Register2.Items.Add(ci)
            ComboBox_Register3.Items.Add(ci)
        Next

        Dim localproject As Project = ProjectManager.Instance.Project
        ' Project properties override the saved supply and return temperatures; with no open
        ' project none of the four temperatures is set here.
        If localproject IsNot Nothing Then
            Dim projecttemp As Object = localproject.GetProperty("FH_Forw")
            If projecttemp IsNot Nothing Then
                ' CInt requires the stored project value to be convertible to an integer.
                HeatingSupplyTemp = CInt(projecttemp)
            Else
                HeatingSupplyTemp = m_SaveHeatingSupplyTemp
            End If

            projecttemp = localproject.GetProperty("FH_Bacw")
            If projecttemp IsNot Nothing Then
                HeatingReturnTemp = CInt(projecttemp)
            Else
                HeatingReturnTemp = m_SaveHeatingReturnTemp
            End If


            projecttemp = localproject.GetProperty("CC_Forw")
            If projecttemp IsNot Nothing Then
                CoolingSupplyTemp = CInt(projecttemp)
            Else
                CoolingSupplyTemp = m_SaveCoolingSupplyTemp
            End If

            projecttemp = localproject.GetProperty("CC_Bacw")
            If projecttemp IsNot Nothing Then
                CoolingReturnTemp = CInt(projecttemp)
            Else
                CoolingReturnTemp = m_SaveCoolingReturnTemp
            End If


        End If

        ' Keys 0 to 5 are created with 0.0 so later code can index them without checking for
        ' presence.
        powercalcs_of_wetcircles.Add(0, 0.0)
        powercalcs_of_wetcircles.Add(1, 0.0)
        powercalcs_of_wetcircles.Add(2, 0.0)
        powercalcs_of_wetcircles.Add(3, 0.0)
        powercalcs_of_wetcircles.Add(4, 0.0)
        powercalcs_of_wetcircles.Add(5, 0.0)

        ' Dry fields whose RegisterIndex is 0 are assigned to this register when the register
        ' labels are built in Init.
        dryregistercounter = 1
        LabelControlList = New Dictionary(Of Integer, Label)
        ' Only registers 1 to 3 have labels, so the register loops in Init can address only these
        ' keys.
        LabelControlList.Add(1, Label_DryRegister1)
        LabelControlList.Add(2, Label_DryRegister2)
        LabelControlList.Add(3, Label_DryRegister3)

        ' Clears the dry size number text box through the property.
        DryNumber = ""

        'fill dictionary for registers of wetcircs
        wetregistertextboxes = New Dictionary(Of Integer, Dictionary(Of Integer, TextBox))
        wetregistertextboxes.Add(1, New Dictionary(Of Integer, TextBox))
        wetregistertextboxes.Add(2, New Dictionary(Of Integer, TextBox))
        wetregistertextboxes.Add(3, New Dictionary(Of Integer, TextBox))

        wetregistertextboxes(1).Add(1, Me.TextBox_PD1)
        wetregistertextboxes(1).Add(2, Me.TextBox_PD2)
        wetregistertextboxes(1).Add(3, TextBox_PD3)

        wetregistertextboxes(2).Add(1, Me.TextBox_PD12)
        wetregistertextboxes(2).Add(2, TextBox_PD22)
        wetregistertextboxes(2).Add(3, TextBox_PD32)

        wetregistertextboxes(3).Add(1, TextBox_PD13)
        wetregistertextboxes(3).Add(2, TextBox_PD23)
        wetregistertextboxes(3).Add(3, TextBox_PD33)

        'then fill dictionary for labels
        wetregisterlabels = New Dictionary(Of Integer, Dictionary(Of Integer, Label))
        wetregisterlabels.Add(1, New Dictionary(Of Integer, Label))
        wetregisterlabels.Add(2, New Dictionary(Of Integer, Label))
        wetregisterlabels.Add(3, New Dictionary(Of Integer, Label))

        wetregisterlabels(1).Add(1, Me.Label_PD1)
        wetregisterlabels(1).Add(2, Me.Label_PD2)
        wetregisterlabels(1).Add(3, Me.Label_PD3)

        wetregisterlabels(2).Add(1, Me.Label_PD12)
        wetregisterlabels(2).Add(2, Me.Label_PD22)
        wetregisterlabels(2).Add(3, Me.Label_PD32)

        wetregisterlabels(3).Add(1, Me.Label_PD13)
        wetregisterlabels(3).Add(2, Me.Label_PD23)
        wetregisterlabels(3).Add(3, Me.Label_PD33)

        'finally, fill the dictionary of groupboxes is important for that to return them by index.
        wetgroupboxes = New Dictionary(Of Integer, GroupBox)
        wetgroupboxes.Add(1, Me.GroupBox_Circ1)
        wetgroupboxes.Add(2, Me.GroupBox_Circ2)
        wetgroupboxes.Add(3, Me.GroupBox_Circ3)

    End Sub

    Public Sub Init(ByVal wallheating As Object)
        ' Switches the caption to edit mode and resets PipeLength; the wallheating argument itself
        ' is not used.
        Me.Text = "Felület hűtés/fűtés elem szerkesztése"
        Label_Area.Text = "Terület:"
        PipeLength = 0
    End Sub

    Public Function Init(ByVal wh_element As DryWetField) As Boolean
        If wh_element Is Nothing Then
            Return False
        End If

        If TypeOf (wh_element) Is DryField = True Then
            ' Every incoming dry field is reset to RegisterIndex 0 and given a size number derived
            ' from its TypeId, so it falls into the default register below.
            CType(wh_element, DryField).SetValue("RegisterIndex", 0)
            CType(wh_element, DryField).SetValue("SizeNumber", GetDryFieldSizeNumber(CType(wh_element, DryField).TypeId))
            Label_DryNumber.Visible = True
            TextBox_DryNumber.Visible = True
        Else
            Label_DryNumber.Visible = False
            TextBox_DryNumber.Visible = False
        End If

        Dim whchecked As Integer = 1
        If m_wallheatingfields Is Nothing Then
            ' A rejected first field leaves m_wallheatingfields as Nothing, so the next call again
            ' takes this first-field branch.
            If (TypeOf (wh_element) Is WetField AndAlso CType(wh_element, WetField)(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) < 100000) OrElse (TypeOf (wh_element) Is DryField = True AndAlso CType(wh_element, DryField).Area < 0.2) Then
                MessageBox.Show("Nem megfelelő elem! Túl kicsi a terület!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' Init_Main must run only once per form, so it waits until a first field passes the
            ' size check. Its Dictionary.Add calls would throw on keys that already exist, and its
            ' pipe-distance combo items are not cleared first.
            Init_Main()

            ' WetDry is 0 for wet and 1 for dry; Type is 0 for wall and 1 for ceiling. Later
            ' fields are checked against these two values.
            If TypeOf wh_element Is WetWallField Then
                WetDry = 0
                Type = 0
                Button_Add.Enabled = True
                CheckBox_NeedLabel.Visible = False
            ElseIf TypeOf wh_element Is WetCeilingField Then
                WetDry = 0
                Type = 1
                Button_Add.Enabled = True
                CheckBox_Hatching.Visible = True
                CheckBox_NeedLabel.Visible = False
            ElseIf TypeOf wh_element Is DryCeilingField Then
                WetDry = 1
                Type = 1
                Button_Add.Enabled = True
                CheckBox_NeedLabel.Visible = True
            ElseIf TypeOf wh_element Is DryWallField Then
                WetDry = 1
                Type = 0
                Button_Add.Enabled = True
                CheckBox_NeedLabel.Visible = True
            End If

            ' SelectedItemType is built from WetDry and Type and reused in the mismatch message
            ' for later fields.
            If WetDry = 0 Then
                SelectedItemType = "nedves "
            Else
                SelectedItemType = "száraz "
            End If

            If Type = 0 Then
                SelectedItemType &= "fali "
            Else
                SelectedItemType &= "mennyezeti "
            End If

            m_wallheatingfields = New List(Of DryWetField)
            m_wallheatingfields.Add(wh_element)

            SelectedItemType &= "felület h/f elem"
        Else
            ' Each known subtype must match both the WetDry and the Type of the first field; any
            ' other subtype is rejected outright.
            If TypeOf wh_element Is WetWallField Then
                If WetDry = 1 Then
                    whchecked = 0
                End If
                If Type = 1 Then
                    whchecked = 0
                End If
            ElseIf TypeOf wh_element Is WetCeilingField Then
                If WetDry = 1 Then
                    whchecked = 0
                End If
                If Type = 0 Then
                    whchecked = 0
                End If
            ElseIf TypeOf wh_element Is DryCeilingField Then
                If WetDry = 0 Then
                    whchecked = 0
                End If
                If Type = 0 Then
                    whchecked = 0
                End If
            ElseIf TypeOf wh_element Is DryWallField Then
                If WetDry = 0 Then
                    whchecked = 0
                End If
                If Type = 1 Then
                    whchecked = 0
                End If
            Else
                whchecked = 0
            End If

            If whchecked = 0 Then
                MessageBox.Show("Nem megfelelő elem! Kiválasztandó: " & SelectedItemType, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' Duplicates are found with Equals, and the function stops before the size check and
            ' before the field is added.
            For Each walhe As DryWetField In m_wallheatingfields
                If walhe.Equals(wh_element) Then
                    whchecked = 0
                    MessageBox.Show("Ez az elem már ki lett választva!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Init = False
                    Exit Function
                End If
            Next

            ' Same minimum-size test as for the first field: the wet indexer value must reach
            ' 100000, and the dry Area must reach 0.2.
            If (TypeOf (wh_element) Is WetField AndAlso CType(wh_element, WetField)(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) < 100000) OrElse (TypeOf (wh_element) Is DryField = True AndAlso CType(wh_element, DryField).Area < 0.2) Then
                MessageBox.Show("Nem megfelelő elem! Túl kicsi a terület!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                whchecked = 0
                Return False
            End If

            If whchecked = 1 Then
                m_wallheatingfields.Add(wh_element)
                SelectedItemType = SelectedItemType
            End If
        End If

        ' Runs after the list changes, because the circuit text box and CircuitChanged both depend
        ' on roomlist.Count.
        InitRooms()

        If whchecked = 1 Then
            ' Dry fields force the general pipe distance to 75 and lock it; wet fields leave it
            ' editable.
            If WetDry = 0 Then
                ComboBox_PD0.Enabled = True
            Else
                SetComboValue(ComboBox_PD0, 75)
                ComboBox_PD0.Enabled = False
            End If
            ' The circuit count can be edited only for wet fields in a single room; otherwise it
            ' is fixed at 1.
            If WetDry = 0 AndAlso roomlist.Count = 1 Then
                TextBox_Circ.Text = ""
                TextBox_Circ.Enabled = True
            Else
                TextBox_Circ.Text = "1"
                TextBox_Circ.Enabled = False
            End If

            ' area is reset before summing, so it always covers the whole selection.
            area = 0.0
            If WetDry = 0 Then
                For Each whe As DryWetField In m_wallheatingfields
                    ' Wet area is the sum of each field's indexer value for the active document.
                    area += CType(whe, WetField)(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
                Next
                Calculating_Area = area
            Else
                PipeLength = 0.0
                For Each whe As DryWetField In m_wallheatingfields
                    ' PipeLength is divided by 1000 for display, e.g. 12500 becomes 12.5.
                    PipeLength += CType(whe, DryField).PipeLength / 1000
                Next
                Calculating_Area = 0
                For Each whe As DryWetField In m_wallheatingfields
                    ' Dry Area is multiplied by 1000000 so that area uses the same scale as the
                    ' wet indexer values.
                    area += CType(whe, DryField).Area * 1000000
                    ' For dry fields, Calculating_Area is pipe length times 75, which matches the
                    ' 75 pipe distance forced on ComboBox_PD0.
                    Calculating_Area += CType(whe, DryField).PipeLength * 75
                Next
            End If

            ' All circuit group boxes are hidden first; the recalculation that follows decides
            ' what to show.
            GroupBox_Circ1.Visible = False
            GroupBox_Circ2.Visible = False
            GroupBox_Circ3.Visible = False

            If WetDry = 0 Then
                CircuitChanged()
            Else
                ValueChanged()
            End If

            If WetDry = 0 Then
                Label_DryRegister1.Visible = False
                Label_DryRegister2.Visible = False
                Label_DryRegister3.Visible = False
            Else
                Label_DryRegister1.Visible = True
                Label_DryRegister2.Visible = True
                Label_DryRegister3.Visible = True

                ' Resets each register label to its caption before field descriptions are
                ' appended, so repeated Init calls do not accumulate text.
                For Each dryreg As Integer In Me.LabelControlList.Keys
                    Me.LabelControlList(dryreg).Text = dryreg.ToString & ". regiszter: "
                Next

                ' Holds indexes 0 to 12; index 0 is never filled because RegisterIndex 0 is
                ' redirected to dryregistercounter.
                Dim dryregisterpipe_list As List(Of Integer) = New List(Of Integer)
                dryregisterpipe_list.Add(0)
                For i As Integer = 1 To 12
                    dryregisterpipe_list.Add(0)
                Next

                For Each whe As DryWetField In m_wallheatingfields
                    Dim whef As DryField = CType(whe, DryField)
                    Dim regis As Integer = whef.RegisterIndex
                    If regis = 0 Then
                        regis = dryregistercounter
                    End If

                    Dim mystr As String = ""
                    ' A "; " separator goes in front of a description only when the register
                    ' already holds some pipe length.
                    If dryregisterpipe_list(regis) > 0 Then
                        mystr = "; "
                    End If
                    ' Each field adds its PipeLength to its register's total and appends "TypeId
                    ' (PipeLength)" to that register's label.
                    dryregisterpipe_list(regis) += CInt(whef.PipeLength)
                    mystr &= whef.TypeId & " (" & whef.PipeLength.ToString & ")"
                    Me.LabelControlList(regis).Text &= mystr
                Next

                Dim regcount As Integer = 0
                ' LabelControlList has keys 1 to 3, so the lookup at i = 4 throws and the catch
                ' ends the loop. Only registers 1 to 3 are coloured and counted.
                For i As Integer = 1 To 12
                    Try
                        ' A register whose total pipe length exceeds 40000 is shown in red; others
                        ' are shown in black.
                        If dryregisterpipe_list(i) > 40000 Then
                            Me.LabelControlList(i).ForeColor = Color.Red
                        Else
                            Me.LabelControlList(i).ForeColor = Color.Black
                        End If

                        If dryregisterpipe_list(i) > 0 Then
                            regcount += 1
                        End If
                    Catch ex As Exception
                        Exit For
                    End Try
                Next

                ' Balance hints need at least two filled registers, and registers 1 to regcount
                ' are taken to be the filled ones.
                If regcount > 1 Then
                    Dim d_sorted As SortedDictionary(Of Double, Integer) = New SortedDictionary(Of Double, Integer)

                    For i As Integer = 1 To regcount
                        ' Adding i * 0.01 keeps keys distinct when totals are equal, so Add does
                        ' not throw. For example, two totals of 30000 become 30000.01 and
                        ' 30000.02.
                        d_sorted.Add(dryregisterpipe_list(i) + i * 0.01, i)
                    Next

                    ' diff21 is the relative gap between the two smallest totals, measured against
                    ' the second smallest. diffn1n is the gap between the two largest, measured
                    ' against the largest.
                    Dim diff21 As Double = Math.Abs(d_sorted.Keys(0) - d_sorted.Keys(1)) / d_sorted.Keys(1)
                    Dim diffn1n As Double = Math.Abs(d_sorted.Keys(d_sorted.Count - 1) - d_sorted.Keys(d_sorted.Count - 2)) / d_sorted.Keys(d_sorted.Count - 1)
                    ' For totals 20000, 22000 and 35000, diff21 is about 0.09 and diffn1n about
                    ' 0.37, so the label of the smallest register (register 1) turns green.
                    If (diff21 < diffn1n) AndAlso diffn1n > 0.25 Then
                        Me.LabelControlList(d_sorted.Values(0)).ForeColor = Color.Green
                    ElseIf diff21 > 0.25 Then
                        Me.LabelControlList(d_sorted.Values(d_sorted.Count - 1)).ForeColor = Color.Green
                    End If
                End If

                Me.DryRegisterLabel_Format()
            End If
            Return True
        End If

        Return False
    End Function

    Private Sub CircuitChanged()
        Try
            ' areacalcneed is held False while PipeDistance, PipeLength and Circuits are set. It
            ' is True again before CircCountChanged runs, and the catch also resets it on failure.
            areacalcneed = False

            PipeDistance = m_SavePipeDistance

            ' Pipe length comes from area divided by 1000000 and the saved pipe distance; the
            ' result is also kept in oldpipelength.
            oldpipelength = FloorHeating.CalculatePipeLength(area / 1000000, PipeDistance)
            PipeLength = oldpipelength

            If roomlist.Count > 1 Then
                ' A selection spanning several rooms is fixed at one circuit.
                Circuits = 1
                TextBox_Circ.Enabled = False
            Else
                ' A single room gets one circuit per started 120 of pipe length, e.g. 250 gives
                ' Ceiling(2.08) = 3.
                Circuits = CInt(Math.Ceiling(PipeLength / 120))
                TextBox_Circ.Enabled = True
            End If

            areacalcneed = True
            CircCountChanged()
        Catch ex As Exception
            areacalcneed = True
        End Try
    End Sub

End Class
