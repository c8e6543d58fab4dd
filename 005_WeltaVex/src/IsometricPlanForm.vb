' A dialog that gathers settings for an isometric plan: six whole-number values for vertical and
' horizontal length ranges, a drawing unit, a symbol multiplier, a size value and three block
' display switches. Initialize fills the boxes with defaults and then overlays values stored in
' Database.UserSettings under Table. InitializeNoTransform instead pins the six range values to 1
' and sets m_IsGround. The Validating handlers reject empty or malformed text. Closing with OK
' validates again and writes the values back, leaving out the six range values in ground mode.
' Callers read the parsed values through the read-only properties.
Option Compare Text

Public Class IsometricPlanForm

    ''' <summary>
    ''' Used as the settings group for every UserSettings Get and Set here, so stored values are
    ''' shared with any other code that uses the same name.
    ''' </summary>
    Public Const Table As String = "IsometricPlanForm"

    ''' <summary>
    ''' Each numeric property parses the box text each time it is read, so an empty or non-numeric
    ''' box throws a FormatException; read them only after the dialog closed with OK.
    ''' </summary>
    Public ReadOnly Property VertGT3() As Integer
        Get
            Return Convert.ToInt32(VertGT3TextBox.Text)
        End Get
    End Property

    Public ReadOnly Property Vert3LTE() As Integer
        Get
            Return Convert.ToInt32(Vert3LTETextBox.Text)
        End Get
    End Property

    Public ReadOnly Property HorizGT3() As Integer
        Get
            Return Convert.ToInt32(HorizGT3TextBox.Text)
        End Get
    End Property

    Public ReadOnly Property HorizGT15LTE3() As Integer
        Get
            Return Convert.ToInt32(HorizGT15LTE3TextBox.Text)
        End Get
    End Property

    Public ReadOnly Property HorizGT07LTE15() As Integer
        Get
            Return Convert.ToInt32(HorizGT07LTE15TextBox.Text)
        End Get
    End Property

    Public ReadOnly Property HorizLTE07() As Integer
        Get
            Return Convert.ToInt32(HorizLTE07TextBox.Text)
        End Get
    End Property

    Public ReadOnly Property Unit() As Integer
        Get
            Return Convert.ToInt32(UnitTextBox.Text)
        End Get
    End Property

    Public ReadOnly Property GetLSize() As Double
        Get
            Return Convert.ToDouble(TextBox_LSize.Text)
        End Get
    End Property

    Public ReadOnly Property BlockMult() As Double
        Get
            Return Convert.ToDouble(BlockMultTextBox.Text)
        End Get
    End Property

    Public ReadOnly Property Tighten() As Boolean
        Get
            Return TightenCheckBox.Checked
        End Get
    End Property

    Public ReadOnly Property VertHori() As Boolean
        Get
            Return VertHoriCheckBox.Checked
        End Get
    End Property

    Public ReadOnly Property HoriHori() As Boolean
        Get
            Return HoriHoriCheckBox.Checked
        End Get
    End Property

    Public Sub Initialize()

        ' Defaults go in first, so any setting that is missing or stored with the wrong type keeps
        ' its default value.
        SetDefaults()

        Dim o As Object
        o = Database.UserSettings.Get("VertGT3TextBox", Table)
        ' Only a stored Integer is accepted; a stored Double or String leaves the default "3" in
        ' place.
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then VertGT3TextBox.Text = CInt(o).ToString
        o = Database.UserSettings.Get("Vert3LTETextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then Vert3LTETextBox.Text = CInt(o).ToString
        o = Database.UserSettings.Get("HorizGT3TextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then HorizGT3TextBox.Text = CInt(o).ToString
        o = Database.UserSettings.Get("HorizGT15LTE3TextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then HorizGT15LTE3TextBox.Text = CInt(o).ToString
        o = Database.UserSettings.Get("HorizGT07LTE15TextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then HorizGT07LTE15TextBox.Text = CInt(o).ToString
        o = Database.UserSettings.Get("HorizLTE07TextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then HorizLTE07TextBox.Text = CInt(o).ToString

        o = Database.UserSettings.Get("UnitTextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Integer) Then UnitTextBox.Text = CInt(o).ToString
        o = Database.UserSettings.Get("BlockMultTextBox", Table)
        ' Double-typed settings need a stored Double, which matches what FormClosing saves through
        ' BlockMult and GetLSize.
        If (o IsNot Nothing) And (TypeOf (o) Is Double) Then BlockMultTextBox.Text = CDbl(o).ToString
        o = Database.UserSettings.Get("LSizeTextBox", Table)
        If (o IsNot Nothing) And (TypeOf (o) Is Double) Then TextBox_LSize.Text = CDbl(o).ToString

        o = Database.UserSettings.Get("TightenCheckBox", Table)
        ' Unlike the text boxes, a stored value of a non-Boolean type unchecks the box rather than
        ' keeping the default True.
        If o IsNot Nothing Then TightenCheckBox.Checked = CBool(If(o.GetType Is GetType(Boolean), CBool(o), 0))
        o = Database.UserSettings.Get("VertHoriCheckBox", Table)
        If o IsNot Nothing Then VertHoriCheckBox.Checked = CBool(If(o.GetType Is GetType(Boolean), CBool(o), 0))
        o = Database.UserSettings.Get("HoriHoriCheckBox", Table)
        If o IsNot Nothing Then HoriHoriCheckBox.Checked = CBool(If(o.GetType Is GetType(Boolean), CBool(o), 0))

    End Sub

    ''' <summary>
    ''' Set only by InitializeNoTransform; FormClosing checks it so the fixed 1s in the disabled
    ''' boxes never overwrite the stored range values.
    ''' </summary>
    Private m_IsGround As Boolean = False

    ''' <summary>
    ''' Does not read stored settings: the unit becomes 1000 rather than the default 100, and the
    ''' size becomes 1.
    ''' </summary>
    Public Sub InitializeNoTransform()
        VertGT3TextBox.Text = "1" : VertGT3TextBox.Enabled = False
        Vert3LTETextBox.Text = "1" : Vert3LTETextBox.Enabled = False
        HorizGT3TextBox.Text = "1" : HorizGT3TextBox.Enabled = False
        HorizGT15LTE3TextBox.Text = "1" : HorizGT15LTE3TextBox.Enabled = False
        HorizGT07LTE15TextBox.Text = "1" : HorizGT07LTE15TextBox.Enabled = False
        HorizLTE07TextBox.Text = "1" : HorizLTE07TextBox.Enabled = False

        UnitTextBox.Text = "1000"
        BlockMultTextBox.Text = "1"
        TextBox_LSize.Text = "1"
        TightenCheckBox.Checked = True
        VertHoriCheckBox.Checked = True
        HoriHoriCheckBox.Checked = True

        m_IsGround = True
    End Sub

    ''' <summary>
    ''' Captions are assigned at load time, overriding whatever text the designer set.
    ''' </summary>
    Private Sub IsometricPlanForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Izometria"
        VerticalGroupBox.Text = "Függőleges"
        VertGT3Label.Text = "> 3 m"
        VertLTE3Label.Text = "<= 3 m"
        HorizontalGroupBox.Text = "Vízszintes"
        HorizGT3Label.Text = "> 3 m"
        HorizGT15LTE3Label.Text = "1,5 m < és <= 3 m"
        HorizGT07LTE15Label.Text = "0,7 m < és <= 1,5 m"
        HorizLTE07Label.Text = "<= 0,7 m"
        UnitLabel.Text = "Rajzi egység [1/1000 mm]"
        BlockMultLabel.Text = "Szimbólum szorzó"
        BlockGroupBox.Text = "Megjelenítendő blokkok"
        TightenCheckBox.Text = "Szűkítő"
        VertHoriCheckBox.Text = "Függőleges-vízszintes iránytörés"
        HoriHoriCheckBox.Text = "Vízszintes-vízszintes iránytörés"
        OKBtn.Text = "OK"
        CancelBtn.Text = "Mégsem"
        DefaultBtn.Text = "Alapértelmezés"

    End Sub

    ''' <summary>
    ''' Restores the default values in the boxes only; nothing is saved until an OK close. In ground
    ''' mode this also replaces the disabled boxes' 1s, though m_IsGround still keeps those values
    ''' from being saved.
    ''' </summary>
    Private Sub DefaultBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultBtn.Click
        SetDefaults()
    End Sub

    Private Sub SetDefaults()

        VertGT3TextBox.Text = "3"
        Vert3LTETextBox.Text = "4"
        HorizGT3TextBox.Text = "2"
        HorizGT15LTE3TextBox.Text = "3"
        HorizGT07LTE15TextBox.Text = "4"
        HorizLTE07TextBox.Text = "5"
        UnitTextBox.Text = "100"
        BlockMultTextBox.Text = "1"
        TextBox_LSize.Text = "5"
        TightenCheckBox.Checked = True
        VertHoriCheckBox.Checked = True
        HoriHoriCheckBox.Checked = True

    End Sub

    ''' <summary>
    ''' Cancelling the CancelEventArgs keeps focus on the failing control, or keeps the form-level
    ''' validation from passing.
    ''' </summary>
    Private Sub SetError(ByVal c As Control, ByRef e As System.ComponentModel.CancelEventArgs)
        ErrorProvider.SetError(c, "Kérem, adja meg az értéket!")
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Checks boxes in a fixed order and stops at the first empty one, so only one error marker
    ''' shows at a time.
    ''' </summary>
    Private Sub IsometricPlanForm_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ErrorProvider.Clear()
        If VertGT3TextBox.Text = "" Then SetError(VertGT3TextBox, e) : Exit Sub
        If Vert3LTETextBox.Text = "" Then SetError(Vert3LTETextBox, e) : Exit Sub
        If HorizGT3TextBox.Text = "" Then SetError(HorizGT3TextBox, e) : Exit Sub
        If HorizGT15LTE3TextBox.Text = "" Then SetError(HorizGT15LTE3TextBox, e) : Exit Sub
        If HorizGT07LTE15TextBox.Text = "" Then SetError(HorizGT07LTE15TextBox, e) : Exit Sub
        If HorizLTE07TextBox.Text = "" Then SetError(HorizLTE07TextBox, e) : Exit Sub
        If UnitTextBox.Text = "" Then SetError(UnitTextBox, e) : Exit Sub
        If BlockMultTextBox.Text = "" Then SetError(BlockMultTextBox, e) : Exit Sub
        If TextBox_LSize.Text = "" Then SetError(TextBox_LSize, e) : Exit Sub
    End Sub

    ''' <summary>
    ''' One handler serves all nine boxes. For BlockMultTextBox it supplies only the empty check,
    ''' because its number check is in BlockMultTextBox_Validating.
    ''' </summary>
    Private Sub TextBoxValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_LSize.Validating, BlockMultTextBox.Validating, VertGT3TextBox.Validating, Vert3LTETextBox.Validating, HorizGT3TextBox.Validating, HorizGT15LTE3TextBox.Validating, HorizGT07LTE15TextBox.Validating, HorizLTE07TextBox.Validating, UnitTextBox.Validating
        ' Clear removes the markers on every control, not just the sender's.
        ErrorProvider.Clear()
        Dim TB As TextBox
        TB = TryCast(sender, TextBox)
        If TB Is Nothing Then Exit Sub
        If TB.Text <> "" Then
            ' BlockMultTextBox is checked as a Double by BlockMultTextBox_Validating and
            ' TextBox_LSize as a Double here; the other boxes take whole numbers.
            If TB Is BlockMultTextBox Then Exit Sub
            ' The size value must parse as a positive Double, e.g. "2,5" or "2.5" depending on
            ' culture.
            If TB Is TextBox_LSize Then
                If Not FormSupport.CheckTextBoxDouble(ErrorProvider, TB, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
                    e.Cancel = True
                End If
                Exit Sub
            End If
            ' The six range values and the unit must be positive whole numbers.
            If Not FormSupport.CheckTextBoxInteger(ErrorProvider, TB, "Az értéknek pozitív egész számnak kell lennie", True) Then
                e.Cancel = True
                Exit Sub
            End If
        Else
            ' Empty text marks the box and cancels, so focus cannot leave a blank box.
            If TB.Text = "" Then SetError(TB, e) : Exit Sub
        End If
    End Sub

    Private Sub IsometricPlanForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Cancel or the window's close button skips both validation and saving.
        If (DialogResult <> Windows.Forms.DialogResult.OK) Then Exit Sub
        ' ValidateChildren runs every box's Validating handler again, so an empty or rejected field
        ' keeps the dialog open instead of saving partial input.
        If (Not Me.ValidateChildren()) Then e.Cancel = True : Exit Sub

        ' These settings are saved in both normal and ground mode. The keys match those Initialize
        ' reads, and the value types match its TypeOf checks.
        Database.UserSettings.Set("UnitTextBox", Unit, Table)
        Database.UserSettings.Set("BlockMultTextBox", BlockMult, Table)

        Database.UserSettings.Set("TightenCheckBox", Tighten, Table)
        Database.UserSettings.Set("VertHoriCheckBox", VertHori, Table)
        Database.UserSettings.Set("HoriHoriCheckBox", HoriHori, Table)
        Database.UserSettings.Set("LSizeTextBox", GetLSize, Table)

        ' In ground mode the range boxes hold fixed 1s, so the stored range values are left
        ' untouched.
        If m_IsGround Then Exit Sub

        Database.UserSettings.Set("VertGT3TextBox", VertGT3, Table)
        Database.UserSettings.Set("Vert3LTETextBox", Vert3LTE, Table)
        Database.UserSettings.Set("HorizGT3TextBox", HorizGT3, Table)
        Database.UserSettings.Set("HorizGT15LTE3TextBox", HorizGT15LTE3, Table)
        Database.UserSettings.Set("HorizGT07LTE15TextBox", HorizGT07LTE15, Table)
        Database.UserSettings.Set("HorizLTE07TextBox", HorizLTE07, Table)

    End Sub

    ''' <summary>
    ''' Empty text is not reported here; the shared TextBoxValidating handler catches it.
    ''' </summary>
    Private Sub BlockMultTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BlockMultTextBox.Validating
        ErrorProvider.Clear()
        If BlockMultTextBox.Text <> "" Then
            If Not FormSupport.CheckTextBoxDouble(ErrorProvider, BlockMultTextBox, "Az értéknek pozitív számnak kell lennie", True, 0.0, "") Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles Enter but has no body, so entering the group box has no effect.
    ''' </summary>
    Private Sub BlockGroupBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlockGroupBox.Enter

    End Sub

    ''' <summary>
    ''' OKBtn carries DialogResult.OK, so whether the dialog stays open is decided by the
    ''' ValidateChildren call in FormClosing, not by these early exits.
    ''' </summary>
    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        ErrorProvider.Clear()
        ' Unlike SetError, these checks only show a marker and do not cancel anything.
        If VertGT3TextBox.Text = "" Then ErrorProvider.SetError(VertGT3TextBox, "Hiányzó adat!") : Exit Sub
        If Vert3LTETextBox.Text = "" Then ErrorProvider.SetError(Vert3LTETextBox, "Hiányzó adat!") : Exit Sub
        If HorizGT3TextBox.Text = "" Then ErrorProvider.SetError(HorizGT3TextBox, "Hiányzó adat!") : Exit Sub
        If HorizGT15LTE3TextBox.Text = "" Then ErrorProvider.SetError(HorizGT15LTE3TextBox, "Hiányzó adat!") : Exit Sub
        If HorizGT07LTE15TextBox.Text = "" Then ErrorProvider.SetError(HorizGT07LTE15TextBox, "Hiányzó adat!") : Exit Sub
        If HorizLTE07TextBox.Text = "" Then ErrorProvider.SetError(HorizLTE07TextBox, "Hiányzó adat!") : Exit Sub
        If UnitTextBox.Text = "" Then ErrorProvider.SetError(UnitTextBox, "Hiányzó adat!") : Exit Sub
        If BlockMultTextBox.Text = "" Then ErrorProvider.SetError(BlockMultTextBox, "Hiányzó adat!") : Exit Sub
        If TextBox_LSize.Text = "" Then ErrorProvider.SetError(TextBox_LSize, "Hiányzó adat!") : Exit Sub
        ' Closing runs FormClosing, where validation and saving happen.
        Me.Close()
    End Sub
End Class
