' Runs a pipe settings dialog. Picking a family loads its diameters and systems from database
' tables. Picking a diameter reloads the matching elbow and tee fittings and decides whether the
' flexible option is offered, and the system choice can then override that option. Choices are
' kept per family in shared dictionaries that outlive the form: SaveSettings writes them when the
' dialog closes with OK and passes its checks, and they are read back when that family is selected
' again. Callers can call InitFamily or InitForElbowTeeSelect before the form loads to lock
' fields, then read the results through the read-only properties.
Option Compare Text

Imports System.ComponentModel

Imports WeltaVex.Database
Imports WeltaVex.Objects

Partial Public Class PipeForm
    ''' <summary>
    ''' Family accepted at the last OK close. Load selects it when no fixed family was given, so the
    ''' next dialog opens on it.
    ''' </summary>
    Public Shared SaveFamily As Integer

    ''' <summary>
    ''' Stays at the Integer default of 0 unless InitFamily is called, and Load only leaves the
    ''' family combo editable when this is -1.
    ''' </summary>
    Private m_InitFamily As Integer

    ''' <summary>
    ''' Set only by InitForElbowTeeSelect and read once in Load, so it must be set before the form
    ''' loads.
    ''' </summary>
    Private m_ElbowTeeSelect As Boolean = False
    Private m_InitSystem As Integer
    Private m_InitDiameter As String

    ''' <summary>
    ''' These per-family stores are keyed by family id and live for the whole process. The diameter
    ''' and system handlers also update SaveDiameter and SaveSystem while the form is open, not only
    ''' at OK.
    ''' </summary>
    Public Shared SaveDiameter As New Dictionary(Of Integer, String)
    Public Shared SaveFlex As New Dictionary(Of Integer, Boolean)
    Public Shared SaveFixed As New Dictionary(Of Integer, Boolean)
    Public Shared SaveDouble As New Dictionary(Of Integer, Boolean)
    Public Shared SaveElbow As New Dictionary(Of Integer, String)
    Public Shared SaveTee As New Dictionary(Of Integer, String)
    Public Shared SaveDualDrawing As New Dictionary(Of Integer, Boolean)
    Public Shared SaveDualSystem As New Dictionary(Of Integer, Integer)
    Public Shared SaveElevation As New Dictionary(Of Integer, Double)
    Public Shared SaveSystem As New Dictionary(Of Integer, Integer)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Pass -1 to let the user choose the family; any other value is selected and locked in Load.
    ''' </summary>
    Public Sub InitFamily(ByVal f As Integer)
        m_InitFamily = f
    End Sub

    ''' <summary>
    ''' Prepares a mode where only the fitting and option controls stay editable: Load selects s as
    ''' the system and d as the diameter and disables the other inputs.
    ''' </summary>
    Public Sub InitForElbowTeeSelect(ByVal s As Integer, ByVal d As String)
        m_ElbowTeeSelect = True
        m_InitDiameter = d
        m_InitSystem = s
    End Sub

    Public ReadOnly Property Family As Integer
        Get
            ' Reads the selected item's value, not the shown text, through FormSupport. The other
            ' combo properties below work the same way.
            Return FormSupport.GetComboValueInt(FamilyComboBox)
        End Get
    End Property
    Public ReadOnly Property PipeSystem As Integer
        Get
            Return FormSupport.GetComboValueInt(SystemComboBox)
        End Get
    End Property
    Public ReadOnly Property Diameter As String
        Get
            Return FormSupport.GetComboValueStr(DiameterComboBox)
        End Get
    End Property
    Public ReadOnly Property Elbow As String
        Get
            Return FormSupport.GetComboValueStr(ElbowComboBox)
        End Get
    End Property
    Public ReadOnly Property Tee As String
        Get
            Return FormSupport.GetComboValueStr(TeeComboBox)
        End Get
    End Property
    Public ReadOnly Property isFlexible As Boolean
        Get
            Return FlexCheckBox.Checked
        End Get
    End Property
    Public ReadOnly Property isFixed As Boolean
        Get
            Return FixedCheckBox.Checked
        End Get
    End Property
    Public ReadOnly Property isDouble As Boolean
        Get
            Return DoubleCheckBox.Checked
        End Get
    End Property
    Public ReadOnly Property Elevation As Double
        Get
            Dim r As Double = 0.0
            If Not ElevationTextBox.Text.Equals("") Then
                r = FormSupport.ToDouble(ElevationTextBox.Text)
            End If
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Passes the selected family to Pipe.GetTable, so it has meaning only after a family is
    ''' chosen.
    ''' </summary>
    Public ReadOnly Property Table As String
        Get
            Return Pipe.GetTable(Me.Family)
        End Get
    End Property
    Public ReadOnly Property DualDrawing() As Boolean
        Get
            Return Me.DualDrawingCheckBox.Checked
        End Get
    End Property

    Public ReadOnly Property DualSystem() As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.DualSystemComboBox)
        End Get
    End Property

    ''' <summary>
    ''' Empty text counts as 0.0, as do DualY and DualZ. CheckDualOffset relies on this, so three
    ''' blank boxes count as no offset.
    ''' </summary>
    Public ReadOnly Property DualX() As Double
        Get
            Dim r As Double = 0.0
            If Not Me.DualXTextBox.Text.Equals("") Then
                r = FormSupport.ToDouble(Me.DualXTextBox.Text)
            End If
            Return r
        End Get
    End Property

    Public ReadOnly Property DualY() As Double
        Get
            Dim r As Double = 0.0
            If Not Me.DualYTextBox.Text.Equals("") Then
                r = FormSupport.ToDouble(Me.DualYTextBox.Text)
            End If
            Return r
        End Get
    End Property

    Public ReadOnly Property DualZ() As Double
        Get
            Dim r As Double = 0.0
            If Not Me.DualZTextBox.Text.Equals("") Then
                r = FormSupport.ToDouble(Me.DualZTextBox.Text)
            End If
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Sets the captions, then fills and selects the family. Selecting it can trigger the family
    ''' handler, which fills the dependent combos before the elbow-tee mode overrides them.
    ''' </summary>
    Private Sub PipeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' nyelvi szöveg beirása
        FamilyLabel.Text = "Család:"
        DiameterLabel.Text = "Átmérő:"
        SystemLabel.Text = "Rendszer:"
        ElevationLabel.Text = "Beillesztési magasság:"
        ElbowLabel.Text = "Könyök:"
        TeeLabel.Text = "T-Idom:"
        FlexCheckBox.Text = "Hajlékony"
        DualDrawingCheckBox.Text = "Kettős rajzolás"
        DualSystemLabel.Text = "Rendszer:"
        OffsetLabel.Text = "Eltolás:"
        Text = "Cső"
        FixedCheckBox.Text = "Rögzített"
        DoubleCheckBox.Text = "Dupla"

        ' Fills the family list from the pipefamily table, with familyid as the value and family
        ' as the shown text.
        FormSupport.FillComboBox(FamilyComboBox, "pipefamily", "familyid", "family", True)
        If m_InitFamily <> -1 Then
            FamilyComboBox.Enabled = False
            FormSupport.SetComboValue(FamilyComboBox, m_InitFamily)
        Else
            FamilyComboBox.Enabled = True
            ' Restores the last family accepted with OK. On the first use this is the Integer
            ' default of 0.
            FormSupport.SetComboValue(FamilyComboBox, SaveFamily)
        End If

        If m_ElbowTeeSelect Then
            ' These are set after the family, so they land in combos that the family selection has
            ' already refilled, and then they are locked.
            FormSupport.SetComboValue(DiameterComboBox, m_InitDiameter)
            FormSupport.SetComboValue(SystemComboBox, m_InitSystem)
            FamilyComboBox.Enabled = False
            DiameterComboBox.Enabled = False
            SystemComboBox.Enabled = False
            ElevationTextBox.Enabled = False
            DualDrawingCheckBox.Enabled = False
            DualSystemComboBox.Enabled = False
            DualXTextBox.Enabled = False
            DualYTextBox.Enabled = False
            DualZTextBox.Enabled = False
        End If

        OKBtn.Text = "OK"
        CancelBtn.Text = "Mégsem"

        ' Runs last, so the Enabled state of the four dual controls follows the dual-drawing check
        ' box, whatever the block above set.
        UpdateDual()
    End Sub

    ''' <summary>
    ''' An empty box is allowed and reads as 0.0. Only non-numeric text cancels, which keeps focus
    ''' in the box until the text is fixed.
    ''' </summary>
    Private Sub ElevationTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ElevationTextBox.Validating
        If Not ElevationTextBox.Text.Equals("") Then
            If Not FormSupport.CheckFloat(ElevationTextBox.Text, False) Then
                e.Cancel = True
                ErrorProvider.SetError(ElevationTextBox, "Az értéknek számnak kell lennie")
                Exit Sub
            End If
        End If
        ErrorProvider.Clear()
    End Sub

    ''' <summary>
    ''' Returns True when there is a problem, the same way the FormClosing OrElse chain treats a
    ''' True result as a reason to cancel. For example, X blank, Y "0" and Z blank give 0, 0 and 0,
    ''' so it reports an error.
    ''' </summary>
    Private Function CheckDualOffset() As Boolean
        If Me.DualX = 0.0 And Me.DualY = 0.0 And Me.DualZ = 0.0 Then
            DualXTextBox.Select()
            ErrorProvider.SetError(DualXTextBox, "Az eltolást meg kell adni!")
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Called only from FormClosing after the checks pass, so every value written here comes from a
    ''' completed dialog.
    ''' </summary>
    Private Sub SaveSettings()
        SaveFamily = Me.Family

        ' SaveDiameter can already hold this family because the diameter handler writes it, and in
        ' that case the else branch overwrites the entries by key instead of adding them.
        If Not SaveDiameter.ContainsKey(SaveFamily) Then
            SaveDiameter.Add(SaveFamily, Me.Diameter)
            SaveDouble.Add(SaveFamily, Me.isDouble)
            SaveDualDrawing.Add(SaveFamily, Me.DualDrawingCheckBox.Checked)
            ' The elbow is stored by its shown text, not its value, and LoadSettings and the
            ' diameter handler restore it by assigning Text.
            SaveElbow.Add(SaveFamily, Me.ElbowComboBox.Text)
            SaveElevation.Add(SaveFamily, Me.Elevation)
            SaveFixed.Add(SaveFamily, Me.isFixed)
            SaveFlex.Add(SaveFamily, Me.isFlexible)
            SaveSystem.Add(SaveFamily, Me.PipeSystem)
            SaveTee.Add(SaveFamily, Me.Tee)

        Else
            SaveDiameter(SaveFamily) = Me.Diameter
            SaveDouble(SaveFamily) = Me.isDouble
            SaveDualDrawing(SaveFamily) = Me.DualDrawingCheckBox.Checked
            SaveElbow(SaveFamily) = Me.ElbowComboBox.Text
            SaveElevation(SaveFamily) = Me.Elevation
            SaveFixed(SaveFamily) = Me.isFixed
            SaveFlex(SaveFamily) = Me.isFlexible
            SaveSystem(SaveFamily) = Me.PipeSystem
            SaveTee(SaveFamily) = Me.Tee
        End If
        ' Assigning through the indexer adds a missing key or replaces an existing one, so neither
        ' branch above is needed for this entry.
        SaveDualSystem(SaveFamily) = Me.DualSystem
    End Sub

    ''' <summary>
    ''' Checks run only on an OK close. Cancel or the window close box skips both the checks and
    ''' saving.
    ''' </summary>
    Private Sub PipeForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ErrorProvider.Clear()

            ' OrElse stops at the first check that reports a problem, so only one error marker
            ' shows at a time. The dual system and offset are checked only when dual drawing is
            ' on.
            If FormSupport.CheckComboBox(ErrorProvider, FamilyComboBox, "Kérem, adja meg a családot!") OrElse _
                FormSupport.CheckComboBox(ErrorProvider, DiameterComboBox, "Kérem, adja meg az átmérőt!") OrElse _
                FormSupport.CheckComboBox(ErrorProvider, SystemComboBox, "Kérem, adja meg a rendszert!") OrElse _
                (Me.DualDrawing AndAlso (FormSupport.CheckComboBox(ErrorProvider, DualSystemComboBox, "Kérem, adja meg a rendszert!") OrElse CheckDualOffset())) Then
                e.Cancel = True
                Exit Sub
            End If

            ' Reached only when nothing above cancelled, so a dialog that is still showing errors
            ' saves nothing.
            SaveSettings()
        End If
    End Sub

    Private Sub LoadSettings()
        ' Presence in SaveElbow stands for a full saved set. SaveSettings always writes all ten
        ' dictionaries together, so the other lookups below read without ContainsKey.
        If SaveElbow.ContainsKey(Me.Family) Then
            FormSupport.SetComboValue(DiameterComboBox, SaveDiameter(Me.Family))
            DoubleCheckBox.Checked = SaveDouble(Me.Family)
            DualDrawingCheckBox.Checked = SaveDualDrawing(Me.Family)
            ElbowComboBox.Text = SaveElbow(Me.Family)
            ElevationTextBox.Text = SaveElevation(Me.Family).ToString
            FixedCheckBox.Checked = SaveFixed(Me.Family)
            FlexCheckBox.Checked = SaveFlex(Me.Family)
            FormSupport.SetComboValue(SystemComboBox, SaveSystem(Me.Family))
            FormSupport.SetComboValue(TeeComboBox, SaveTee(Me.Family))
        Else
            DoubleCheckBox.Checked = False
            DualDrawingCheckBox.Checked = False
            FixedCheckBox.Checked = False
            FlexCheckBox.Checked = False
            ElevationTextBox.Text = "0.0"
        End If
        ' Runs again because restoring the values above can change which flex state the current
        ' system allows.
        CheckSystemSettings()
    End Sub

    ''' <summary>
    ''' The dependent lists are cleared first so that no value from the previous family stays
    ''' selectable, even when the family is deselected.
    ''' </summary>
    Private Sub FamilyComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FamilyComboBox.SelectedIndexChanged
        DiameterComboBox.Items.Clear()
        SystemComboBox.Items.Clear()
        DualSystemComboBox.Items.Clear()

        If FamilyComboBox.SelectedIndex <> -1 Then
            Dim iiDiameter, iiSystem As Table.Index

            ' Diameters come from the pipefamily_diameter rows filtered to the selected family id.
            Dim tDiameter As Table = DatabaseManager.Instance("pipefamily_diameter")
            iiDiameter = tDiameter.GetIndex("familyid", "familyid")
            iiDiameter.SetFilter(FormSupport.GetComboValue(FamilyComboBox))
            FormSupport.FillComboBox(DiameterComboBox, iiDiameter.FilterDataSet, "diameter", Nothing, "", False, "", "", Nothing, "", False)

            Dim diaValue As String = Nothing
            ' This is keyed by the family just selected. LoadSettings afterwards restores by the
            ' same family.
            If SaveDiameter.ContainsKey(Me.Family) Then diaValue = SaveDiameter(Me.Family)
            ' With no saved diameter this passes Nothing, which leaves no diameter chosen.
            FormSupport.SetComboValue(DiameterComboBox, diaValue)

            Dim tSystem As Table = DatabaseManager.Instance("pipefamily_system")
            iiSystem = tSystem.GetIndex("familyid", "familyid")
            iiSystem.SetFilter(FormSupport.GetComboValue(FamilyComboBox))
            ' Systems use systemid as the value and system as the shown text. If nothing was
            ' saved, the value 0 is requested.
            FormSupport.FillComboBox(SystemComboBox, iiSystem.FilterDataSet, "systemid", "system", "", True)
            Dim SystemValue As Integer = 0
            If SaveSystem.ContainsKey(Me.Family) Then SystemValue = SaveSystem(Me.Family)
            FormSupport.SetComboValue(SystemComboBox, SystemValue)

            ' The dual system list reuses the same filtered systems, so it offers exactly the
            ' choices of the main system list.
            FormSupport.FillComboBox(DualSystemComboBox, iiSystem.FilterDataSet, "systemid", "system", "", True)
            Dim DualSystemValue As Integer = 0
            If SaveDualSystem.ContainsKey(Me.Family) Then DualSystemValue = SaveDualSystem(Me.Family)
            FormSupport.SetComboValue(DualSystemComboBox, DualSystemValue)

            ' Called last, after the lists are filled, so the saved values it restores have items
            ' to match.
            LoadSettings()
        End If
    End Sub

    ''' <summary>
    ''' Picks the elbow type that fits the new family and diameter and has the given angle and
    ''' material. An angle of 0 means no elbow was read, so the selection is cleared.
    ''' </summary>
    Private Sub SetElbowToAngle(ByVal angle As Double, ByVal material As Integer)
        If angle = 0 Then
            FormSupport.SetComboValue(ElbowComboBox, Nothing)
            Exit Sub
        End If
        Dim elcobindex As Table.Index
        Dim tableElbow As Table = DatabaseManager.Instance("elbow")
        ' Looks up rows through the newElbow index on family, diameter0, angle and material, and
        ' selects the typeid of the first match.
        elcobindex = tableElbow.GetIndex("newElbow", New String() {"family", "diameter0", "angle", "material"})
        elcobindex.SetFilter(FormSupport.GetComboValue(FamilyComboBox), FormSupport.GetComboValue(DiameterComboBox), angle, material)
        If elcobindex.FilterDataSet.RecordCount > 0 Then
            With elcobindex.FilterDataSet
                .First()
                FormSupport.SetComboValue(ElbowComboBox, .Fields.FieldByName("typeid").Value)
            End With
        Else
            FormSupport.SetComboValue(ElbowComboBox, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Works like SetElbowToAngle but on the tee table. It also uses an index named newElbow on the
    ''' same four columns.
    ''' </summary>
    Private Sub SetTeeToAngle(ByVal angle As Double, ByVal material As Integer)
        If angle = 0 Then
            FormSupport.SetComboValue(TeeComboBox, Nothing)
            Exit Sub
        End If
        Dim teeindex As Table.Index
        Dim tableTee As Table = DatabaseManager.Instance("tee")
        teeindex = tableTee.GetIndex("newElbow", New String() {"family", "diameter0", "angle", "material"})
        teeindex.SetFilter(FormSupport.GetComboValue(FamilyComboBox), FormSupport.GetComboValue(DiameterComboBox), angle, material)
        If teeindex.FilterDataSet.RecordCount > 0 Then
            With teeindex.FilterDataSet
                .First()
                FormSupport.SetComboValue(TeeComboBox, .Fields.FieldByName("typeid").Value)
            End With
        Else
            FormSupport.SetComboValue(TeeComboBox, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the fittings consistent with the new diameter: it records the choice, resets the flex,
    ''' fixed and double options, and reselects an elbow and a tee with the same angle and material
    ''' as the old ones.
    ''' </summary>
    Private Sub DiameterComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiameterComboBox.SelectedIndexChanged
        If DiameterComboBox.SelectedItem IsNot Nothing Then
            Dim tElbowIndex As Table.Index
            Dim elcobangle As Double
            Dim elcobmaterial As Integer

            ' Adds the key first because the dictionary indexer cannot be used on a missing key
            ' within the same statement's lookup pattern used here; the value is the selected
            ' item's Id.
            If Not SaveDiameter.ContainsKey(FormSupport.GetComboValue(FamilyComboBox)) Then SaveDiameter.Add(FormSupport.GetComboValue(FamilyComboBox), Nothing)
            SaveDiameter(FormSupport.GetComboValue(FamilyComboBox)) = CType(DiameterComboBox.SelectedItem, ComboItem).Id

            ' flexibilis beiteni vagy sem?
            Dim tPipeDiam As Table = DatabaseManager.Instance("pipefamily_diameter")
            ' The flex column of the matching pipefamily_diameter row decides whether the flexible
            ' option is offered. If there is no row, it is not offered.
            tElbowIndex = tPipeDiam.GetIndex("familyid_diameter", New String() {"familyid", "diameter"})
            tElbowIndex.SetFilter(FormSupport.GetComboValue(FamilyComboBox), FormSupport.GetComboValue(DiameterComboBox))
            If tElbowIndex.FilterDataSet.RecordCount > 0 Then
                tElbowIndex.FilterDataSet.First()
                FlexCheckBox.Enabled = CType(tElbowIndex.FilterDataSet.Fields.FieldByName("flex").Value, Boolean)
            Else
                FlexCheckBox.Enabled = False
            End If
            If FlexCheckBox.Enabled = False Then
                FlexCheckBox.Checked = False
            ElseIf SaveFlex.ContainsKey(Me.Family) Then
                FlexCheckBox.Checked = SaveFlex(Me.Family)
            Else
                FlexCheckBox.Checked = False
            End If
            ' SaveFixed and SaveDouble are only written together in SaveSettings, so a key in one
            ' means the key is in the other.
            If SaveFixed.ContainsKey(Me.Family) Then
                FixedCheckBox.Checked = SaveFixed(Me.Family)
                DoubleCheckBox.Checked = SaveDouble(Me.Family)
            Else
                FixedCheckBox.Checked = False
                DoubleCheckBox.Checked = False
            End If

            ' An empty elbow means there is no current type to match. The saved values are
            ' restored instead of searching by angle and material.
            Dim fixedNoTypeElbow As Boolean = Me.Elbow.Equals("")
            If Not fixedNoTypeElbow Then
                ' elbow
                Dim tableElbow As Table = DatabaseManager.Instance("elbow")

                If Not tableElbow Is Nothing Then
                    ' Reads the angle and material of the elbow currently chosen, before the list
                    ' is cleared below and that choice is lost.
                    tElbowIndex = tableElbow.GetIndex("id", New String() {"typeid"})
                    tElbowIndex.SetFilter(Me.Elbow)
                    tElbowIndex.FilterDataSet.First()
                    elcobangle = tElbowIndex.FilterDataSet.Fields.FieldByName("angle").Value
                    elcobmaterial = tElbowIndex.FilterDataSet.Fields.FieldByName("Material").Value
                End If
            End If
            ElbowComboBox.Items.Clear()

            ' könyök default beállítása
            Dim tablePipeElbow As Table = DatabaseManager.Instance("pipeelbow")
            If Not tablePipeElbow Is Nothing Then
                tElbowIndex = tablePipeElbow.GetIndex("family_diameter", New String() {"family", "diameter"})
                tElbowIndex.SetFilter(FormSupport.GetComboValue(FamilyComboBox), FormSupport.GetComboValue(DiameterComboBox))
                ' Refills the elbows allowed for this family and diameter from the pipeelbow
                ' table.
                FormSupport.FillComboBox(ElbowComboBox, tElbowIndex.FilterDataSet, "elbow", Nothing, "name", True, "Elbow", "", Nothing, "", True)
            End If

            If fixedNoTypeElbow Then
                If SaveElbow.ContainsKey(Me.Family) Then
                    ElbowComboBox.Text = SaveElbow(Me.Family)
                    ' If the saved text no longer matches an item in the new list, the selection
                    ' is cleared instead of leaving unmatched text.
                    If ElbowComboBox.SelectedIndex < 0 Then FormSupport.SetComboValue(ElbowComboBox, Nothing)
                Else
                    FormSupport.SetComboValue(ElbowComboBox, Nothing)
                End If
            Else
                SetElbowToAngle(elcobangle, elcobmaterial)
            End If

            ' Follows the same pattern as the elbow above. This branch is taken only when an elbow
            ' was set, and the tee's angle and material replace the elbow's values read earlier.
            If Not fixedNoTypeElbow Then
                ' tee
                Dim tableTee As Table = DatabaseManager.Instance("tee")

                If Not tableTee Is Nothing Then
                    tElbowIndex = tableTee.GetIndex("id", New String() {"typeid"})
                    tElbowIndex.SetFilter(Me.Tee)
                    tElbowIndex.FilterDataSet.First()
                    elcobangle = tElbowIndex.FilterDataSet.Fields.FieldByName("angle").Value
                    elcobmaterial = tElbowIndex.FilterDataSet.Fields.FieldByName("Material").Value
                End If
            End If
            TeeComboBox.Items.Clear()

            ' T-idom default beállítása
            Dim tablePipeTee As Table = DatabaseManager.Instance("pipetee")
            If Not tablePipeTee Is Nothing Then
                tElbowIndex = tablePipeTee.GetIndex("family_diameter", New String() {"family", "diameter"})
                tElbowIndex.SetFilter(FormSupport.GetComboValue(FamilyComboBox), FormSupport.GetComboValue(DiameterComboBox))
                FormSupport.FillComboBox(TeeComboBox, tElbowIndex.FilterDataSet, "tee", Nothing, "name", True, "Tee", "", Nothing, "", True)
            End If

            If fixedNoTypeElbow Then
                If SaveTee.ContainsKey(Me.Family) Then
                    FormSupport.SetComboValue(TeeComboBox, SaveTee(Me.Family))
                Else
                    FormSupport.SetComboValue(TeeComboBox, Nothing)
                End If
            Else
                SetTeeToAngle(elcobangle, elcobmaterial)
            End If
        End If
        CheckSystemSettings()
    End Sub

    Private Sub SystemComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemComboBox.SelectedIndexChanged
        CheckSystemSettings()
    End Sub

    ''' <summary>
    ''' Records the system and sets the flex box from the waterpipe row for the current family and
    ''' diameter. Both the system and diameter handlers call this, as does LoadSettings.
    ''' </summary>
    Private Sub CheckSystemSettings()
        If SystemComboBox.SelectedItem IsNot Nothing Then
            Dim system As Integer = CType(SystemComboBox.SelectedItem, ComboItem).Id

            ' The key is added first and then set by index, keyed on the family combo value.
            If Not SaveSystem.ContainsKey(FormSupport.GetComboValue(FamilyComboBox)) Then SaveSystem.Add(FormSupport.GetComboValue(FamilyComboBox), Nothing)
            SaveSystem(FormSupport.GetComboValue(FamilyComboBox)) = CType(SystemComboBox.SelectedItem, ComboItem).Id

            Dim flex As Boolean = False
            Dim tableWaterPipe As Table = DatabaseManager.Instance("waterpipe")
            If Not tableWaterPipe Is Nothing Then
                Dim tIndex As Table.Index = tableWaterPipe.GetIndex("famdiam", New String() {"family", "diameter"})
                tIndex.SetFilter(FormSupport.GetComboValue(FamilyComboBox), FormSupport.GetComboValue(DiameterComboBox))
                tIndex.FilterDataSet.First()
                ' Takes the flex value of the first matching waterpipe row.
                flex = tIndex.FilterDataSet.Fields.FieldByName("flex").Value
            End If

            ' For system ids 6 and 7, the table's flex value is forced and the user cannot change
            ' it.
            If system = 6 OrElse system = 7 Then
                FlexCheckBox.Checked = flex
                FlexCheckBox.Enabled = False
            Else
                ' A false flex value here unchecks and disables the box. The diameter
                ' handler disables it in the same case.
                If Not flex Then
                    FlexCheckBox.Checked = False
                    FlexCheckBox.Enabled = False
                Else
                    FlexCheckBox.Enabled = True
                    If SaveFlex.ContainsKey(Me.Family) Then
                        FlexCheckBox.Checked = SaveFlex(Me.Family)
                    Else
                        FlexCheckBox.Checked = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any dual-drawing input takes effect only while this box is checked, so the dual controls are
    ''' enabled together with it.
    ''' </summary>
    Protected Sub UpdateDual()
        Me.DualSystemComboBox.Enabled = Me.DualDrawingCheckBox.Checked
        Me.DualXTextBox.Enabled = Me.DualDrawingCheckBox.Checked
        Me.DualYTextBox.Enabled = Me.DualDrawingCheckBox.Checked
        Me.DualZTextBox.Enabled = Me.DualDrawingCheckBox.Checked
    End Sub

    Private Sub DualDrawingCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DualDrawingCheckBox.CheckedChanged
        UpdateDual()
    End Sub

    ''' <summary>
    ''' Returns True when the text is not empty and is not a number, and the Validating handlers
    ''' below use that as the cancel flag.
    ''' </summary>
    Private Function ValidateOffset(ByVal tb As TextBox) As Boolean
        If Not tb.Text.Equals("") Then
            If Not FormSupport.CheckFloat(tb.Text, False) Then
                ErrorProvider.SetError(tb, "Az értéknek számnak kell lennie")
                Return True
            End If
        End If
        ' Clear removes the error markers from every control on the provider, not just this box.
        ErrorProvider.Clear()
        Return False
    End Function

    Private Sub DualXTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DualXTextBox.Validating
        e.Cancel = ValidateOffset(DualXTextBox)
    End Sub

    Private Sub DualYTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DualYTextBox.Validating
        e.Cancel = ValidateOffset(DualYTextBox)
    End Sub

    Private Sub DualZTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DualZTextBox.Validating
        e.Cancel = ValidateOffset(DualZTextBox)
    End Sub

    ''' <summary>
    ''' A flexible pipe takes neither an elbow nor the double option, so both are disabled while the
    ''' box is checked.
    ''' </summary>
    Private Sub FlexCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexCheckBox.CheckedChanged
        ElbowComboBox.Enabled = Not FlexCheckBox.Checked
        DoubleCheckBox.Enabled = Not FlexCheckBox.Checked
    End Sub
End Class
