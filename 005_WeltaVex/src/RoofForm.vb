' Edits a roof's properties in a dialog: runoff coefficient, a roof type taken from the
' "runoffcoefficients" table, slope in degrees and in percent, height, extra rain, font size, and
' a fictive flag with either an area or a water quantity. Shared fields keep the values last
' confirmed with OK, so Initialize() restores them and Initialize(Roof) loads them first and then
' overwrites them from the roof. The two slope boxes keep each other in step through their
' TextChanged handlers, and choosing a roof type copies its coefficient into the runoff box.
' FormClosing runs every Validating handler through ValidateChildren before it stores new
' defaults.
Option Compare Text

Imports WeltaVex.Database
Imports System.ComponentModel

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1817")> _
Public Class RoofForm
    ''' <summary>
    ''' Shared by every instance of the form; written only in FormClosing after OK and successful
    ''' validation, and read back by Initialize().
    ''' </summary>
    Private Shared m_SaveRoofFontSize As Integer = 125
    Private Shared m_SaveRoofHeight As Integer = 0
    Private Shared m_SaveRoofType As Integer = -1
    ''' <summary>
    ''' -1 means no runoff has been saved yet, so Initialize leaves the runoff box as the roof type
    ''' selection filled it.
    ''' </summary>
    Private Shared m_SaveRunoff As Double = -1
    ''' <summary>
    ''' Default slope in percent; setting it through RoofGradRad also fills the degree box, e.g. 3
    ''' becomes atan(0.03)*180/pi = 1.718.
    ''' </summary>
    Private Shared m_SaveRoofGradRad As Double = 3 ' 3%
    Private Shared m_SaveRoofPlusRain As Integer = 0
    Private Shared m_SaveFictive As Boolean = False
    Private Shared m_SaveArea As Double
    Private Shared m_SaveWaterQty As Double = 0
    ''' <summary>
    ''' True makes Initialize select the area option, False the water quantity option.
    ''' </summary>
    Private Shared m_SaveIsFictiveArea As Boolean = True


#Region "Public interface"
    Public Property Runoff() As Double
        Get
            ' Text that cannot be converted yields 0 instead of an exception; the other numeric
            ' getters behave the same way.
            Try
                Return ToDouble(RunoffTextBox.Text)
            Catch
                Return 0.0
            End Try
        End Get
        Set(ByVal value As Double)
            RunoffTextBox.Text = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Untyped, so it carries whatever GetComboValue returns.
    ''' </summary>
    Public Property RoofType()
        Get
            Return GetComboValue(ComboBox_RoofType)
        End Get
        Set(ByVal value)
            ' The combo may not be filled yet when Initialize runs before Load, so it is filled
            ' here on demand.
            If ComboBox_RoofType.Items.Count = 0 Then
                FillComboBox(ComboBox_RoofType, DatabaseManager.Instance.GetTable("runoffcoefficients"), "id", Nothing, "name", True)
            End If
            SetComboValue(ComboBox_RoofType, value)
        End Set
    End Property

    Public Property RoofGrad() As Double
        Get
            Try
                Return ToDouble(RoofGradTextBox.Text)
            Catch
                Return 0.0
            End Try
        End Get
        Set(ByVal value As Double)
            RoofGradTextBox.Text = value.ToString
        End Set
    End Property

    Public Property RoofGradRad() As Double
        Get
            Try
                Return ToDouble(RoofGradRadTextBox.Text)
            Catch
                Return 0.0
            End Try
        End Get
        Set(ByVal value As Double)
            RoofGradRadTextBox.Text = value.ToString
        End Set
    End Property

    Public Property RoofHeight() As Integer
        Get
            Try
                Return CInt(RoofHeightTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            RoofHeightTextBox.Text = value.ToString
        End Set
    End Property

    Public Property RoofPlusRain() As Integer
        Get
            Try
                Return CInt(RoofPlusRainTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            RoofPlusRainTextBox.Text = value.ToString
        End Set
    End Property

    Public Property Fictive() As Boolean
        Get
            Return FictiveCheckBox.Checked
        End Get
        Set(ByVal checked As Boolean)
            ' Changing Checked fires CheckedChanged and CorrectFictive, and the next line then
            ' overrides the area box state, keeping it disabled whenever the checkbox itself is
            ' disabled.
            FictiveCheckBox.Checked = checked
            AreaTextBox.Enabled = FictiveCheckBox.Enabled And checked
            If (FictiveCheckBox.Checked = False) Then
                AreaTextBox.Text = ""
            End If
        End Set
    End Property

    Public Property Area() As Double
        Get
            ' In water quantity mode the area counts as 0, whatever the box still contains.
            If (RadioButton_Qty.Checked) Then
                Return 0.0
            Else
                Dim returnValue As Double
                If Double.TryParse(AreaTextBox.Text, returnValue) Then
                    Return returnValue
                Else
                    Return 0.0
                End If
            End If
        End Get
        Set(ByVal value As Double)
            ' Zero is shown as an empty box rather than "0".
            If value = 0.0 Then
                AreaTextBox.Text = ""
            Else
                AreaTextBox.Text = value.ToString()
            End If
        End Set
    End Property

    Public ReadOnly Property IsAreaSelected As Boolean
        Get
            Return RadioButton_Area.Checked
        End Get
    End Property

    Public Property WaterQty() As Double
        Get
            ' Nonzero only for a fictive roof in water quantity mode.
            If (Not Fictive OrElse IsAreaSelected) Then
                Return 0.0
            Else
                Dim returnValue As Double
                If Double.TryParse(TextBox_Waterqty.Text, returnValue) Then
                    Return returnValue
                Else
                    Return 0.0
                End If
            End If
        End Get
        Set(ByVal value As Double)
            If value = 0.0 Then
                TextBox_Waterqty.Text = ""
            Else
                TextBox_Waterqty.Text = value.ToString()
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Try
                Return CInt(FontSizeTextBox.Text)
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            FontSizeTextBox.Text = value.ToString
        End Set
    End Property

    Public Sub Initialize()
        Me.FontSize = m_SaveRoofFontSize
        Me.RoofHeight = m_SaveRoofHeight
        ' The roof type is set before the runoff because a selection change overwrites the runoff
        ' box with the table coefficient; the saved runoff then takes precedence.
        Me.RoofType = m_SaveRoofType
        If m_SaveRunoff <> -1 Then
            Me.Runoff = m_SaveRunoff
        End If
        ' Sets the last default
        Me.RoofGradRad = m_SaveRoofGradRad
        Me.RoofPlusRain = m_SaveRoofPlusRain
        ' Fictive is set before Area because unchecking clears the area box; for a non-fictive
        ' save the stored area is 0, so the box stays empty.
        Me.Fictive = m_SaveFictive
        Me.Area = m_SaveArea
        Me.WaterQty = m_SaveWaterQty
        ' Checking a radio button fires checkChange, which re-enables the matching input box.
        If (m_SaveIsFictiveArea) Then
            Me.RadioButton_Area.Checked = True
        Else
            Me.RadioButton_Qty.Checked = True
        End If
    End Sub

    Public Sub Initialize(r As Objects.Roof)
        Initialize()
        ' The fictive flag of an existing roof cannot be changed here; with the checkbox disabled,
        ' the Fictive setter keeps the area box disabled until the next lines enable it from the
        ' roof's flag.
        FictiveCheckBox.Enabled = False
        AreaTextBox.Enabled = False
        Fictive = r.Fictive
        TextBox_Waterqty.Enabled = Fictive
        AreaTextBox.Enabled = Fictive
        RadioButton_Area.Enabled = Fictive
        RadioButton_Qty.Enabled = Fictive
        Area = r.Area
        WaterQty = r.RoofWaterQty
        If (r.HasWaterQty) Then
            RadioButton_Qty.Checked = True
        Else
            RadioButton_Area.Checked = True
        End If

        ' Narrows the enabling above to the one box that matches the selected mode.
        CorrectFictive()

        Me.RoofHeight = r.RoofHeight
        ' If this changes the selection, the runoff box is refilled from the table for the roof's
        ' type.
        Me.RoofType = r.RoofType
        Me.RoofGradRad = r.RoofGradRad
        Me.RoofPlusRain = r.RoofPlusRain
    End Sub

#End Region

    Private Sub RoofForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Tető"
        RunoffLabel.Text = "Lefolyási tényező:"
        RoofTypeLabel.Text = "Tető típus:"
        RoofGradLabel.Text = "Lejtés:"
        RoofHeightLabel.Text = "Magasság:"
        FontSizeLabel.Text = "Betű mérete:"
        Label_Area.Text = "Terület:"
        Label_Waterqty.Text = "Vízmennyiség:"
        FictiveCheckBox.Text = "Fiktív"
        RoofPlusRainLabel.Text = "Plusz vízmennyiség:"

        ' Skipped when the RoofType setter has already filled the combo.
        If ComboBox_RoofType.Items.Count = 0 Then
            FillComboBox(ComboBox_RoofType, DatabaseManager.Instance.GetTable("runoffcoefficients"), "id", Nothing, "name", True)
        End If

    End Sub

    Private Sub RunoffTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RunoffTextBox.Validating
        ' Clears the errors of every box, not only this one.
        ErrorProvider.Clear()
        If Not CheckTextBoxDouble(ErrorProvider, RunoffTextBox, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FontSizeTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FontSizeTextBox.Validating
        ErrorProvider.Clear()
        If Not CheckTextBoxInteger(ErrorProvider, FontSizeTextBox, "Az értéknek pozitív egész számnak kell lennie", True) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub RoofGradTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RoofGradTextBox.Validating
        ErrorProvider.Clear()
        ' An empty slope is accepted; only non-empty text is checked.
        If RoofGradTextBox.Text <> "" Then
            If Not CheckTextBoxDouble(ErrorProvider, RoofGradTextBox, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub RoofHeightTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RoofHeightTextBox.Validating
        ErrorProvider.Clear()
        If Not CheckTextBoxInteger(ErrorProvider, RoofHeightTextBox, "Az értéknek pozitív egész számnak kell lennie") Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Converts degrees to percent as 100*tan(deg*pi/180), e.g. 45 degrees gives 100.
    ''' </summary>
    Private Sub RoofGradTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RoofGradTextBox.TextChanged
        Try
            ' -1 stays when the percent box does not parse, which forces it to be rewritten.
            Dim oldValue As Double = -1
            Try
                oldValue = RoofGradRadTextBox.Text
                ' A negative percent is compared by its magnitude.
                If oldValue < 0 Then
                    oldValue *= -1
                End If
            Catch ex As Exception
            End Try

            ' The percent box is rewritten only when it differs by more than 1 percent relative,
            ' which stops the two slope handlers from updating each other forever.
            If oldValue < 0 OrElse (Math.Abs(oldValue - (100.0 * Math.Tan((CDbl(RoofGradTextBox.Text) * Math.PI) / 180.0))) / oldValue) > 0.01 Then
                RoofGradRadTextBox.Text = Math.Round(100.0 * Math.Tan((CDbl(RoofGradTextBox.Text) * Math.PI) / 180.0), 3)
            End If
        Catch ex As Exception
            ' Degree text that cannot be converted clears the percent box.
            RoofGradRadTextBox.Text = ""
        End Try

    End Sub

    Private Sub RoofGradRadTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RoofGradRadTextBox.TextChanged
        Try
            'ARCTG in radian: Math.Atan 
            'ra in degres = rad * 180/pi 
            If (RoofGradTextBox.Text <> CStr(Math.Round(Math.Atan(CDbl(RoofGradRadTextBox.Text) / 100.0) * 180.0 / Math.PI, 3))) Then
                RoofGradTextBox.Text = System.Math.Round(System.Math.Atan(CDbl(RoofGradRadTextBox.Text) / 100.0) * 180.0 / Math.PI, 3)
            End If

        Catch ex As Exception
            ' Percent text that cannot be converted clears the degree box.
            RoofGradTextBox.Text = ""
        End Try
    End Sub

    Private Sub ComboBox_RoofType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_RoofType.SelectedIndexChanged
        Try
            ''automatic set roof coefficient
            Dim t As Table = DatabaseManager.Instance.GetTable("runoffcoefficients")
            ' Finds the table row whose id matches the selected item and copies its "param" column
            ' into the runoff box; any failure leaves the runoff unchanged.
            Dim index As Table.Index = t.GetIndex("id", "id")
            index.SetFilter(GetComboValueInt(ComboBox_RoofType))
            If index.FilterDataSet.RecordCount > 0 Then
                RunoffTextBox.Text = CStr(index.FilterDataSet.Fields.FieldByNameLang("param").Value)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RoofGradRadTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RoofGradRadTextBox.Validating
        ErrorProvider.Clear()
        If RoofGradRadTextBox.Text <> "" Then
            If Not CheckTextBoxDouble(ErrorProvider, RoofGradRadTextBox, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub RoofForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only an OK close is validated; any other close keeps the previous defaults.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ''ellenorzi, hogy jol van e kitoltve.
        ErrorProvider.Clear()
        ' Runs every Validating handler; a single failure keeps the form open.
        If Not Me.ValidateChildren() Then e.Cancel = True

        If Not e.Cancel Then
            'Scope the defaults on fiels valid (saved) only 
            m_SaveRoofFontSize = FontSize
            m_SaveRoofHeight = RoofHeight
            m_SaveRoofType = RoofType
            m_SaveRunoff = Runoff
            m_SaveRoofGradRad = RoofGradRad
            m_SaveRoofPlusRain = RoofPlusRain
            m_SaveFictive = Fictive

            ' A non-fictive roof stores zero area and quantity, while the previous
            ' area-or-quantity choice is kept.
            If (Fictive) Then
                m_SaveArea = Area
                m_SaveWaterQty = WaterQty
                m_SaveIsFictiveArea = RadioButton_Area.Checked
            Else
                m_SaveArea = 0
                m_SaveWaterQty = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' For a fictive roof exactly one of the two boxes is enabled, matching the checked radio
    ''' button; otherwise both are disabled.
    ''' </summary>
    Private Sub CorrectFictive()
        TextBox_Waterqty.Enabled = RadioButton_Qty.Checked And Fictive
        AreaTextBox.Enabled = RadioButton_Area.Checked And Fictive
    End Sub

    Private Sub FictiveCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles FictiveCheckBox.CheckedChanged
        CorrectFictive()
    End Sub

    Private Sub AreaTextBox_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles AreaTextBox.Validating
        ErrorProvider.Clear()
        ' Checked only when the box is in use, so leftover text in an unused box does not block
        ' closing.
        If Fictive AndAlso IsAreaSelected AndAlso Not CheckTextBoxDouble(ErrorProvider, AreaTextBox, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
            e.Cancel = True
        End If
    End Sub

    Public Sub SetRadioBox(ByVal isArea As Boolean)
        ' Sets both buttons explicitly, and each change runs CorrectFictive through checkChange.
        RadioButton_Area.Checked = isArea
        RadioButton_Qty.Checked = Not isArea
    End Sub

    Private Sub RoofPlusRainTextBox_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles RoofPlusRainTextBox.Validating
        ErrorProvider.Clear()
        ' The False argument goes with the message that also accepts zero, unlike the font size
        ' check that passes True.
        If Not CheckTextBoxInteger(ErrorProvider, RoofPlusRainTextBox, "Az értéknek pozitív egésznek vagy nullának kell lennie", False) Then
            e.Cancel = True
        End If
    End Sub

    Public Sub New()
        InitializeComponent()

    End Sub

    Private Sub TextBox_Waterqty_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles TextBox_Waterqty.Validating
        ' Mirrors the area check: validated only for a fictive roof in water quantity mode.
        If Fictive AndAlso Not IsAreaSelected AndAlso Not CheckTextBoxDouble(ErrorProvider, TextBox_Waterqty, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by both radio buttons so that either change updates which box is enabled.
    ''' </summary>
    Private Sub checkChange(sender As System.Object, e As System.EventArgs) Handles RadioButton_Qty.CheckedChanged, RadioButton_Area.CheckedChanged
        CorrectFictive()
    End Sub
End Class
