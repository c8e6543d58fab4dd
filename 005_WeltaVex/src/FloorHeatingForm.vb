' Dialog for placing or editing one floor heating in a room. Initialize fills the lookup combo
' boxes from database tables and restores the last accepted choices from shared fields, or the
' values of an existing FloorHeating. After that, each edit of area, pipe spacing, temperatures,
' thermal factor, fixing mode, flooring or zone reruns ValueChanged, which shows pipe length,
' heating power, power per area and average surface temperature. The pipe combos form a chain from
' family to diameter to type to fixing mode, and each level refills the next from a filtered
' table. On an OK close, FormClosing rejects a supply temperature below the return temperature and
' copies the accepted values back into the shared fields; string comparisons with = and <> in this
' file ignore case.
Option Compare Text

Imports System.ComponentModel
Imports WeltaVex.Objects
Imports WeltaVex.Database
Imports WeltaVex.ProjectMan
Imports WeltaVex.Drawing

Public Class FloorHeatingForm

    ''' <summary>
    ''' The industrial floor heating kinds IndustrialFloorHeatingForm offers; Invalid when it was
    ''' not accepted.
    ''' </summary>
    Public Enum eFloorHeatingType
        Invalid = -1
        ''' <summary>
        ''' Takes 0 after Invalid, so Industrial_Dry is 1 and Industrial_Soil 2.
        ''' </summary>
        Industrial_Wet
        Industrial_Dry
        Industrial_Soil
    End Enum

    ''' <summary>
    ''' Shared, so these last accepted values outlive one dialog instance and preset the next one.
    ''' Initialize and the cascade handlers read them, and only an accepted OK close in FormClosing
    ''' writes them. m_SavePipeDiameter and m_SaveTypeId are never assigned to a property; they are
    ''' offered again whenever the diameter and type combos are refilled.
    ''' </summary>
    Private Shared m_SaveFamily As Integer
    Private Shared m_SavePipeDiameter As String
    Private Shared m_SaveTypeId As String
    Private Shared m_SaveSupplyTemp As Double
    Private Shared m_SaveReturnTemp As Double
    Private Shared m_SavePipeDistance As Integer
    Private Shared m_SaveArc As Boolean

    '----------------------------------------------------------------------------------------
    ' Default ertekek
    '----------------------------------------------------------------------------------------

    Private Shared m_SaveFixingMode As Integer = 1
    Private Shared m_SavePlacingMode As Integer = -1
    Private Shared m_SaveFontSize As Double = 125
    Private Shared m_SaveUseWhole As Boolean = True
    Private Shared m_SaveFlooringType As Integer = 0
    Private Shared m_SaveZoneType As Integer = 0
    Private Shared m_SaveDisableHatch As Boolean = True

    '----------------------------------------------------------------------------------------
    ' Form elem - tulajdonsagok
    '----------------------------------------------------------------------------------------

    Public Property DisableHatch() As Boolean
        Set(ByVal pValue As Boolean)
            DisableHatchCheckBox.Checked = pValue
        End Set
        Get
            Return DisableHatchCheckBox.Checked
        End Get
    End Property

    Public Property SupplyTemp() As Double
        Set(ByVal pValue As Double)
            SupplyTempTextBox.Text = pValue.ToString
        End Set
        Get
            Try
                Return ToDouble(SupplyTempTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
    End Property

    Public Property ReturnTemp() As Double
        Set(ByVal pValue As Double)
            ReturnTempTextBox.Text = pValue.ToString
        End Set
        Get
            Try
                Return ToDouble(ReturnTempTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read-only here; Initialize writes AreaTextBox directly, either from the room or from the
    ''' edited heating.
    ''' </summary>
    Public ReadOnly Property Area() As Double
        Get
            Try
                Return ToDouble(AreaTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
    End Property

    Public Property Pipelength() As Double
        Set(ByVal pValue As Double)
            PipeLengthTextBox.Text = pValue.ToString
        End Set
        Get
            Try
                Return ToDouble(PipeLengthTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
    End Property


    Public Property Family() As Integer
        Set(ByVal pValue As Integer)
            SetComboValue(FamilyComboBox, pValue)
        End Set
        Get
            Return GetComboValueInt(FamilyComboBox)
        End Get
    End Property

    ''' <summary>
    ''' Works on the combo's text rather than a selected item value, and the diameter filter in
    ''' DiameterComboBox_SelectedIndexChanged uses this same text.
    ''' </summary>
    Public Property Diameter() As String
        Set(ByVal pValue As String)
            DiameterComboBox.Text = pValue
        End Set
        Get
            Try
                Return DiameterComboBox.Text
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Public Property TypeId() As String
        Set(ByVal pValue As String)
            SetComboValue(TypeIdComboBox, pValue)
        End Set
        Get
            Return GetComboValueStr(TypeIdComboBox)
        End Get
    End Property

    Public Property FixingMode() As Integer
        Set(ByVal pValue As Integer)
            SetComboValue(FixingModeComboBox, pValue)
        End Set
        Get
            Return GetComboValueInt(FixingModeComboBox)
        End Get
    End Property

    Public Property FlooringType() As Integer
        Set(ByVal pValue As Integer)
            SetComboValue(FlooringTypeComboBox, pValue)
        End Set
        Get
            Return GetComboValueInt(FlooringTypeComboBox)
        End Get
    End Property

    Public Property ThermalFactor() As Double
        Set(ByVal pValue As Double)
            ThermalFactorTextBox.Text = pValue.ToString
        End Set
        Get
            Try
                ' Relies on the implicit conversion of the text to Double; text that does not
                ' convert falls to the Catch and yields 0.
                Return ThermalFactorTextBox.Text
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Converts the displayed spacing text, whereas PipeDistance returns the value read by
    ''' GetComboValueInt; ValueChanged also works from the displayed text.
    ''' </summary>
    Public ReadOnly Property PipeDistanceDbl() As Double
        Get
            Try
                Return PipeDistanceComboBox.Text
            Catch
                Return 0
            End Try
        End Get
    End Property

    Public Property PipeDistance() As Integer
        Set(ByVal pValue As Integer)
            SetComboValue(PipeDistanceComboBox, pValue)
        End Set
        Get
            Return GetComboValueInt(PipeDistanceComboBox)
        End Get
    End Property

    Public Property PlacingMode() As Integer
        Set(ByVal pValue As Integer)
            SetComboValue(PlacingModeComboBox, pValue)
        End Set
        Get
            Return GetComboValueInt(PlacingModeComboBox)
        End Get
    End Property

    ''' <summary>
    ''' The shown name of the placing mode, alongside the numeric PlacingMode.
    ''' </summary>
    Public ReadOnly Property PlacingModeName() As String
        Get
            Return PlacingModeComboBox.Text
        End Get
    End Property

    Public Property FontSize() As Double
        Set(ByVal pValue As Double)
            FontSizeTextBox.Text = pValue.ToString
        End Set
        Get
            Try
                Return ToDouble(FontSizeTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
    End Property

    Public Property Arc() As Boolean
        Set(ByVal pValue As Boolean)
            ArcCheckBox.Checked = pValue
        End Set
        Get
            Return ArcCheckBox.Checked
        End Get
    End Property

    Public Property UseWhole() As Boolean
        Set(ByVal pValue As Boolean)
            UseWholeCheckBox.Checked = pValue
        End Set
        Get
            Return UseWholeCheckBox.Checked
        End Get
    End Property

    Public Property ZoneType() As Integer
        Set(ByVal pValue As Integer)
            SetComboValue(ZoneTypeComboBox, pValue)
        End Set
        Get
            Return GetComboValueInt(ZoneTypeComboBox)
        End Get
    End Property


    '----------------------------------------------------------------------------------------
    ' Initialization
    '----------------------------------------------------------------------------------------

    Private m_RoomTemp As Double = 0
    '----------------------------------------------------------------------------------------
    ' Initialization new
    '----------------------------------------------------------------------------------------

    Public Sub Initialize(ByVal r As Room)

        ' kombobox-ok feltoltese
        FillComboBox(FamilyComboBox, "floorheatingpipe_0", "familyid", "family", True)
        ' The family combo is filled just above so the saved id can match a loaded item; if this
        ' changes the selection, FamilyComboBox_SelectedIndexChanged refills the chain below it.
        Family = m_SaveFamily
        DisableHatch = m_SaveDisableHatch

        Dim pr = ProjectManager.Instance.Project
        ' Temperatures stored on the open project take precedence over the last accepted ones;
        ' with no open project neither box is set here, and both keep their current text.
        If pr IsNot Nothing Then
            Dim obj = pr.GetProperty("FH_Forw")
            If obj IsNot Nothing Then SupplyTemp = obj Else SupplyTemp = m_SaveSupplyTemp
            obj = pr.GetProperty("FH_Bacw")
            If obj IsNot Nothing Then ReturnTemp = obj Else ReturnTemp = m_SaveReturnTemp
        End If
        AreaTextBox.Text = r.Area.ToString


        ' Each lookup combo is filled before its saved value is assigned below, since a saved
        ' value can only match a loaded item.
        FillComboBox(PipeDistanceComboBox, DatabaseManager.Instance("pipedistance"), "id", Nothing, "value", False)
        FillComboBox(PlacingModeComboBox, DatabaseManager.Instance("placingmode"), "id", Nothing, "name", True)
        FillComboBox(FlooringTypeComboBox, DatabaseManager.Instance("flooringmaterial"), "id", Nothing, "name", True)

        PlacingMode = m_SavePlacingMode
        PipeDistance = m_SavePipeDistance
        FlooringType = m_SaveFlooringType
        ' Called explicitly so the thermal factor box follows the flooring type even when the
        ' assignment above left the selection unchanged and no SelectedIndexChanged fired.
        FlooringChanged()

        FillComboBox(ZoneTypeComboBox, DatabaseManager.Instance("zonetype"), "id", Nothing, "name", False)
        ZoneType = m_SaveZoneType
        ' A bathroom always starts in the wet zone, whatever zone was saved.
        If r.RoomType = RoomTypeEnum.BathRoom Then ZoneType = ZoneTypeEnum.WetZone

        FontSize = m_SaveFontSize
        Arc = m_SaveArc
        UseWhole = m_SaveUseWhole
        ' Whole-room filling is switched off and locked for a room from WWXml without WWGrArea,
        ' and also below for a room that already has a FloorHeating among its heaters.
        If r.FromWWXml AndAlso Not r.WWGrArea Then
            UseWhole = False
            UseWholeCheckBox.Enabled = False
        End If

        ' StartCache and EndCache are paired through Try/Finally, so the cache is ended even when
        ' Retrieve throws for a heater handle.
        WrapperCache.Instance.StartCache(DrawingManager.Instance.Document)
        Try
            For i As Integer = 0 To r.HeaterCount - 1
                Dim wr = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, r.Heaters(i).Handle, False)
                If TypeOf wr Is FloorHeating Then
                    UseWhole = False
                    UseWholeCheckBox.Enabled = False
                End If
            Next
        Finally
            WrapperCache.Instance.EndCache(DrawingManager.Instance.Document)
        End Try

        Dim heatingPower As Double = r.HeatingPower
        RoomHeatingTextBox.Text = Math.Round(heatingPower, 2)
        ' m_RoomTemp is set only here, so ValueChanged runs that fire earlier in this method
        ' (through FlooringChanged and text changes) use the previous value, 0 on a new form. The
        ' call at the end recomputes with the room's temperature.
        m_RoomTemp = r.Temperature
        ' The result boxes start empty; ValueChanged below fills them if the inputs allow a
        ' calculation.
        HeatingPowerTextBox.Text = ""
        HeatingPowerPerAreaTextBox.Text = ""
        AverageTemperatureTextBox.Text = ""

        AverageTemperatureLabel.ForeColor = Color.Black

        Try 'meglevo padlofuto eseten nem erne el a hiba
            ValueChanged()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs the plain Initialize first, then overwrites its presets with the stored heating's
    ''' values. Family, Diameter, TypeId and FixingMode are set in chain order because setting a
    ''' parent combo clears and refills the child below it, which would drop a child value set
    ''' earlier.
    ''' </summary>
    Public Sub Initialize(ByVal r As Room, ByVal f As FloorHeating)
        Initialize(r)
        PipeDistance = f.PipeDistance
        PlacingMode = f.PlacingMode
        AreaTextBox.Text = f.Area.ToString
        SupplyTemp = f.SupplyTemp
        ReturnTemp = f.ReturnTemp
        Family = f.Family
        Diameter = f.Diameter
        TypeId = f.TypeId
        FixingMode = f.FixingMode
        ' Set after Initialize derived the box from the saved flooring type; the heating's own
        ' flooring type is not restored here.
        ThermalFactor = f.ThermalFact
        ZoneType = f.ZoneType

        ' uj fg beillesztese elleni vedelem
        UseWholeCheckBox.Enabled = False
        ' Whole-room use, arc, spacing, placing and fixing mode are locked while editing, but
        ' temperatures, family, diameter, type and flooring stay editable and still drive
        ' ValueChanged.
        UseWholeCheckBox.Visible = False
        ArcCheckBox.Enabled = False
        ArcCheckBox.Visible = False
        PipeDistanceComboBox.Enabled = False
        PlacingModeComboBox.Enabled = False
        FixingModeComboBox.Enabled = False
        DisableHatchCheckBox.Visible = False
        Height = Height - 40
    End Sub

    '-------------------------------------------------------------------------------------------------
    ' Title & Labels
    '-------------------------------------------------------------------------------------------------

    Private Sub FloorHeatingForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Sets the title and the label, check box and button captions at load time.
        Text = "Padlófűtés"
        SupplyTempLabel.Text = "Előremenő víz hőmérséklete:"
        ReturnTempLabel.Text = "Visszatérő víz hőmérséklete:"
        PlacingModeLabel.Text = "Fektetési mód:"
        DiameterLabel.Text = "Átmérő:"
        PipeDistanceLabel.Text = "Csőosztás:"
        AreaLabel.Text = "Terület:"
        PipeLengthLabel.Text = "Cső hossz:"
        HeatingPowerLabel.Text = "Fűtési teljesítmény:"
        FontSizeLabel.Text = "Betű mérete:"
        ArcCheckBox.Text = "Ív"
        UseWholeCheckBox.Text = "Teljes helyiség használata"
        FamilyLabel.Text = "Család:"
        TypeIdLabel.Text = "Típus:"
        FixingModeLabel.Text = "Rögzítési mód:"
        RoomHeatingLabel.Text = "Hőszükséglet:"
        FlooringTypeLabel.Text = "Padlóburkolat típus:"
        ThermalFactorLabel.Text = "Hővezetési tényező:"
        HeatingPowerPerAreaLabel.Text = "Fűtési teljesítmény/terület:"
        ZoneTypeLabel.Text = "Zóna típusa:"
        AverageTemperatureLabel.Text = "Átlagos felületi hőmérséklet:"
        DisableHatchCheckBox.Text = "Sraffozás kikapcsolása"
        CancelBtn.Text = "Mégsem"
    End Sub

    '----------------------------------------------------------------------------------------
    ' FloorHeatingForm_FormClosing
    '----------------------------------------------------------------------------------------

    Private Sub FloorHeatingForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel or any other close skips validation and leaves the shared saved values untouched.
        If DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        ErrorProvider.Clear()

        ' Equal temperatures pass. For example, supply 40 and return 45 sets the error on the
        ' return box, moves focus there and keeps the form open. Unreadable entries read as 0
        ' through the properties, so two of them pass this test.
        If SupplyTemp < ReturnTemp Then
            ErrorProvider.SetError(ReturnTempTextBox, "A visszatérő hőmérsékletnek alacsonyabbnak kell lenni mint az előremenőnek!")
            ReturnTempTextBox.Select()
            e.Cancel = True
        End If

        ' Only an accepted OK close copies the current choices into the shared fields that
        ' Initialize and the cascade handlers read next time.
        If Not e.Cancel Then

            m_SaveSupplyTemp = SupplyTemp
            m_SaveReturnTemp = ReturnTemp

            m_SavePlacingMode = PlacingMode
            m_SaveFamily = Family
            m_SavePipeDiameter = Diameter
            m_SaveTypeId = TypeId
            m_SaveFixingMode = FixingMode
            m_SavePipeDistance = PipeDistance
            m_SaveFlooringType = FlooringType

            m_SaveFontSize = FontSize
            m_SaveArc = Arc
            m_SaveUseWhole = UseWhole
            m_SaveZoneType = ZoneType
            m_SaveDisableHatch = DisableHatch
        End If
    End Sub


    '----------------------------------------------------------------------------------------
    ' Homerseklet valtozasa
    '----------------------------------------------------------------------------------------

    Private Sub ValueChanged()

        ' Cleared first so a failed or zero calculation never leaves an old power on show.
        HeatingPowerTextBox.Text = ""

        Try
            Dim areaValue As Double = ToDouble(AreaTextBox.Text)
            Dim pipeDistanceValue As Double = ToDouble(PipeDistanceComboBox.Text)
            Dim thermalFactorValue As Double = ToDouble(ThermalFactorTextBox.Text)
            Dim pipeDiameterNum As Double = DrawingManager.GetDiameterNum(DiameterComboBox.Text)
            Dim supplyTempValue As Double = ToDouble(SupplyTempTextBox.Text)
            Dim returnTempValue As Double = ToDouble(ReturnTempTextBox.Text)
            Dim fxMode As Integer = GetComboValueInt(FixingModeComboBox)


            ' Pipe length is written before the power calculation, so it is updated even when
            ' FloorHeating.Calculate throws or returns zero.
            PipeLengthTextBox.Text = FloorHeating.CalculatePipeLength(areaValue, pipeDistanceValue).ToString
            ' The room temperature comes from the room passed to Initialize, not from a control.
            Dim heatingPower As Double = FloorHeating.Calculate(
                areaValue,
                pipeDistanceValue,
                thermalFactorValue,
                pipeDiameterNum,
                supplyTempValue,
                returnTempValue,
                m_RoomTemp,
                fxMode)
            ' A zero or NaN result leaves the power box empty and clears the per-area and
            ' temperature boxes, as does a step that throws.
            If heatingPower <> 0 AndAlso Not Double.IsNaN(heatingPower) Then
                HeatingPowerTextBox.Text = heatingPower.ToString
                ' Rounded to two places; for example, 1200 over an area of 15 shows 80. Setting
                ' this text already runs AvTempCompare through its TextChanged handler, and the
                ' explicit call covers the case where the text is unchanged and no event fires.
                HeatingPowerPerAreaTextBox.Text = Math.Round(heatingPower / areaValue, 2).ToString
                AvTempCompare()
            Else
                ' The per-area box is cleared before the average box because its TextChanged
                ' handler runs AvTempCompare, which may write 0 into the average box. Clearing the
                ' average box afterwards keeps it empty.
                HeatingPowerPerAreaTextBox.Text = ""
                AverageTemperatureTextBox.Text = ""
            End If
        Catch ex As Exception
            HeatingPowerPerAreaTextBox.Text = ""
            AverageTemperatureTextBox.Text = ""
        End Try
    End Sub

    Private Sub AreaTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AreaTextBox.TextChanged
        ' Each input handler here simply reruns ValueChanged, so the results follow every change
        ' of the input.
        ValueChanged()
    End Sub

    Private Sub PipeDistanceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PipeDistanceComboBox.SelectedIndexChanged
        ValueChanged()
    End Sub

    Private Sub SupplyTempTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SupplyTempTextBox.TextChanged
        ValueChanged()
    End Sub

    Private Sub ReturnTempTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ReturnTempTextBox.TextChanged
        ValueChanged()
    End Sub


    '----------------------------------------------------------------------------------------
    ' Validating temp values
    '----------------------------------------------------------------------------------------

    Private Sub SupplyTempTextBox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles SupplyTempTextBox.Validating
        ' Clears all errors on the provider, not just this box's, before checking.
        ErrorProvider.Clear()
        If Not CheckTextBoxDouble(ErrorProvider, SupplyTempTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
            ' Cancelling Validating keeps focus in the text box until the value passes the check.
            e.Cancel = True
        End If
    End Sub

    Private Sub ReturnTempTextBox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles ReturnTempTextBox.Validating
        ErrorProvider.Clear()
        If Not CheckTextBoxDouble(ErrorProvider, ReturnTempTextBox, "Az értéknek pozitív számnak kell lennie", True, 0, "") Then
            e.Cancel = True
        End If
    End Sub


    '----------------------------------------------------------------------------------------
    ' Fuggo comboboxok feltoltese objektumkent
    '   kivalasztott otvos atmero -> csotipus -> rogzitesi mod
    '----------------------------------------------------------------------------------------

    Private Sub FamilyComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FamilyComboBox.SelectedIndexChanged
        ' Clearing first means that with no family selected the diameter list stays empty.
        DiameterComboBox.Items.Clear()
        If FamilyComboBox.SelectedIndex <> -1 Then
            ' Diameters are filtered by the selected family id through the familyid index of
            ' floorheatingpipe_1, and the last accepted diameter is then offered to SetComboValue.
            Dim t As Table = DatabaseManager.Instance("floorheatingpipe_1")
            Dim i As Table.Index = t.GetIndex("familyid", "familyid")
            i.SetFilter(GetComboValue(FamilyComboBox))
            FillComboBox(DiameterComboBox, i.FilterDataSet, "diameter", Nothing, "", True)
            SetComboValue(DiameterComboBox, m_SavePipeDiameter)
        End If
    End Sub

    Private Sub DiameterComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DiameterComboBox.SelectedIndexChanged
        TypeIdComboBox.Items.Clear()
        ' Both parents must be selected; the filter uses the Family id and the Diameter text as
        ' the two keys of the familyid_diameter index.
        If FamilyComboBox.SelectedIndex <> -1 And DiameterComboBox.SelectedIndex <> -1 Then
            Dim t As Table = DatabaseManager.Instance("floorheatingpipe_2")
            Dim i As Table.Index = t.GetIndex("familyid_diameter", "familyid", "diameter")
            i.SetFilter(Family, Diameter)
            FillComboBox(TypeIdComboBox, i.FilterDataSet, "typeid", Nothing, "", True)
            SetComboValue(TypeIdComboBox, m_SaveTypeId)
        End If
    End Sub

    Private Sub TypeIdComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TypeIdComboBox.SelectedIndexChanged
        FixingModeComboBox.Items.Clear()
        ' Third level: all three parents must be selected, and fixing modes are filtered on
        ' family, diameter and type together before the saved fixing mode is preset.
        If FamilyComboBox.SelectedIndex <> -1 And DiameterComboBox.SelectedIndex <> -1 _
            And TypeIdComboBox.SelectedIndex <> -1 Then
            Dim t As Table = DatabaseManager.Instance("floorheatingpipe_3")
            Dim i As Table.Index = t.GetIndex("familyid_diameter_typeid", "familyid", "diameter", "typeid")
            i.SetFilter(Family, Diameter, TypeId)
            FillComboBox(FixingModeComboBox, i.FilterDataSet, "fixingmode", "fixingmode", "", True)
            SetComboValue(FixingModeComboBox, m_SaveFixingMode)
        End If
    End Sub

    ''' <summary>
    ''' Returns the material's value for the selected flooring type. It returns 0 when no record
    ''' matches, when the localized name is Nothing, or when any lookup step throws, and
    ''' FlooringChanged treats anything not above 0 as no fixed factor.
    ''' </summary>
    Private Function GetFlooringMaterialValue() As Double
        Try
            Dim id As Integer = GetComboValueInt(FlooringTypeComboBox)
            Dim i As Table.Index = DatabaseManager.Instance("flooringmaterial").GetIndex("id", "id")
            i.SetFilter(id)
            If i.FilterDataSet.RecordCount > 0 AndAlso _
                (Not i.FilterDataSet.Fields.FieldByNameLang("name").Value Is Nothing) Then
                Return i.FilterDataSet.Fields.FieldByName("value").Value
            End If
        Catch ex As Exception
            Return 0
        End Try
        Return 0
    End Function

    Private Sub FlooringChanged()
        Dim fact As Double = GetFlooringMaterialValue()
        ' A positive material value locks the box to that value; otherwise the box is unlocked,
        ' reset to 0 and focused so that a factor can be typed.
        If fact > 0 Then
            ThermalFactorTextBox.Enabled = False
            ThermalFactorTextBox.Text = fact
        Else
            ThermalFactorTextBox.Enabled = True
            ThermalFactorTextBox.Text = "0"
            ThermalFactorTextBox.Select()
        End If
        ' Called even though setting the text may already have fired TextChanged, because an
        ' unchanged text raises no event.
        ValueChanged()
    End Sub

    Private Sub FlooringTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FlooringTypeComboBox.SelectedIndexChanged
        FlooringChanged()
    End Sub

    Private Sub UseWholeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseWholeCheckBox.CheckedChanged
        ' Whole-room use clears and locks the arc option; unchecking only unlocks it and leaves it
        ' unchecked.
        If UseWholeCheckBox.Checked Then
            ArcCheckBox.Checked = False
            ArcCheckBox.Enabled = False
        Else
            ArcCheckBox.Enabled = True
        End If
    End Sub

    Private Sub ThermalFactorTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ThermalFactorTextBox.TextChanged
        ValueChanged()
    End Sub

    Private Sub ThermalFactorTextBox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles ThermalFactorTextBox.Validating
        ErrorProvider.Clear()
        ' Only an enabled box is checked, so a factor taken from the flooring material is not
        ' validated here.
        If ThermalFactorTextBox.Enabled AndAlso _
            Not CheckTextBoxDouble(ErrorProvider, ThermalFactorTextBox, "", False, 0, "Az értéknek pozitív számnak vagy nullának kell lennie") Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FixingModeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FixingModeComboBox.SelectedIndexChanged
        ValueChanged()
    End Sub

    Private Sub ZoneTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ZoneTypeComboBox.SelectedIndexChanged
        ValueChanged()
    End Sub

    Private Sub AvTempCompare()
        AverageTemperatureTextBox.Text = ""
        Try
            ' The zone's limit is the value column of the zonetype record for the selected id.
            Dim temp As Double = GetValueOfDomainObj("zonetype", GetComboValueInt(ZoneTypeComboBox), "id", "value")
            Dim avTemp As Double = 0
            If HeatingPowerPerAreaTextBox.Text <> "" Then
                ' The per-area power is divided by 8.92, raised to 1/1.1 and added to the room
                ' temperature. For example, 80 gives about 7.35, so a room at 20 shows 27.35; with
                ' an empty per-area box the result stays 0.
                avTemp = (HeatingPowerPerAreaTextBox.Text / 8.92) ^ (1 / (2.2 / 2)) + m_RoomTemp
            End If
            ' The label turns red only when the average exceeds the zone limit, and equal values
            ' stay black. A throw before this line leaves the colour as it was.
            If temp < avTemp Then AverageTemperatureLabel.ForeColor = Color.Red _
            Else AverageTemperatureLabel.ForeColor = Color.Black
            AverageTemperatureTextBox.Text = Math.Round(avTemp, 2).ToString
        Catch ex As Exception
            AverageTemperatureTextBox.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes whenever the per-area text changes, including when ValueChanged clears it.
    ''' </summary>
    Private Sub HeatingPowerPerAreaTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeatingPowerPerAreaTextBox.TextChanged
        AvTempCompare()
    End Sub
End Class
