' Lets the user configure a roof drain fitting and writes the choices onto the fitting object.
' Each connection's family and diameter combo boxes are filled from database tables filtered by
' the current type id. The second connection and the height input are enabled according to the
' type's record. Initialize loads the lists first and then restores the last accepted selections
' from the shared Save fields. ValidatingControls writes those fields only after every check
' passes, so the next instance of the control starts from the last validated choices.
Option Compare Text

Imports WeltaVex.Database

Public Class RoofDrainPCUserControl
    Inherits EQFittingBaseUserControl

    ''' <summary>
    ''' These fields are Shared, so every instance of the control reads and writes the same values.
    ''' -1 and "" mean nothing has been remembered; the Set methods then fall back to the first list
    ''' entry.
    ''' </summary>
    Private Shared SaveFamily0 As Integer = -1
    Private Shared SaveDiameter0 As String = ""
    Private Shared SaveFamily1 As Integer = -1
    Private Shared SaveDiameter1 As String = ""
    ''' <summary>
    ''' A value of 0 counts as unset: Initialize does not restore it, so a height of 0 is never
    ''' carried over.
    ''' </summary>
    Private Shared SaveHeight As Double = 0

    Public Overrides ReadOnly Property EQFittingType() As EQFittingType
        Get
            Return WeltaVex.EQFittingType.RoofDrainPC
        End Get
    End Property

    ''' <summary>
    ''' Returns the Id of the selected ComboItem, which FillFamilyCombo sets to the family id. It
    ''' returns -1 when nothing is selected or the item is not a ComboItem.
    ''' </summary>
    Public ReadOnly Property Family0() As Integer
        Get
            If Not Family0ComboBox.SelectedItem Is Nothing AndAlso _
                Family0ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then

                Dim sy As ComboItem = Family0ComboBox.SelectedItem
                Return CInt(sy.Id)
            End If

            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no item is selected. The Id is the same diameter string that is shown
    ''' in the list.
    ''' </summary>
    Public ReadOnly Property Diameter0() As String
        Get
            If Not Diameter0ComboBox.SelectedItem Is Nothing AndAlso _
                Diameter0ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then

                Dim sy As ComboItem = Diameter0ComboBox.SelectedItem
                Return CStr(sy.Id)
            End If

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Reads Tag from the selected family item. FillFamilyCombo stores there the connectivity0
    ''' column of the first pipe table that lists the family.
    ''' </summary>
    Public ReadOnly Property Connectivity0() As Integer
        Get
            If Not Family0ComboBox.SelectedItem Is Nothing AndAlso _
                Family0ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then

                Dim sy As ComboItem = Family0ComboBox.SelectedItem
                Return CInt(sy.Tag)
            End If

            Return -1
        End Get
    End Property

    Public ReadOnly Property Family1() As Integer
        Get
            If Not Family1ComboBox.SelectedItem Is Nothing AndAlso _
                Family1ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then

                Dim sy As ComboItem = Family1ComboBox.SelectedItem
                Return CInt(sy.Id)
            End If

            Return -1
        End Get
    End Property

    Public ReadOnly Property Diameter1() As String
        Get
            If Not Diameter1ComboBox.SelectedItem Is Nothing AndAlso _
                Diameter1ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then

                Dim sy As ComboItem = Diameter1ComboBox.SelectedItem
                Return CStr(sy.Id)
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Also reads the pipe table's connectivity0 value, because FillFamilyCombo fills Tag from that
    ''' column for both connections.
    ''' </summary>
    Public ReadOnly Property Connectivity1() As Integer
        Get
            If Not Family1ComboBox.SelectedItem Is Nothing AndAlso _
                Family1ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then

                Dim sy As ComboItem = Family1ComboBox.SelectedItem
                Return CInt(sy.Tag)
            End If

            Return -1
        End Get
    End Property

    ''' <summary>
    ''' When the box is empty, Nothing converts to 0 for a Double, so callers cannot tell an empty
    ''' box from a typed 0.
    ''' </summary>
    Public ReadOnly Property ConHeight() As Double
        Get
            If Not HeightTextBox.Text.Equals(String.Empty) Then
                Return ToDouble(HeightTextBox.Text)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property StrangName() As String
        Get
            Return NameTextBox.Text
        End Get
    End Property

    ''' <summary>
    ''' The lists must be filled before the Set calls, because those calls can only select items
    ''' that already exist. Each Set falls back to the first item when the saved value is not found.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal form As EQFittingBaseForm, ByVal t As System.Type)
        MyBase.Initialize(form, t)
        Family0Label.Text = "Első kapcsolat családja"
        Family1Label.Text = "Második kapcsolat családja"
        HeightLabel.Text = "Csatlakozás magassága"
        Diameter0Label.Text = "Első kapcsolat átmérője"
        Dialmeter1Label.Text = "Második kapcsolat átmérője"
        NameLabel.Text = "Név:"

        LoadFamilies()
        SetFamily0(SaveFamily0)
        SetDiameter0(SaveDiameter0)

        SetFamily1(SaveFamily1)
        SetDiameter1(SaveDiameter1)

        ' Comparing a Double with Nothing compares it with 0, so a saved height of 0 leaves the
        ' box as it is.
        If SaveHeight <> Nothing Then
            HeightTextBox.Text = SaveHeight.ToString
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds all four lists from the roofdrainpc record whose typeid equals TypeId. It first
    ''' clears the lists and disables the second connection and the height input. If no record
    ''' matches, all lists stay empty, and the later ValidatingControls call fails on the first
    ''' family.
    ''' </summary>
    Private Sub LoadFamilies()

        Family0ComboBox.Items.Clear()
        Diameter0ComboBox.Items.Clear()
        Family1ComboBox.Items.Clear()
        Diameter1ComboBox.Items.Clear()

        Family1ComboBox.Enabled = False
        Diameter1ComboBox.Enabled = False
        HeightTextBox.Enabled = False

        Dim tekn As Table = DatabaseManager.Instance("roofdrainpc")
        Dim indx As Table.Index = tekn.GetIndex("typeid", "typeid")
        indx.SetFilter(TypeId)

        ' When several records share the type id, only the first is used.
        If indx.FilterDataSet.RecordCount > 0 Then
            indx.FilterDataSet.First()

            'load family 0
            FillFamilyCombo(0, indx.FilterDataSet, Family0ComboBox, _
                Diameter0ComboBox)

            'connection count
            If CInt(indx.FilterDataSet.Fields.FieldByName("connectioncount").Value) > 1 Then

                'load family 1
                FillFamilyCombo(1, indx.FilterDataSet, Family1ComboBox, _
                    Diameter1ComboBox)

                ' The second family and diameter lists are enabled only when connectioncount is
                ' above 1. ValidatingControls checks them only while they are enabled.
                Family1ComboBox.Enabled = True
                Diameter1ComboBox.Enabled = True
            End If

            'isheight
            HeightTextBox.Enabled = CBool(indx.FilterDataSet.Fields.FieldByName("isheight").Value)

        End If


    End Sub

    ''' <summary>
    ''' Builds one connection's lists from table "roofdrainpc.family" plus idx; for example, idx 1
    ''' reads "roofdrainpc.family1". The rows are filtered to the current roofdrainpc record. For
    ''' each family id, the name comes from the family table. Then vacuumpipe, waterpipe and
    ''' soilpipe are tried in that order, and the first table with rows for that family supplies the
    ''' Tag and the diameters. Families found in none of these tables are skipped.
    ''' </summary>
    Private Sub FillFamilyCombo(ByVal idx As Integer, _
        ByVal ds As DataSetBase, ByVal cb As ComboBox, ByVal dcb As ComboBox)
        Dim tekn As Table = DatabaseManager.Instance("roofdrainpc.family" & idx.ToString)
        Dim indx As Table.Index = tekn.GetIndex("rec_no", "rec_no")
        indx.SetFilter(ds.Fields.RecordID)

        ' With no family rows, both lists stay empty for this connection.
        If indx.FilterDataSet.RecordCount = 0 Then Exit Sub

        Dim fIndx1 As Table.Index
        Dim ftekn1 As Table

        Dim fIndx2 As Table.Index
        Dim ftekn2 As Table

        Dim fIndx3 As Table.Index
        Dim ftekn3 As Table

        ' The three pipe indexes are created once and re-filtered for each family inside the loop.
        ftekn3 = DatabaseManager.Instance("vacuumpipe")
        fIndx3 = ftekn3.GetIndex("family", "family")

        ftekn2 = DatabaseManager.Instance("waterpipe")
        fIndx2 = ftekn2.GetIndex("family", "family")

        ftekn1 = DatabaseManager.Instance("soilpipe")
        fIndx1 = ftekn1.GetIndex("family", "family")

        indx.FilterDataSet.First()
        While Not indx.FilterDataSet.Eof

            ' The id is read from the filtered data set's current record.
            Dim famId As Integer = indx.FilterDataSet.Fields.FieldByName("id").Value
            ' A family id missing from the family table adds nothing and falls through to the Next
            ' at the end of the loop.
            Dim ftekn As Table = DatabaseManager.Instance("family")
            Dim fIndx As Table.Index = ftekn.GetIndex("id", "id")
            fIndx.SetFilter(famId)

            If fIndx.FilterDataSet.RecordCount > 0 Then
                fIndx.FilterDataSet.First()
                Dim fName As String = _
                    fIndx.FilterDataSet.Fields.FieldByNameLang("name").Value.ToString

                fIndx3.SetFilter(famId)
                If fIndx3.FilterDataSet.RecordCount > 0 Then
                    fIndx3.FilterDataSet.First()
                    Dim cbItem As New ComboItem(famId, fName)
                    cbItem.Tag = CInt(fIndx3.FilterDataSet.Fields.FieldByName("connectivity0").Value)
                    cb.Items.Add(cbItem)

                    FillDiameterCombo(fIndx3.FilterDataSet, dcb)

                    ' Every branch must advance the cursor before Continue While, or the loop
                    ' would read the same row again without end.
                    indx.FilterDataSet.Next()
                    Continue While
                End If

                fIndx2.SetFilter(famId)
                If fIndx2.FilterDataSet.RecordCount > 0 Then
                    fIndx2.FilterDataSet.First()
                    Dim cbItem As New ComboItem(famId, fName)
                    cbItem.Tag = CInt(fIndx2.FilterDataSet.Fields.FieldByName("connectivity0").Value)
                    cb.Items.Add(cbItem)

                    FillDiameterCombo(fIndx2.FilterDataSet, dcb)

                    indx.FilterDataSet.Next()
                    Continue While
                End If

                fIndx1.SetFilter(famId)
                If fIndx1.FilterDataSet.RecordCount > 0 Then
                    fIndx1.FilterDataSet.First()
                    Dim cbItem As New ComboItem(famId, fName)
                    cbItem.Tag = CInt(fIndx1.FilterDataSet.Fields.FieldByName("connectivity0").Value)
                    cb.Items.Add(cbItem)

                    FillDiameterCombo(fIndx1.FilterDataSet, dcb)

                    indx.FilterDataSet.Next()
                    Continue While
                End If
            End If

            indx.FilterDataSet.Next()
        End While


    End Sub

    ''' <summary>
    ''' Appends one item per record of ds, with the diameter as both Id and text. Several families
    ''' append to the same list without removing duplicates. For example, two families that both
    ''' have 110 give two "110" entries.
    ''' </summary>
    Private Sub FillDiameterCombo( _
        ByVal ds As DataSetBase, ByVal cb As ComboBox)
        ' The field is looked up once, and its Value is read again for each record the loop moves
        ' to.
        Dim fld As Field = ds.Fields.FieldByName("diameter")

        ds.First()
        While Not ds.Eof
            Dim cbItem As New ComboItem(fld.Value.ToString, fld.Value.ToString)
            cb.Items.Add(cbItem)
            ds.Next()
        End While
    End Sub

    ''' <summary>
    ''' Selects the first item whose Id equals the given family id. When there is no match, it picks
    ''' index 0, or -1 when the list is empty.
    ''' </summary>
    Private Sub SetFamily0(ByVal aSystem As Integer)

        For ii As Integer = 0 To Family0ComboBox.Items.Count - 1
            If Not Family0ComboBox.Items(ii) Is Nothing And _
                CType(Family0ComboBox.Items(ii), ComboItem).Id.Equals(aSystem) Then
                Family0ComboBox.SelectedIndex = ii
                Return
            End If
        Next

        If Family0ComboBox.Items.Count > 0 Then
            Family0ComboBox.SelectedIndex = 0
        Else
            Family0ComboBox.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' The saved "" never matches an Id, so a fresh control selects the first diameter.
    ''' </summary>
    Private Sub SetDiameter0(ByVal d As String)

        For ii As Integer = 0 To Diameter0ComboBox.Items.Count - 1
            If Not Diameter0ComboBox.Items(ii) Is Nothing And _
                CType(Diameter0ComboBox.Items(ii), ComboItem).Id.Equals(d) Then
                Diameter0ComboBox.SelectedIndex = ii
                Return
            End If
        Next

        If Diameter0ComboBox.Items.Count > 0 Then
            Diameter0ComboBox.SelectedIndex = 0
        Else
            Diameter0ComboBox.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' For a single-connection type, this list is empty and the selection ends at -1.
    ''' </summary>
    Private Sub SetFamily1(ByVal aSystem As Integer)

        For ii As Integer = 0 To Family1ComboBox.Items.Count - 1
            If Not Family1ComboBox.Items(ii) Is Nothing And _
                CType(Family1ComboBox.Items(ii), ComboItem).Id.Equals(aSystem) Then
                Family1ComboBox.SelectedIndex = ii
                Return
            End If
        Next

        If Family1ComboBox.Items.Count > 0 Then
            Family1ComboBox.SelectedIndex = 0
        Else
            Family1ComboBox.SelectedIndex = -1
        End If

    End Sub

    Private Sub SetDiameter1(ByVal d As String)

        For ii As Integer = 0 To Diameter1ComboBox.Items.Count - 1
            If Not Diameter1ComboBox.Items(ii) Is Nothing And _
                CType(Diameter1ComboBox.Items(ii), ComboItem).Id.Equals(d) Then
                Diameter1ComboBox.SelectedIndex = ii
                Return
            End If
        Next

        If Diameter1ComboBox.Items.Count > 0 Then
            Diameter1ComboBox.SelectedIndex = 0
        Else
            Diameter1ComboBox.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' Reloading clears the lists, so the selections drop to -1 and are not restored. The user has
    ''' to pick them again before validation passes.
    ''' </summary>
    Private Sub TypeIdComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeIdComboBox.SelectedIndexChanged
        LoadFamilies()
    End Sub

    ''' <summary>
    ''' Copies the validated inputs onto the fitting. MainTypeId keeps the TypeId from before the
    ''' height suffix is added.
    ''' </summary>
    Protected Overrides Sub InitializeObject(ByVal obj As Objects.NonPipe)
        MyBase.InitializeObject(obj)

        Dim fit As Objects.RoofDrainPC = TryCast(obj, Objects.RoofDrainPC)

        obj.SetValue("MainTypeId", obj.TypeId)

        If fit.IsHeight Then
            fit.SetValue("Height", ConHeight)
            ' The invariant format keeps a dot as the decimal mark. For example, type "X" with
            ' height 1.5 becomes "X_1.5" on any locale.
            fit.SetValue("TypeId", fit.TypeId & "_" & ConHeight.ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat))
            fit.UpdateConnections()
        End If

        ' The connection values are written after UpdateConnections, so they land on the
        ' connections as they stand after the height change.
        fit.Connection(0).SetValue("Diameter", Diameter0)
        fit.Connection(0).SetValue("ConnectionType", Connectivity0)

        ' Connection 1 is written only when the fitting has exactly two connections.
        If fit.ConnectionCount = 2 Then
            fit.Connection(1).SetValue("Diameter", Diameter1)
            fit.Connection(1).SetValue("ConnectionType", Connectivity1)
        End If

        fit.SetValue("StrangName", StrangName)
    End Sub

    ''' <summary>
    ''' Runs the base checks first, then checks this control's inputs in order. It stops at the
    ''' first failure, puts focus on that control and marks it with an error. The second connection
    ''' and the height are checked only while their inputs are enabled.
    ''' </summary>
    Public Overrides Function ValidatingControls() As Boolean
        Dim result As Boolean = MyBase.ValidatingControls()

        If Not result Then Return False

        ErrorProvider.Clear()

        If Family0ComboBox.SelectedIndex = -1 Then
            Family0ComboBox.Select()
            ErrorProvider.SetError(Family0ComboBox, "Kérem, adja meg az értéket!")
            Return False
        End If

        If Diameter0ComboBox.SelectedIndex = -1 Then
            Diameter0ComboBox.Select()
            ErrorProvider.SetError(Diameter0ComboBox, "Kérem, adja meg az értéket!")
            Return False
        End If

        If Family1ComboBox.Enabled Then
            If Family1ComboBox.SelectedIndex = -1 Then
                Family1ComboBox.Select()
                ErrorProvider.SetError(Family1ComboBox, "Kérem, adja meg az értéket!")
                Return False
            End If
        End If

        If Diameter1ComboBox.Enabled Then
            If Diameter1ComboBox.SelectedIndex = -1 Then
                Diameter1ComboBox.Select()
                ErrorProvider.SetError(Diameter1ComboBox, "Kérem, adja meg az értéket!")
                Return False
            End If
        End If

        If HeightTextBox.Enabled Then
            If Not CheckFloat(HeightTextBox.Text, False) Then
                HeightTextBox.Select()
                ErrorProvider.SetError(HeightTextBox, "Az értéknek számnak kell lennie")
                Return False
            End If
        End If

        ' The shared values change only after every check has passed, so a failed validation keeps
        ' the previously remembered choices.
        SaveFamily0 = Family0
        SaveDiameter0 = Diameter0
        SaveFamily1 = Family1
        SaveDiameter1 = Diameter1
        SaveHeight = ConHeight

        Return True
    End Function


End Class
